''' <summary>
''' Does the host's part for the tests: writes what the host writes into the registry and starts
''' Form1 as the program does, on the demo database that .ci/run loads.
''' </summary>
Public Module Host

    ''' <summary>
    ''' The program's registry path, as Form1's constructor sets RegRoot. That constructor also
    ''' starts the program (Main reads the registry), so the path is read from its code: the
    ''' string loaded (Ldstr) right before the Call of the property's setter.
    ''' </summary>
    Public ReadOnly RegRoot As String = PathSetBy("set_RegRoot")

    Private Function PathSetBy(ByVal Setter As String) As String
        Dim Ctor As MethodBase = GetType(Form1).GetConstructor(Type.EmptyTypes)
        Dim IL() As Byte = Ctor.GetMethodBody.GetILAsByteArray
        Dim At As Integer = Enumerable.Range(0, IL.Length - 9).First(Function(i) IL(i) = Emit.OpCodes.Ldstr.Value AndAlso IL(i + 5) = Emit.OpCodes.Call.Value AndAlso Ctor.Module.ResolveMethod(BitConverter.ToInt32(IL, i + 6)).Name = Setter)
        Return Ctor.Module.ResolveString(BitConverter.ToInt32(IL, At + 1))
    End Function
    Public ReadOnly ProfilePath As String = Path.Combine(Path.GetTempPath(), "DorviLin.Tests")

    Public Sub WriteRegistry(ByVal Language As String, ByVal Master As String)
        Directory.CreateDirectory(ProfilePath)
        For Each Value In {"Files\Data_Path=" & ProfilePath, "Files\File=timetracking", "Files\Profile_Path_local=" & ProfilePath, "Files\ConnType=3",
                           "Files\ServerName=127.0.0.1:3306", "Files\ServerDBName=timetracking", "Files\ServerUID=tt", "Files\PW=tt",
                           "TimeTracking\Open=True", "TimeTracking\Res_ID_No=101", "TimeTracking\Res_Ord_ID=1", "TimeTracking\Res_Pro_ID=1",
                           "TimeTracking\Res_Name=Anna Berger", "TimeTracking\Master=" & Master, "TimeTracking\Worktime=False", "Options\Language=" & Language,
                           "Holidays\Heiligabend=2026-12-24"}
            Dim Key As String = Value.Substring(0, Value.IndexOf("\"))
            Dim NameAndData() As String = Value.Substring(Key.Length + 1).Split("="c)
            My.Computer.Registry.SetValue(RegRoot & Key, NameAndData(0), NameAndData(1))
        Next
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Control Panel\Desktop\WindowMetrics", "AppliedDPI", "96")
    End Sub

    ''' <summary>
    ''' Closes a running form (answering its questions with No), deletes the settings of earlier
    ''' starts unless KeepSettings, and starts Form1's default instance until its first timer tick
    ''' has loaded files and settings. The texts of earlier dialogs are cleared.
    ''' </summary>
    Public Function StartForm(Optional ByVal KeepSettings As Boolean = False, Optional ByVal Language As String = "2", Optional ByVal Master As String = "1") As Form1
        CloseForm(DialogResult.No)
        Shown.Clear()
        WriteRegistry(Language, Master)
        If Not KeepSettings Then
            For Each f In Directory.GetFiles(ProfilePath, "TimeTracking*.xml")
                File.Delete(f)
            Next
        End If
        Dim frm As Form1 = DorviLin.My.MyProject.Forms.Form1
        frm.Show()
        Dim Until As Date = Now.AddSeconds(10)
        Do While frm.StoreFilename Is Nothing And Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return frm
    End Function

    Public Sub CloseForm(ByVal Answer As DialogResult)
        Dim frm As Form1 = DorviLin.My.MyProject.Forms.m_Form1
        If frm Is Nothing OrElse frm.IsDisposed Then Exit Sub
        AnswerDialogs(Answer)
        frm.Close()
        Answering.Stop()
    End Sub

    ''' <summary>
    ''' Answers the program's next message boxes with the given button; the texts shown are kept.
    ''' </summary>
    Public Shown As New List(Of String)
    Private WithEvents Answering As New Timer With {.Interval = 50}
    Private Answer As DialogResult

    Public Sub AnswerDialogs(ByVal Result As DialogResult)
        Answer = Result
        Answering.Start()
    End Sub

    Private Sub Answering_Tick(sender As Object, e As EventArgs) Handles Answering.Tick
        For Each f In Application.OpenForms.OfType(Of fMessageBox).ToList
            Shown.Add(f.Message)
            f.DialogResult = Answer
            Answering.Stop()
        Next
    End Sub

    ''' <summary>
    ''' Runs one of Form1's event handlers, as the control's event would.
    ''' </summary>
    Public Sub Raise(ByVal frm As Form1, ByVal Handler As String, ByVal e As Object)
        GetType(Form1).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm.treeList, e})
    End Sub

    ' A value typed into a cell of the tree.
    Public Sub Enter(ByVal frm As Form1, ByVal node As TreeListNode, ByVal Column As Integer, ByVal Value As Object)
        node.SetValue(Column, Value)
        Raise(frm, "treeList_CellValueChanged", New CellValueChangedEventArgs With {.Node = node, .Column = frm.treeList.Columns(Column), .Value = Value})
    End Sub

    ' The rows of the per-day list as "date begin end duration".
    Public Function Days(ByVal frm As Form1) As List(Of String)
        Return (From r As DataGridViewRow In frm.Lst_DurationPerDay.Rows Select CStr(r.Cells(0).Value & " " & r.Cells(1).Value & " " & r.Cells(2).Value & " " & r.Cells(3).Value)).ToList
    End Function

    ' The row reached from the roots through the given names.
    Public Function Find(ByVal frm As Form1, ByVal ParamArray Names() As String) As TreeListNode
        Dim Nodes As Object = frm.treeList.Nodes
        Dim Found As TreeListNode = Nothing
        For Each Name In Names
            Found = Nothing
            For Each n As TreeListNode In Nodes
                If n(frm.ColIDs.Name) = Name Then Found = n
            Next
            If Found Is Nothing Then Return Nothing
            Nodes = Found.Nodes
        Next
        Return Found
    End Function

End Module
