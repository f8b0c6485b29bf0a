Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations

''' <summary>
''' The task tree: filling it, the time rows, the totals of the parents and the store file.
''' Levels: 1 folder, 2 project, 3 to 90 tasks by depth, 98 the person's task bar, 99 a time,
''' 100 a deleted time, 0 a hidden row.
''' </summary>
Public Module TreeViewFunctions

    ''' <summary>
    ''' Rows changed after this time are written by the next StoreValues.
    ''' </summary>
    Private LastStoreTime As Date

#Region "Fill"

    ''' <summary>
    ''' Shows the tasks that carry the person's task bars, with their ancestors, projects and
    ''' folders, the bars and the person's recorded times, each task and bar with an empty time row.
    ''' </summary>
    Public Sub TreeList_Fill(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal Tasks As List(Of Task), ByVal Taskbars As List(Of TaskBar), ByVal treeList As TreeList, ByVal Connection As OleDb.OleDbConnection, ByVal workTime As Boolean)
        Dim Bars As List(Of TaskBar) = Taskbars.FindAll(Function(b) b.ID_No = frm.Res.ID_No)
        Dim Needed As New List(Of Task)
        For Each b In Bars
            Dim t As Task = Tasks.Find(Function(x) x.Ord_ID = b.Ord_ID And x.Pro_ID = b.Pro_ID And x.Vor_ID = b.Vor_ID)
            Do While t IsNot Nothing AndAlso Not Needed.Contains(t)
                Needed.Add(t)
                t = Tasks.Find(Function(x) x.Ord_ID = t.Ord_ID And x.Pro_ID = t.Pro_ID And x.Vor_ID = t.Parent_ID)
            Loop
        Next

        treeList.ClearNodes()
        Dim Folder As TreeListNode = Nothing
        Dim Project As TreeListNode = Nothing
        For Each t In Tasks
            If t.Parent_ID <> 0 OrElse Not Needed.Contains(t) Then Continue For
            If Folder Is Nothing OrElse Folder(ColIDs.Ord_ID) <> t.Ord_ID Then
                Folder = AppendRow(treeList, ColIDs, Nothing, 1, t.FolderName, t.Ord_ID, 0, 0, 0)
                Folder.SelectImageIndex = ImageIndx.Folder
            End If
            If Project Is Nothing OrElse Project.ParentNode IsNot Folder OrElse Project(ColIDs.Pro_ID) <> t.Pro_ID Then
                Project = AppendRow(treeList, ColIDs, Folder, 2, t.ProjectName, t.Ord_ID, t.Pro_ID, 0, 0)
                Project.SelectImageIndex = ImageIndx.Folder
            End If
            AddTask(frm, ColIDs, treeList, Tasks, Bars, Needed, t, Project, 3, If(workTime, sWorktime, sRealtime))
        Next

        For Each node As TreeListNode In treeList.Nodes
            Aggregate(frm, ColIDs, node)
        Next
    End Sub

    Private Sub AddTask(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal Tasks As List(Of Task), ByVal Bars As List(Of TaskBar), ByVal Needed As List(Of Task), ByVal t As Task, ByVal Parent As TreeListNode, ByVal Level As Integer, ByVal Mode As String)
        Dim node As TreeListNode = AppendRow(treeList, ColIDs, Parent, Math.Min(Level, 90), t.Name, t.Ord_ID, t.Pro_ID, t.Vor_ID, 0)
        For Each c In Tasks.FindAll(Function(x) x.Ord_ID = t.Ord_ID And x.Pro_ID = t.Pro_ID And x.Parent_ID = t.Vor_ID And Needed.Contains(x))
            AddTask(frm, ColIDs, treeList, Tasks, Bars, Needed, c, node, Level + 1, Mode)
        Next
        For Each b In Bars.FindAll(Function(x) x.Ord_ID = t.Ord_ID And x.Pro_ID = t.Pro_ID And x.Vor_ID = t.Vor_ID)
            Dim bar As TreeListNode = AppendRow(treeList, ColIDs, node, 98, frm.Res.Name, b.Ord_ID, b.Pro_ID, b.Vor_ID, b.Dat_ID)
            bar.SetValue(ColIDs.tBegin_pld, b.tBegin)
            bar.SetValue(ColIDs.tEnd_pld, b.tEnd)
            bar.SetValue(ColIDs.Work_pld, Conv_Single_to_WorkString(DateInterval.Hour, b.Work))
            bar.SetValue(ColIDs.Capacity, b.Capacity)
            bar.SetValue(ColIDs.Completed, b.Completed)
            bar.SetValue(ColIDs.CompletedOld, b.Completed)
            bar.SetValue(ColIDs.CompletedPercent, b.CompletedPercent)
            bar.SetValue(ColIDs.CompletedPercentOld, b.CompletedPercent)
            bar.SetValue(ColIDs.Duration_act, "")
            AddTimes(frm, ColIDs, treeList, bar, frm.Res.ActTimes.FindAll(Function(x) x.Ord_ID = b.Ord_ID And x.Pro_ID = b.Pro_ID And x.Vor_ID = b.Vor_ID And x.Dat_ID = b.Dat_ID), Mode)
        Next
        AddTimes(frm, ColIDs, treeList, node, frm.Res.ActTimes.FindAll(Function(x) x.Ord_ID = t.Ord_ID And x.Pro_ID = t.Pro_ID And x.Vor_ID = t.Vor_ID And x.Dat_ID = 0), Mode)
    End Sub

    ''' <summary>
    ''' The recorded times of a task or task bar, numbered in the order of their begin, and the
    ''' empty time row after them.
    ''' </summary>
    Private Sub AddTimes(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal Parent As TreeListNode, ByVal Times As List(Of TaskBar), ByVal Mode As String)
        Dim n As Integer = 0
        For Each tm In Times
            n += 1
            Dim row As TreeListNode = AppendRow(treeList, ColIDs, Parent, 99, fTrans("Zeit") & " " & n, tm.Ord_ID, tm.Pro_ID, tm.Vor_ID, tm.Dat_ID)
            row.SetValue(ColIDs.No, n)
            row.SetValue(ColIDs.Time_ID, tm.Time_ID)
            row.SetValue(ColIDs.tBegin_act, tm.tBegin)
            row.SetValue(ColIDs.tEnd_act, tm.tEnd)
            row.SetValue(ColIDs.Capacity, tm.Capacity)
            row.SetValue(ColIDs.Note, tm.Note)
            row.SetValue(ColIDs.Worktime_Realtime, Mode)
            SetDuration(frm, ColIDs, row)
            row.SetValue(ColIDs.Work_act, Conv_Single_to_WorkString(DateInterval.Hour, tm.Work))
        Next
        AppendEmptyTimeRow(treeList, ColIDs, Parent, n + 1, Mode)
    End Sub

    Private Function AppendRow(ByVal treeList As TreeList, ByVal ColIDs As STR_COLUMN_IDS, ByVal Parent As TreeListNode, ByVal Level As Integer, ByVal Name As String, ByVal Ord_ID As Integer, ByVal Pro_ID As Integer, ByVal Vor_ID As Integer, ByVal Dat_ID As Integer) As TreeListNode
        Dim Values(treeList.Columns.Count - 1) As Object
        Values(ColIDs.Name) = Name
        Values(ColIDs.Level) = Level
        Values(ColIDs.Ord_ID) = Ord_ID
        Values(ColIDs.Pro_ID) = Pro_ID
        Values(ColIDs.Vor_ID) = Vor_ID
        Values(ColIDs.Dat_ID) = Dat_ID
        Values(ColIDs.Time_ID) = 0
        Values(ColIDs.Completed) = False
        Return treeList.AppendNode(Values, Parent)
    End Function

    ''' <summary>
    ''' The row for the next time, named with its number, with the start picture.
    ''' </summary>
    Private Sub AppendEmptyTimeRow(ByVal treeList As TreeList, ByVal ColIDs As STR_COLUMN_IDS, ByVal Parent As TreeListNode, ByVal n As Integer, ByVal Mode As String)
        Dim row As TreeListNode = AppendRow(treeList, ColIDs, Parent, 99, fTrans("Zeit") & " " & n, Parent(ColIDs.Ord_ID), Parent(ColIDs.Pro_ID), Parent(ColIDs.Vor_ID), Parent(ColIDs.Dat_ID))
        row.SetValue(ColIDs.Worktime_Realtime, Mode)
        row.ImageIndex = ImageIndx.iStart
        row.SelectImageIndex = ImageIndx.iStart
    End Sub

    ''' <summary>
    ''' The totals of a row and of all rows below it.
    ''' </summary>
    Private Sub Aggregate(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal node As TreeListNode)
        For Each c As TreeListNode In node.Nodes
            If c(ColIDs.Level) <> 99 Then Aggregate(frm, ColIDs, c)
        Next
        For Each Column In {ColIDs.tBegin_act, ColIDs.tEnd_act, ColIDs.Work_act, ColIDs.tBegin_pld, ColIDs.tEnd_pld, ColIDs.Work_pld, ColIDs.Work_act_div_pld, ColIDs.Completed, ColIDs.CompletedPercent, ColIDs.Times}
            RecalcColumn(frm, ColIDs, node, Column)
        Next
    End Sub

    ''' <summary>
    ''' The recorded times below the given nodes (level 99 with begin and end).
    ''' </summary>
    Public Function TimeNodes(ByVal Nodes As Object, ByVal ColIDs As STR_COLUMN_IDS) As List(Of TreeListNode)
        Dim Times As New List(Of TreeListNode)
        For Each node As TreeListNode In Nodes
            If node(ColIDs.Level) = 99 Then
                If IsDate(node(ColIDs.tBegin_act)) And IsDate(node(ColIDs.tEnd_act)) Then Times.Add(node)
            Else
                Times.AddRange(TimeNodes(node.Nodes, ColIDs))
            End If
        Next
        Return Times
    End Function

#End Region

#Region "Parents and totals"

    ''' <summary>
    ''' Sets the value on the node where SetOnNode is True, then recomputes the column on all
    ''' ancestors: earliest begin, latest end, summed work, work act/planned, completed, mean
    ''' completed %, number of times.
    ''' </summary>
    Public Sub Set_Value_to_Parents(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal node As TreeListNode, ByVal Column As Integer, ByVal Value As Object, ByVal SetOnNode As Boolean)
        If SetOnNode Then node.SetValue(Column, Value)
        Dim Parent As TreeListNode = node.ParentNode
        Do While Parent IsNot Nothing
            RecalcColumn(frm, ColIDs, Parent, Column)
            Parent = Parent.ParentNode
        Loop
    End Sub

    Private Sub RecalcColumn(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal node As TreeListNode, ByVal Column As Integer)
        Dim HoursPerDay As Single = frm.Res.MainCalendar.HoursPerDay
        Dim Children As New List(Of TreeListNode)
        For Each c As TreeListNode In node.Nodes
            If c(ColIDs.Level) <> 0 And c(ColIDs.Level) <> 100 Then Children.Add(c)
        Next
        ' The planned values and the completion of a task bar are its own.
        Dim IsBar As Boolean = node(ColIDs.Level) = 98

        Select Case Column
            Case ColIDs.tBegin_act, ColIDs.tBegin_pld, ColIDs.tEnd_act, ColIDs.tEnd_pld
                If IsBar And (Column = ColIDs.tBegin_pld Or Column = ColIDs.tEnd_pld) Then Exit Sub
                Dim Dates As List(Of Date) = (From c In Children Where IsDate(c(Column)) Select CDate(c(Column))).ToList
                If Dates.Count = 0 Then
                    ' A bar without times keeps an empty begin and end, so that its completed row is written.
                    node.SetValue(Column, If(IsBar, "", Nothing))
                ElseIf Column = ColIDs.tBegin_act Or Column = ColIDs.tBegin_pld Then
                    node.SetValue(Column, Dates.Min)
                Else
                    node.SetValue(Column, Dates.Max)
                End If
            Case ColIDs.Work_act, ColIDs.Work_pld
                If IsBar And Column = ColIDs.Work_pld Then Exit Sub
                Dim Works As List(Of Single) = (From c In Children Where CStr(c(Column)) <> "" Select Conv_DurationString_to_Single(DateInterval.Hour, True, HoursPerDay, c(Column))).ToList
                node.SetValue(Column, If(Works.Count = 0, Nothing, Conv_Single_to_WorkString(DateInterval.Hour, Works.Sum)))
            Case ColIDs.Work_act_div_pld
                Dim Planned As Single = Conv_DurationString_to_Single(DateInterval.Hour, True, HoursPerDay, CStr(node(ColIDs.Work_pld)))
                If Planned > 0 And CStr(node(ColIDs.Work_act)) <> "" Then
                    node.SetValue(Column, Conv_DurationString_to_Single(DateInterval.Hour, True, HoursPerDay, node(ColIDs.Work_act)) / Planned * 100)
                Else
                    node.SetValue(Column, Nothing)
                End If
            Case ColIDs.Completed
                If IsBar Then Exit Sub
                Dim Parts As List(Of TreeListNode) = Children.FindAll(Function(c) c(ColIDs.Level) < 99)
                node.SetValue(Column, Parts.Count > 0 AndAlso Parts.TrueForAll(Function(c) c(ColIDs.Completed) = True))
            Case ColIDs.CompletedPercent
                If IsBar Then Exit Sub
                Dim Parts As List(Of TreeListNode) = Children.FindAll(Function(c) c(ColIDs.Level) < 99 And Not IsNothing(c(ColIDs.CompletedPercent)))
                node.SetValue(Column, If(Parts.Count = 0, Nothing, Parts.Average(Function(c) CSng(c(ColIDs.CompletedPercent)))))
            Case ColIDs.Times
                Dim n As Integer = 0
                For Each c In Children
                    If c(ColIDs.Level) = 99 Then
                        If Not IsNothing(c(ColIDs.No)) Then n += 1
                    Else
                        n += c(ColIDs.Times)
                    End If
                Next
                node.SetValue(Column, n)
                If node(ColIDs.Level) >= 3 Then node.SelectImageIndex = If(n > 0, ImageIndx.FolderWithTime, ImageIndx.FolderWithoutTime)
        End Select
    End Sub

    ''' <summary>
    ''' Shows the planned and actual values of the row in the boxes beside the tree.
    ''' </summary>
    Public Sub Show_Totals(ByVal frm As Form1, ByVal node As TreeListNode, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList)
        Dim AsDate = Function(v As Object) If(IsDate(v), CDate(v).ToString("dd.MM.yyyy HH:mm"), "")
        frm.Tbx_Begin_Plan.Text = AsDate(node(ColIDs.tBegin_pld))
        frm.Tbx_End_Plan.Text = AsDate(node(ColIDs.tEnd_pld))
        frm.Tbx_Work_Plan.Text = CStr(node(ColIDs.Work_pld))
        frm.Tbx_Begin_Act.Text = AsDate(node(ColIDs.tBegin_act))
        frm.Tbx_End_Act.Text = AsDate(node(ColIDs.tEnd_act))
        frm.Tbx_Work_Act.Text = CStr(node(ColIDs.Work_act))
        frm.Tbx_Completed_Perc.Text = If(IsNothing(node(ColIDs.CompletedPercent)), "", Format(node(ColIDs.CompletedPercent), "##0.0") & " %")
    End Sub

#End Region

#Region "Times"

    ''' <summary>
    ''' On time rows begin, end, duration, capacity, work/real time and note can be edited, on
    ''' task-bar rows completed, completed % and note; nothing on a completed task but the bar's
    ''' completed flag.
    ''' </summary>
    Public Function IsCellEditable(ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal node As TreeListNode, ByVal Column As Integer) As Boolean
        If node Is Nothing Then Return False
        Select Case node(ColIDs.Level)
            Case 99
                If node.ParentNode IsNot Nothing AndAlso node.ParentNode(ColIDs.Completed) = True Then Return False
                Return {ColIDs.tBegin_act, ColIDs.tEnd_act, ColIDs.Duration_act, ColIDs.Capacity, ColIDs.Worktime_Realtime, ColIDs.Note}.Contains(Column)
            Case 98
                If Column = ColIDs.Completed Then Return True
                Return node(ColIDs.Completed) <> True AndAlso (Column = ColIDs.CompletedPercent Or Column = ColIDs.Note)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Prepares a new time row for entry with the defaults it takes from its task row.
    ''' </summary>
    Public Sub TreeList_FillRow(ByVal frm As Form1, ByVal node As TreeListNode, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal ColUnderMouse As Integer)
        If Not IsNothing(node(ColIDs.No)) Or IsDate(node(ColIDs.tBegin_act)) Then Exit Sub
        If IsNothing(node(ColIDs.Capacity)) Then node.SetValue(ColIDs.Capacity, If(node.ParentNode(ColIDs.Level) = 98, node.ParentNode(ColIDs.Capacity), 100))
        node.SetValue(ColIDs.Worktime_Realtime, If(frm.iWorktime.Down, sWorktime, sRealtime))
    End Sub

    ''' <summary>
    ''' The duration of a time row from its begin and end, in real or in working time.
    ''' </summary>
    Private Sub SetDuration(ByVal frm As Form1, ByVal ColIDs As STR_COLUMN_IDS, ByVal node As TreeListNode)
        Dim tBegin As Date = node(ColIDs.tBegin_act)
        Dim tEnd As Date = node(ColIDs.tEnd_act)
        If node(ColIDs.Worktime_Realtime) = sWorktime Then
            node.SetValue(ColIDs.Duration_act, Conv_Single_to_DurationString(DateInterval.Hour, frm.Res.MainCalendar.HoursPerDay, frm.Res.WorkingHours(tBegin, tEnd)))
        Else
            node.SetValue(ColIDs.Duration_act, Conv_Single_to_DurationString(DateInterval.Hour, 24, (tEnd - tBegin).TotalHours))
        End If
    End Sub

    ''' <summary>
    ''' After an entry: begin and end give the duration, begin and duration the end, the work is
    ''' the person's working hours from begin to end times the capacity; the row is marked
    ''' modified and the parents and the per-day list follow. Column is the edited column, -1 for the tree's focused column.
    ''' </summary>
    Public Sub Calc_dependend_values_of_act_time(ByVal frm As Form1, ByVal node As TreeListNode, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal Column As Integer)
        If Column = -1 And treeList.FocusedColumn IsNot Nothing Then Column = treeList.FocusedColumn.AbsoluteIndex

        If node(ColIDs.Level) = 99 Then
            Dim WorkTime As Boolean = node(ColIDs.Worktime_Realtime) = sWorktime
            Dim HoursPerDay As Single = frm.Res.MainCalendar.HoursPerDay
            If IsNothing(node(ColIDs.Capacity)) Then node.SetValue(ColIDs.Capacity, 100)
            If IsDate(node(ColIDs.tBegin_act)) Then
                Dim tBegin As Date = node(ColIDs.tBegin_act)
                If (Column = ColIDs.Duration_act Or Not IsDate(node(ColIDs.tEnd_act))) And CStr(node(ColIDs.Duration_act)) <> "" Then
                    Dim Hours As Single = Conv_DurationString_to_Single(DateInterval.Hour, WorkTime, HoursPerDay, node(ColIDs.Duration_act))
                    node.SetValue(ColIDs.tEnd_act, If(WorkTime, frm.Res.WorkEnd(tBegin, Hours), tBegin.AddHours(Hours)))
                End If
                If IsDate(node(ColIDs.tEnd_act)) Then
                    SetDuration(frm, ColIDs, node)
                    node.SetValue(ColIDs.Work_act, Conv_Single_to_WorkString(DateInterval.Hour, frm.Res.WorkingHours(tBegin, node(ColIDs.tEnd_act)) * node(ColIDs.Capacity) / 100))
                End If
            End If
            node.SetValue(ColIDs.LastModification, Now)
            For Each c In {ColIDs.tBegin_act, ColIDs.tEnd_act, ColIDs.Work_act, ColIDs.Work_act_div_pld}
                Set_Value_to_Parents(frm, ColIDs, node, c, Nothing, False)
            Next
            Fill_Lst_DurationPerDay(treeList, ColIDs, frm)
        ElseIf node(ColIDs.Level) = 98 Then
            node.SetValue(ColIDs.LastModification, Now)
            Set_Value_to_Parents(frm, ColIDs, node, ColIDs.Completed, Nothing, False)
            Set_Value_to_Parents(frm, ColIDs, node, ColIDs.CompletedPercent, Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Once a new time row has its begin and its end or duration, it gets its number and its
    ''' task a new empty time row after it. True when that happened.
    ''' </summary>
    Public Function Add_EmptyTimeNode(ByVal node As TreeListNode, ByVal ColIDs As STR_COLUMN_IDS, ByVal treeList As TreeList, ByVal Refresh As Boolean) As Boolean
        If node(ColIDs.Level) <> 99 OrElse Not IsNothing(node(ColIDs.No)) Then Return False
        If Not (IsDate(node(ColIDs.tBegin_act)) And (IsDate(node(ColIDs.tEnd_act)) Or CStr(node(ColIDs.Duration_act)) <> "")) Then Return False

        Dim n As Integer = Val(Replace(node(ColIDs.Name), fTrans("Zeit"), ""))
        node.SetValue(ColIDs.No, n)
        node.SetValue(ColIDs.Completed, False)
        If node.ImageIndex = ImageIndx.iStart Then
            node.ImageIndex = -1
            node.SelectImageIndex = -1
        End If
        AppendEmptyTimeRow(treeList, ColIDs, node.ParentNode, n + 1, node(ColIDs.Worktime_Realtime))
        Set_Value_to_Parents(treeList.FindForm(), ColIDs, node, ColIDs.Times, Nothing, False)
        If Refresh Then treeList.Refresh()
        Return True
    End Function

    ''' <summary>
    ''' The row of the running timer: the one with the stop picture.
    ''' </summary>
    Public Function GetRunningTimeNode(ByVal node As TreeListNode) As Boolean
        Return node.ImageIndex = ImageIndx.iStop
    End Function

    ''' <summary>
    ''' Run every second: the running time row's end becomes now, and its duration, work and the
    ''' parents' totals follow. Its Completed cell stays empty while it runs.
    ''' </summary>
    Public Class RunningTimer
        Inherits TreeListOperation

        Public Overrides Sub Execute(ByVal node As TreeListNode)
            If Not GetRunningTimeNode(node) Then Exit Sub
            Dim frm As Form1 = node.TreeList.FindForm()
            node.SetValue(frm.ColIDs.tEnd_act, Now)
            node.SetValue(frm.ColIDs.Completed, Nothing)
            Calc_dependend_values_of_act_time(frm, node, frm.ColIDs, node.TreeList, frm.ColIDs.tEnd_act)
        End Sub
    End Class

    ''' <summary>
    ''' Opens the rows above the level in the ribbon's level box and closes the others.
    ''' </summary>
    Public Class ExpandToLevel
        Inherits TreeListOperation

        Public Overrides Sub Execute(ByVal node As TreeListNode)
            Dim frm As Form1 = node.TreeList.FindForm()
            node.Expanded = node(frm.ColIDs.Level) < CInt(frm.iLevel.EditValue)
        End Sub
    End Class

    ''' <summary>
    ''' Writes the rows changed since the last store to the store file; where it wrote, the form
    ''' has values to store and its save buttons are enabled.
    ''' </summary>
    Public Sub StoreValues(ByVal StoreFilename As String, ByVal treeList As TreeList, ByVal ColIDs As STR_COLUMN_IDS, ByVal Res As Resource)
        Dim StoreTime As Date = Now
        Dim Writer As New Form1.WriteTimesToCSV(StoreFilename, treeList, ColIDs, Res, LastStoreTime)
        treeList.NodesIterator.DoOperation(Writer)
        LastStoreTime = StoreTime
        If Writer.ValuesToStore Then
            Dim frm As Form1 = treeList.FindForm()
            frm.ValuesToStore = True
            frm.iSaveRestart.Enabled = True
            frm.iSaveExit.Enabled = True
        End If
    End Sub

#End Region

End Module
