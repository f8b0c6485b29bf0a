' Filters the task tree by the days picked in the duration list, saves and restores which task
' nodes are expanded, and appends changed time records to a CSV file. Each of these is a
' TreeListOperation whose Execute the tree's NodesIterator calls once per node. The duration list
' and its filter button share the Filters.ListDurationPerDay flag: the button toggles it, and the
' list re-runs the filter while it is on. SaveExpandedTaskIDs fills a list owned by the caller,
' and RestoreExpandedTask reads that same list back. The file also holds the About and Help
' handlers and a MessageBoxEx wrapper around fMessageBox.
Imports System.Data.SqlClient
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Menu
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.Utils
Imports System.IO
Imports System.Text
Imports DevExpress.XtraBars

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Private Sub Lst_DurationPerDay_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lst_DurationPerDay.SelectionChanged
        ' While Skip_Filter_DurationPerDay is True, selection changes are ignored; a mouse press
        ' on the list clears it, so selections the user makes do filter.
        If Skip_Filter_DurationPerDay Then
            Exit Sub
        End If
        ' With the filter already on, only the filter is re-run for the new selection; with it
        ' off, the button click both switches it on and runs it.
        If Filters.ListDurationPerDay Then
            ' The tree is collapsed while the operation visits every node, then fully expanded, so
            ' the nodes left visible end up shown open.
            treeList.CollapseAll()
            Dim myFilter As FilterDurationPerDayOperation = New FilterDurationPerDayOperation()
            treeList.NodesIterator.DoOperation(myFilter)
            treeList.ExpandAll()
        Else
            Me.Btn_FilterDurationPerDay.PerformClick()
        End If
    End Sub

    Private Sub Lst_DurationPerDay_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lst_DurationPerDay.MouseDown
        Skip_Filter_DurationPerDay = False
    End Sub

    ''' <summary>
    ''' Toggles the per-day filter and keeps the button's caption and colour in step with
    ''' Filters.ListDurationPerDay.
    ''' </summary>
    Private Sub Btn_FilterDurationPerDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_FilterDurationPerDay.Click
        If Not Filters.ListDurationPerDay Then
            Filters.ListDurationPerDay = True

            Me.Btn_FilterDurationPerDay.Text = "&Filter off"
            Me.Btn_FilterDurationPerDay.BackColor = Color.Coral

            treeList.CollapseAll()
            Dim myFilter As FilterDurationPerDayOperation = New FilterDurationPerDayOperation()
            treeList.NodesIterator.DoOperation(myFilter)
            treeList.ExpandAll()
        Else
            Filters.ListDurationPerDay = False

            Me.Btn_FilterDurationPerDay.Text = "&Filter on"
            Me.Btn_FilterDurationPerDay.BackColor = SystemColors.ButtonFace

            ' Switching EnableFiltering off and back on is the only step taken when the filter is
            ' turned off; no nodes are visited here.
            treeList.OptionsBehavior.EnableFiltering = False
            treeList.OptionsBehavior.EnableFiltering = True
        End If
    End Sub

    ''' <summary>
    ''' Records a composite key for each expanded node below level 99, appending it to the list
    ''' given to the constructor, so the caller reads the result after DoOperation.
    ''' </summary>
    Private Class SaveExpandedTaskIDs
        Inherits TreeListOperation
        Private _ColIDs As STR_COLUMN_IDS
        Private _TaskIDs As List(Of TaskID)

        Public Sub New(ByVal ColIDs As STR_COLUMN_IDS, ByVal TaskIDs As List(Of TaskID))
            _ColIDs = ColIDs
            _TaskIDs = TaskIDs
        End Sub
        ' called for each node in the tree is being iterated
        Public Overrides Sub Execute(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
            ' Nodes at level 99 and above are never recorded, and RestoreExpandedTask leaves them
            ' untouched as well.
            If (node(_ColIDs.Level) < 99) Then
                If (node.Expanded) Then
                    _TaskIDs.Add(New TaskID(node(_ColIDs.Ord_ID), node(_ColIDs.Pro_ID), node(_ColIDs.Vor_ID), node(_ColIDs.Dat_ID)))
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Reapplies keys recorded by SaveExpandedTaskIDs: below level 99, a node is expanded if its
    ''' four IDs match a saved key and collapsed otherwise.
    ''' </summary>
    Private Class RestoreExpandedTask
        Inherits TreeListOperation
        Private _ColIDs As STR_COLUMN_IDS
        Private _TaskIDs As List(Of TaskID)

        Public Sub New(ByVal ColIDs As STR_COLUMN_IDS, ByVal TaskIDs As List(Of TaskID))
            _ColIDs = ColIDs
            _TaskIDs = TaskIDs
        End Sub

        ' called for each node in the tree is being iterated
        Public Overrides Sub Execute(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
            If (node(_ColIDs.Level) < 99) Then
                ' check if value is in _TaskIDs
                Dim i As TaskID = _TaskIDs.Find(Function(x) x.Ord_ID = node(_ColIDs.Ord_ID) And x.Pro_ID = node(_ColIDs.Pro_ID) And x.Vor_ID = node(_ColIDs.Vor_ID) And x.Dat_ID = node(_ColIDs.Dat_ID))
                If Not IsNothing(i) Then
                    node.Expanded = True
                Else
                    node.Expanded = False
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Shows a node when its actual begin-to-end range covers a day selected in Lst_DurationPerDay,
    ''' and hides it otherwise.
    ''' </summary>
    Private Class FilterDurationPerDayOperation
        Inherits TreeListOperation
        ' called for each node in the tree is being iterated
        Public Overrides Sub Execute(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
            If NodeWithDateInDurationPerDay(node) Then
                node.Visible = True
                ' Each ancestor of a matching node is made visible, so the match stays reachable
                ' in the tree.
                Dim myparentNode As TreeListNode = node.ParentNode

                While Not IsNothing(myparentNode)
                    myparentNode.Visible = True
                    myparentNode = myparentNode.ParentNode
                End While
            Else
                node.Visible = False
            End If
        End Sub
        ''' <summary>
        ''' Only level 99 nodes with a begin and an end value that are both dates can match. Dates
        ''' are compared without the time of day: a node that begins on day 3 at 14:00 and ends on
        ''' day 5 at 09:00 matches selected days 3, 4 and 5.
        ''' </summary>
        Private Function NodeWithDateInDurationPerDay(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode) As Boolean
            NodeWithDateInDurationPerDay = False
            Dim dt As Object
            Dim row As Object
            If node(Form1.ColIDs.Level) = 99 Then
                If Not IsNothing(node(Form1.ColIDs.tBegin_act)) Then
                    ' The result becomes True once any selected row matches; later rows cannot set
                    ' it back to False.
                    For Each row In Form1.Lst_DurationPerDay.SelectedRows()
                        ' A Col_Date value that does not convert to a date is skipped.
                        dt = Conv_to_Date(row.Cells("Col_Date").Value, False)
                        If IsDate(dt) Then
                            If IsDate(node(Form1.ColIDs.tBegin_act)) And IsDate(node(Form1.ColIDs.tEnd_act)) Then
                                If node(Form1.ColIDs.tBegin_act).date <= dt.Date And node(Form1.ColIDs.tEnd_act).date >= dt.Date Then
                                    NodeWithDateInDurationPerDay = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Function
    End Class


    ''' <summary>
    ''' For each node at levels 98 to 100 changed after LastSaveTime, appends one record to the
    ''' file: fifteen quoted fields separated by semicolons, with the status as the last field.
    ''' </summary>
    Public Class WriteTimesToCSV
        Inherits TreeListOperation
        Private _StoreFilename As String
        Private _TreeList As TreeList
        Private _ColIDs As STR_COLUMN_IDS
        Private _Res As Resource
        Private _ValuesToStore As Boolean
        Private _LastSaveTime As DateTime

        Public Sub New(ByVal StoreFilename As String, ByVal TreeList As TreeList, ByVal ColIDs As STR_COLUMN_IDS, ByVal Res As Resource, ByVal LastSaveTime As DateTime)
            _StoreFilename = StoreFilename
            _TreeList = TreeList
            _ColIDs = ColIDs
            _Res = Res
            _ValuesToStore = ValuesToStore
            _LastSaveTime = LastSaveTime
        End Sub
        ' called for each node in the tree is being iterated
        Public Overrides Sub Execute(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
            Dim status As String = "keep"
            Dim CompletedPerc_from_Parent As Boolean = False
            ' Any failing statement is passed over and execution continues with the next one, so a
            ' node can be partly processed.
            On Error Resume Next
            If node(_ColIDs.Level) >= 98 And node(_ColIDs.Level) <= 100 And IsDate(node(_ColIDs.LastModification)) Then
                If node(_ColIDs.LastModification) > _LastSaveTime Then
                    Dim MyDurationNode As TreeListNode, NodeCurr As TreeListNode, Work_actStr As String, myComplPercStr As String
                    ' A level 98 node takes its times from its first child that has a Duration_act
                    ' value, or from itself when no child has one, and is written with status
                    ' "completed"; level 100 is written as "delete" and level 99 as "keep".
                    If node(_ColIDs.Level) = 98 Then
                        ' Person-lines (level 98) are not stored, only the derived Task-Lines (level 99)
                        MyDurationNode = Nothing
                        For Each NodeCurr In node.Nodes
                            If Not IsNothing(NodeCurr.Item(_ColIDs.Duration_act)) Then
                                MyDurationNode = NodeCurr
                                Exit For
                            End If
                        Next
                        If IsNothing(MyDurationNode) Then
                            MyDurationNode = node
                            CompletedPerc_from_Parent = True
                        End If
                        status = "completed"
                    Else
                        MyDurationNode = node
                        If node(_ColIDs.Level) = 100 Then
                            status = "delete"
                        End If
                    End If
                    If Not IsNothing(MyDurationNode(_ColIDs.tBegin_act)) And Not IsNothing(MyDurationNode(_ColIDs.tEnd_act)) And Not IsNothing(MyDurationNode(_ColIDs.Duration_act)) Then
                        ' A "completed" record only needs all three values to be present; other
                        ' records also need two dates and a non-empty duration.
                        If (IsDate(MyDurationNode(_ColIDs.tBegin_act)) And IsDate(MyDurationNode(_ColIDs.tEnd_act)) And MyDurationNode(_ColIDs.Duration_act) <> "") Or (status = "completed") Then
                            ' Work_act is turned into a number by Conv_DurationString_to_Single
                            ' with hours and the main calendar's HoursPerDay, then formatted back
                            ' with Conv_Single_to_WorkString.
                            Work_actStr = Conv_DurationString_to_Single(DateInterval.Hour, True, Form1.Res.MainCalendar.HoursPerDay, CStr(MyDurationNode(_ColIDs.Work_act)))
                            ' Records whose work converts to zero are skipped unless the status is
                            ' "completed".
                            If Work_actStr > 0 Or status = "completed" Then
                                Dim Work_actString As String = Conv_Single_to_WorkString(DateInterval.Hour, CSng(Work_actStr))
                                ' When CompletedPerc_from_Parent is True, the percent comes from
                                ' the node itself; otherwise it comes from the node's parent.
                                If CompletedPerc_from_Parent Then myComplPercStr = node(_ColIDs.CompletedPercent).ToString Else myComplPercStr = node.ParentNode(_ColIDs.CompletedPercent).ToString

                                ' Line breaks in the note become "|" so that each record stays on
                                ' one line of the file, and a quote is doubled so that the note
                                ' stays one quoted field.
                                Dim Note As String = Replace(Replace(node(_ColIDs.Note).ToString, vbNewLine, "|"), """", """""")
                                Dim Capacity As String = "100"
                                ' Capacity is written as "100" when the column holds DBNull.
                                If Not IsDBNull(node(_ColIDs.Capacity)) Then Capacity = (node(_ColIDs.Capacity)).ToString
                                ' sRow1 ends with an opening quote that the LastModification value
                                ' closes, so sRow1 holds every field except the modification time
                                ' and the status.
                                Dim sRow1 As String = """" & node.Id.ToString & """" & ";" _
                                                            & """" & (node(_ColIDs.Ord_ID)).ToString & """" & ";" _
                                                            & """" & (node(_ColIDs.Pro_ID)).ToString & """" & ";" _
                                                            & """" & (node(_ColIDs.Vor_ID)).ToString & """" & ";" _
                                                            & """" & (node(_ColIDs.Dat_ID)).ToString & """" & ";" _
                                                            & """" & (node(_ColIDs.Time_ID)).ToString & """" & ";" _
                                                            & """" & _Res.ID_No.ToString & """" & ";" _
                                                            & """" & (MyDurationNode(_ColIDs.tBegin_act)).ToString & """" & ";" _
                                                            & """" & (MyDurationNode(_ColIDs.tEnd_act)).ToString & """" & ";" _
                                                            & """" & Capacity & """" & ";" _
                                                            & """" & Work_actString & """" & ";" _
                                                            & """" & myComplPercStr & """" & ";" _
                                                            & """" & Note & """" & ";" _
                                                            & """"
                                Dim sRow As String = sRow1 & (node(_ColIDs.LastModification)).ToString & """" & ";" _
                                                                 & """" & status & """" & vbNewLine
                                ' Form1.sRow1_last is shared by every call and holds the last
                                ' record written. A record is skipped when it differs from that
                                ' one only in modification time or status, so two changes in a row
                                ' with the same data add one line.
                                If Form1.sRow1_last <> sRow1 Then
                                    ' The file is opened in append mode as UTF-8 and closed after
                                    ' every record.
                                    Dim MySW As New StreamWriter(_StoreFilename, True, System.Text.Encoding.UTF8)
                                    MySW.Write(sRow)
                                    MySW.Close()
                                    Form1.sRow1_last = sRow1
                                End If

                                ' Set whenever a record was built, including one skipped as a
                                ' repeat of the previous record.
                                Me.ValuesToStore = True
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Lets the caller check after the iteration whether any node produced a record.
        ''' </summary>
        Public Property ValuesToStore() As Boolean
            Get
                Return _ValuesToStore
            End Get
            Set(value As Boolean)
                _ValuesToStore = value
            End Set
        End Property

    End Class

    Private Sub iAbout_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles iAbout.ItemClick
        AboutBox1.Show()
    End Sub

    Private Sub iHelp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles iHelp.ItemClick
        ' The same help file is opened in both cases; pLanguage picks the topic id.
        If pLanguage = enuLanguage.English Then
            Call Help.ShowHelp(Me, SolreRelPath & "A-Plan12.chm", HelpNavigator.TopicId, "???")
        Else
            Call Help.ShowHelp(Me, SolreRelPath & "A-Plan12.chm", HelpNavigator.TopicId, "1667")
        End If
    End Sub

    Private Sub ribbonControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonControl.Click

    End Sub


End Class

Public Class MessageBoxEx

    ''' <summary>
    ''' Shows fMessageBox modally and returns its result. pDontShowText must not be Nothing, because
    ''' Trim is called on it; the check box appears only when the text is non-blank after trimming.
    ''' </summary>
    Public Shared Function Show(ByVal pTitle As String, ByVal pMessage As String, ByVal pMessage2 As String, ByVal pButtons As MessageBoxButtons, ByVal pIcon As MessageBoxIcon, ByVal pDefault As MessageBoxDefaultButton, ByVal pTimeOut As Integer, ByVal pDontShowText As String, ByRef pChecked As Boolean) As DialogResult
        Dim f As New fMessageBox

        f.Message = pMessage

        f.Message2 = pMessage2
        f.Text = pTitle
        f.Buttons = pButtons
        f.Icon = pIcon
        f.DefaultButton = pDefault
        f.ChkBoxText = pDontShowText
        f.ShowCheckBox = pDontShowText.Trim.Length > 0
        Dim result As DialogResult = f.ShowDialog
        ' The check box state is read after the dialog closes and returned through the ByRef
        ' pChecked.
        pChecked = f.chkDontShowAgain.Checked
        Return result
    End Function

End Class
