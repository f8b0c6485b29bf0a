' Drives a DevExpress TreeList of tasks and their time entries, where a numeric Level column
' chooses how each node behaves. The paint handler styles cells by level and also rewrites names
' to add or drop an overlap marker. The filter handler sets node visibility from the Filters
' flags. Edits are recalculated and saved, and a start/stop picture on a node runs a single timer.
' Shared fields connect the handlers: MouseMove sets ColUnderMouse, and BeforeFocusNode reads it.
' TimerIsRunning is set by the image click and checked when focus changes, and NodeToCheck is
' filled just before an overlap search.
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.Windows
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes.Operations

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "TimeNode Form DevExpress"

    ''' <summary>
    ''' Runs every time a cell is painted, so any value written here into a node happens during
    ''' painting. Later appearance rules overwrite earlier ones, so the order of the blocks decides
    ''' the final colour.
    ''' </summary>
    Private Sub treelist_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles treeList.NodeCellStyle
        ' Skips cells whose column index lies beyond the tree's column collection.
        If e.Column.AbsoluteIndex > treeList.Columns.Count - 1 Then Exit Sub

        'Cell Style
        Dim nLevel As Integer = e.Node(ColIDs.Level)
        ' Font and colour by level: 1 is bold dark blue, 2 is bold underlined, 3 to 90 are
        ' underlined, 98 is dark blue and 99 is brown. Any other level, such as 0, 91 to 97 or
        ' 100, keeps the default look.
        If nLevel = 1 Then
            ' Builds the font from the current one, so its family and size stay and only the style
            ' changes.
            e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Bold)
            e.Appearance.ForeColor = Color.DarkBlue
        ElseIf nLevel = 2 Then
            e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Bold Or FontStyle.Underline)
        ElseIf nLevel >= 3 And nLevel <= 90 Then
            e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Underline)
        ElseIf nLevel = 98 Then
            e.Appearance.ForeColor = Color.DarkBlue
        ElseIf nLevel = 99 Then
            e.Appearance.ForeColor = Color.Brown
        End If

        ' The overlap check runs only for level-99 rows whose actual begin and end both parse as
        ' dates.
        If e.Node(ColIDs.Level) = 99 Then
            If IsDate(e.Node(ColIDs.tEnd_act)) And IsDate(e.Node(ColIDs.tBegin_act)) Then
                'evtl. Warnung bzgl. Überlagerungen einfügen
                Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
                ' Stores the row being painted in the shared NodeToCheck field immediately before
                ' the tree-wide search runs.
                NodeToCheck = e.Node
                ' FindNode returns the first node the predicate accepts, or Nothing when none
                ' matches.
                nd = treeList.FindNode(AddressOf CheckOverlapsForNodeCellStyle)
                If Not IsNothing(nd) Then
                    ' Appends the translated marker only when the name lacks it, so repainting the
                    ' same row never stacks it twice.
                    If InStr(e.Node(ColIDs.Name), fTrans(" (Überlagerung!)")) = 0 Then
                        e.Node.SetValue(ColIDs.Name, e.Node(ColIDs.Name) & fTrans(" (Überlagerung!)"))
                    End If
                Else
                    ' When no match is found, any marker left from an earlier paint is removed
                    ' from the name again.
                    If InStr(e.Node(ColIDs.Name), fTrans(" (Überlagerung!)")) <> 0 Then
                        e.Node.SetValue(ColIDs.Name, Replace(e.Node(ColIDs.Name), fTrans(" (Überlagerung!)"), ""))
                    End If
                End If
            End If

        End If

        'Cell Style
        '--------------
        If IsCellEditable(ColIDs, treeList, e.Node, e.Column.AbsoluteIndex) Then
            ' Editable cells get a pale yellow background, or a light orange one if the name
            ' carries the overlap marker. Later blocks can still override this.
            e.Appearance.BackColor = Color.LemonChiffon
            If InStr(e.Node(ColIDs.Name), fTrans(" (Überlagerung!)")) <> 0 Then
                e.Appearance.BackColor = Color.Moccasin
            End If
        End If


        'Highlight condition:
        If e.Node(ColIDs.Level) = 98 And e.Column.AbsoluteIndex = ColIDs.CompletedPercent Then
            ' When the actual/planned ratio is empty, a level-98 CompletedPercent cell is always
            ' painted green.
            If Not IsNothing(e.Node(ColIDs.Work_act_div_pld)) Then
                ' Green means the two values differ by less than 0.1. For example, 0.45 against
                ' 0.5 (a difference of 0.05) turns green, while 0.3 against 0.5 does not.
                If Math.Abs(e.Node(ColIDs.CompletedPercent) - e.Node(ColIDs.Work_act_div_pld)) < 0.1 Then
                    e.Appearance.BackColor = LightGreen2
                End If
            Else
                e.Appearance.BackColor = LightGreen2
            End If
        End If

        'Activated
        If e.Node.ImageIndex = ImageIndx.iStop Then
            ' A node showing the stop picture, which marks the running timer, overrides the
            ' colours chosen above.
            e.Appearance.ForeColor = Color.Black
            e.Appearance.BackColor = Color.MistyRose
        End If

        'Completed is true:
        If e.Node(ColIDs.Level) = 99 Then
            ' Level-99 rows take their completed look from the parent's Completed flag; every
            ' other row uses its own flag. This comes after the stop-picture rule, so it wins over
            ' it.
            If e.Node.ParentNode(ColIDs.Completed) = True Then
                e.Appearance.ForeColor = Color.Black
                e.Appearance.BackColor = Color.WhiteSmoke
            End If
        ElseIf e.Node(ColIDs.Completed) = True Then
            e.Appearance.ForeColor = Color.Black
            e.Appearance.BackColor = Color.WhiteSmoke
        End If


        ' Painted last, so the Completed cell of a level-98 row keeps its yellow even when the row
        ' is grey as completed.
        If e.Node(ColIDs.Level) = 98 And e.Column.AbsoluteIndex = ColIDs.Completed Then
            e.Appearance.BackColor = Color.LemonChiffon
        End If


    End Sub


    ''' <summary>
    ''' Reacts to any committed cell edit. Derived values are recalculated and saved only for the
    ''' listed columns.
    ''' </summary>
    Private Sub treeList_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CellValueChangedEventArgs) Handles treeList.CellValueChanged

        ' In normal mode the edited node is handed to Add_EmptyTimeNode with False. The per-day
        ' duration list skips this call.
        If Not Filters.ListDurationPerDay Then
            Add_EmptyTimeNode(e.Node, ColIDs, treeList, False)
        End If

        Select Case e.Column.AbsoluteIndex
            Case ColIDs.Worktime_Realtime, ColIDs.tBegin_act, ColIDs.tEnd_act, ColIDs.Duration_act, ColIDs.Capacity, ColIDs.Completed, ColIDs.CompletedPercent, ColIDs.Note
                ' Recalculation runs before StoreValues, so the file receives the updated derived
                ' values.
                Calc_dependend_values_of_act_time(Me, e.Node, ColIDs, treeList, -1)
                StoreValues(StoreFilename, treeList, ColIDs, Res)
        End Select

        ' While the per-day list is shown, the filter button's Click handler is run twice in a row
        ' after each edit.
        If Filters.ListDurationPerDay Then
            Btn_FilterDurationPerDay.PerformClick()
            Btn_FilterDurationPerDay.PerformClick()
        End If

    End Sub


    ''' <summary>
    ''' While the timer runs, moving focus into any column except Name raises a warning and locks
    ''' that column for editing.
    ''' </summary>
    Private Sub treeList_BeforeFocusNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeFocusNodeEventArgs) Handles treeList.BeforeFocusNode
        'Verhindert, dass während eines laufenden Timers Daten in der Tabelle editiert werden können.

        Static timeStampLastMsg As Decimal
        ' The Decimal is filled with a raw QueryPerformanceCounter reading. The 1000 below is a
        ' count of counter ticks, not a time unit.
        Dim timeStamp As Decimal
        If TimerIsRunning = True Then
            If ColUnderMouse <> ColIDs.Name Then
                QueryPerformanceCounter(timeStamp)
                ' Throttles the warning. It is shown when none was shown before, or when the
                ' counter has moved more than 1000 ticks since the last one.
                If timeStampLastMsg = 0 Or timeStamp - timeStampLastMsg > 1000 Then
                    MessageBoxEx.Show("Timer", _
                                      fTrans("Bitte stoppen Sie zuerst den noch laufenden Timer!"), _
                                      fTrans("Wenn ein Timer aktiv ist, kann die Tabelle nicht editiert werden."), _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Warning, _
                                      MessageBoxDefaultButton.Button1, _
                                      9999, _
                                      "", _
                                      False)
                    QueryPerformanceCounter(timeStampLastMsg)
                    ' Resetting ColUnderMouse to Name stops further warnings until MouseMove
                    ' reports another column.
                    treeList.Columns(ColUnderMouse).OptionsColumn.AllowEdit = False
                    ColUnderMouse = ColIDs.Name
                End If
            End If
        Else
            ' Without a running timer, edit permission for the column under the mouse is
            ' recomputed for the node about to be focused.
            treeList.Columns(ColUnderMouse).OptionsColumn.AllowEdit = IsCellEditable(ColIDs, treeList, e.Node, ColUnderMouse)
        End If


    End Sub

    ''' <summary>
    ''' Decides every node's visibility itself and marks the event handled, so the tree's own
    ''' filtering is not applied.
    ''' </summary>
    Private Sub treeList_FilterNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FilterNodeEventArgs) Handles treeList.FilterNode

        ' In per-day mode filtering is switched off, and the event is left unhandled.
        If Filters.ListDurationPerDay Then
            treeList.OptionsBehavior.EnableFiltering = False
            Exit Sub
        End If

        Dim show_not_filtered_out As Boolean
        ' Stage one applies only to levels 2 to 98. Other levels pass straight on.
        If e.Node(ColIDs.Level) > 1 And e.Node(ColIDs.Level) <= 98 Then

            'Tasks
            show_not_filtered_out = False

            ' The Running and Completed flags each let through their own kind of task, so with
            ' both off only the modification-time rule can keep a task.
            If Filters.Running_Tasks = True Then
                If e.Node(ColIDs.Completed) = False Then show_not_filtered_out = True
            End If
            If Filters.Completed_Tasks = True Then
                If e.Node(ColIDs.Completed) Then show_not_filtered_out = True
            End If
            ' A task modified after one minute before the application started stays visible in
            ' this stage.
            If IsDate(e.Node(ColIDs.LastModification)) Then
                If e.Node(ColIDs.LastModification) > AppStartTime.AddMinutes(-1) Then
                    show_not_filtered_out = True
                End If
            End If

            'Keine Zeiten:
            '-------------
        Else
            ' Levels outside 2 to 98 always pass stage one.
            show_not_filtered_out = True
        End If

        If show_not_filtered_out Then

            ' Stage two resets the result for levels 2 to 98, leaving only the times-count flags
            ' to decide. For example, Times = 0 with only TasksWith_Times set hides the task.
            If e.Node(ColIDs.Level) <= 98 And e.Node(ColIDs.Level) > 1 Then
                show_not_filtered_out = False
                If Filters.TasksWith_Times = True Then
                    If e.Node(ColIDs.Times) > 0 Then show_not_filtered_out = True
                End If
                If Filters.TasksWithout_Times = True Then
                    If e.Node(ColIDs.Times) = 0 Then show_not_filtered_out = True
                End If
            Else
                show_not_filtered_out = True
            End If


            'Times:
            '-------
            If e.Node(ColIDs.Level) = 99 Then
                ' When Parent_Times is off, a time entry whose parent sits below level 98 is
                ' hidden.
                If Filters.Parent_Times = False Then
                    If Not IsNothing(e.Node.ParentNode) Then
                        If e.Node.ParentNode(ColIDs.Level) < 98 Then show_not_filtered_out = False
                    End If
                End If
                ' When All_Times is off, only the two highest-numbered entries under a level-98
                ' parent stay. Each number is read with Val after the translated word "Zeit" is
                ' removed from the name.
                If Filters.All_Times = False Then
                    If e.Node.ParentNode(ColIDs.Level) = 98 Then
                        'Nur das letzte Element anzeigen:
                        Dim maxval As Integer = 0
                        Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
                        Dim timeNumber As Long
                        For Each nd In e.Node.ParentNode.Nodes
                            timeNumber = Val(Replace(nd(ColIDs.Name), fTrans("Zeit"), ""))
                            If timeNumber > maxval Then maxval = timeNumber
                        Next

                        ' Example: siblings numbered 1 to 5 give maxval 5. Entries below 4 are
                        ' hidden, so entries 4 and 5 remain.
                        If Val(Replace(e.Node(ColIDs.Name), fTrans("Zeit"), "")) < maxval - 1 Then
                            show_not_filtered_out = False
                        End If
                    End If
                End If

                ' Every time entry of a completed parent is hidden.
                If e.Node.ParentNode(ColIDs.Completed) Then show_not_filtered_out = False
            End If

            'Activated
            If e.Node.ImageIndex = ImageIndx.iStop Then
                ' The running-timer node is always shown here, overriding the filter flags above.
                show_not_filtered_out = True
            End If

            'Modified
            If IsDate(e.Node(ColIDs.LastModification)) Then
                ' Nodes changed since the application started reappear. Unlike stage one, there is
                ' no one-minute margin here.
                If e.Node(ColIDs.LastModification) > AppStartTime Then
                    show_not_filtered_out = True
                End If
            End If

            ' Levels 100 and 0 are always hidden, whatever the rules above decided.
            If e.Node(ColIDs.Level) = 100 Then
                show_not_filtered_out = False
            End If

            If e.Node(ColIDs.Level) = 0 Then
                show_not_filtered_out = False
            End If

        End If

        ' A node that failed stage one is hidden without the later rules, including the
        ' running-timer and modified exceptions.
        e.Node.Visible = show_not_filtered_out
        e.Handled = True
        ' Re-enables filtering, which the per-day branch turns off.
        treeList.OptionsBehavior.EnableFiltering = True

    End Sub

    ''' <summary>
    ''' Records the column under the pointer and shows or hides a hint at every mouse move.
    ''' </summary>
    Private Sub treeList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeList.MouseMove
        Dim hInfo As TreeListHitInfo

        Dim showToolTip As Boolean = False
        Dim ToolTipTxt As String = ""
        hInfo = treeList.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))

        ' ColUnderMouse keeps its last value when the pointer is over no column. BeforeFocusNode
        ' uses that value.
        If Not hInfo.Column Is Nothing Then
            ColUnderMouse = hInfo.Column.AbsoluteIndex
        End If

        If hInfo.HitInfoType = HitInfoType.Cell Then
            ' The Worktime_Realtime hint explains the current mode. The text is empty when the
            ' value equals neither sRealtime nor sWorktime.
            If ColUnderMouse = ColIDs.Worktime_Realtime Then
                If hInfo.Node(ColIDs.Worktime_Realtime) = sRealtime Then
                    ToolTipTxt = fTrans("Berechnung von Ende bzw. Dauer") & vbCrLf
                    ToolTipTxt = ToolTipTxt & fTrans("in Echtzeit (Dauer = Ende - Beginn)")
                ElseIf hInfo.Node(ColIDs.Worktime_Realtime) = sWorktime Then
                    ToolTipTxt = fTrans("Berechnung von Ende bzw. Dauer unter") & vbCrLf
                    ToolTipTxt = ToolTipTxt & fTrans("Berücksichtigung arbeitsfreier Zeiten")
                End If
                showToolTip = True
            ElseIf ColUnderMouse = ColIDs.CompletedPercent Then
                'Attrib.
                ' The tooltip depends on the painted color, so it appears only where the green
                ' highlight was not overwritten.
                If GetCellAppearance(treeList, hInfo.Node, treeList.Columns(ColIDs.CompletedPercent)).BackColor = LightGreen2 Then
                    ToolTipTxt = fTrans("Erledigungsumfang mit grünem Hintergrund, wenn er dem") & vbCrLf
                    ToolTipTxt = ToolTipTxt & fTrans("Verhältnis des Ist- zum geplanten Aufwand entspricht.")
                    showToolTip = True
                End If
            End If
        ElseIf hInfo.HitInfoType = HitInfoType.SelectImage Then
            ' The start and stop pictures start and stop a timer; the folder pictures mark tasks
            ' with and without recorded times.
            If hInfo.Node.SelectImageIndex = ImageIndx.iStart Then
                ToolTipTxt = fTrans("Zeitmessung starten")
                showToolTip = True
            ElseIf hInfo.Node.SelectImageIndex = ImageIndx.iStop Then
                ToolTipTxt = fTrans("Zeitmessung stoppen")
                showToolTip = True
            ElseIf hInfo.Node.SelectImageIndex = ImageIndx.FolderWithTime Then
                ToolTipTxt = fTrans("Vorgang mit erfassten Zeiten")
                showToolTip = True
            ElseIf hInfo.Node.SelectImageIndex = ImageIndx.FolderWithoutTime Then
                ToolTipTxt = fTrans("Vorgang ohne erfasste Zeiten")
                showToolTip = True
            End If
        End If

        ' With no hint chosen, any open hint is hidden, so it disappears as soon as the pointer
        ' leaves a qualifying spot.
        If showToolTip Then
            Dim ti As New DevExpress.Utils.ToolTipControlInfo(hInfo.MousePoint, ToolTipTxt)
            ToolTipController1.ShowHint(ti)
        Else
            ToolTipController1.HideHint()
        End If

    End Sub

    ''' <summary>
    ''' Only rows of level 0, 99 or above can stay selected.
    ''' </summary>
    Private Sub treeList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeList.SelectionChanged

        If IsNothing(treeList.FocusedNode) Then Exit Sub
        Dim FocusedNodeLevel As Object
        FocusedNodeLevel = treeList.FocusedNode(ColIDs.Level)
        ' Levels 1 to 98 are deselected as soon as they gain focus.
        If (FocusedNodeLevel >= 1 AndAlso FocusedNodeLevel <= 98) Then
            treeList.FocusedNode.Selected = False
            Exit Sub
        End If

        ' When a level-99 row is focused, its begin, end, duration, capacity and actual work are
        ' copied into the node found by CheckOverlapps.
        If FocusedNodeLevel = 99 Then
            Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim ind, ival As Object
            nd = treeList.FindNode(AddressOf CheckOverlapps)
            For Each ind In treeList.Columns
                ival = ind.AbsoluteIndex
                If ival = ColIDs.tBegin_act OrElse _
                    ival = ColIDs.tEnd_act OrElse _
                    ival = ColIDs.Duration_act OrElse _
                    ival = ColIDs.Capacity OrElse _
                    ival = ColIDs.Work_act Then
                    ' Any exception from the copy is swallowed, including the one raised when
                    ' FindNode returned Nothing.
                    Try
                        nd.SetValue(ind.AbsoluteIndex, treeList.FocusedNode(ind.AbsoluteIndex))
                    Catch
                    End Try
                End If
            Next

        End If

    End Sub

#End Region

#Region "Timer-Funktionalität"

    ''' <summary>
    ''' Clicking a node's picture starts or stops the timer, and only one node runs at a time.
    ''' </summary>
    Private Sub treeList_SelectImageClick(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeClickEventArgs) Handles treeList.SelectImageClick
        Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
        If treeList.FocusedNode Is Nothing Then Exit Sub

        'Start timer:
        If treeList.FocusedNode.ImageIndex = ImageIndx.iStart Then
            ' Before a new timer starts, any node found as running is stopped and saved, in the
            ' same way as the stop branch below.
            nd = treeList.FindNode(AddressOf GetRunningTimeNode)
            If Not (nd Is Nothing) Then
                TimerIsRunning = False
                If Add_EmptyTimeNode(nd, ColIDs, treeList, False) Then
                    nd.ImageIndex = -1
                    nd.SelectImageIndex = -1
                    StoreValues(StoreFilename, treeList, ColIDs, Res)
                End If
            End If

            ' The clicked node takes the stop picture, which the paint and filter handlers treat
            ' as the active timer.
            treeList.FocusedNode.ImageIndex = ImageIndx.iStop
            treeList.FocusedNode.SelectImageIndex = ImageIndx.iStop
            ' The timer only works with real time, so any other mode is switched to sRealtime
            ' after the warning.
            If treeList.FocusedNode(ColIDs.Worktime_Realtime) <> sRealtime Then
                MessageBoxEx.Show("Timer", _
                      fTrans("Die Timer-Funktion unterstützt nur Echtzeit!"), _
                      fTrans("Die Einstellung wurde daher entsprechend geändert."), _
                      MessageBoxButtons.OK, _
                      MessageBoxIcon.Warning, _
                      MessageBoxDefaultButton.Button1, _
                      9999, _
                      "", _
                      False)
                treeList.FocusedNode.SetValue(ColIDs.Worktime_Realtime, sRealtime)
            End If


            ' The start time is the current time with seconds removed, and capacity is set to 100.
            treeList.FocusedNode.SetValue(ColIDs.tBegin_act, RemoveSeconds(Now))
            treeList.FocusedNode.SetValue(ColIDs.Capacity, 100)
            TimerIsRunning = True

            Exit Sub
        End If

        'Stop timer:
        If treeList.FocusedNode.ImageIndex = ImageIndx.iStop Then
            ' The flag is cleared first. The picture is cleared and the data saved only when
            ' Add_EmptyTimeNode returns True; otherwise the node keeps the stop picture.
            TimerIsRunning = False
            If Add_EmptyTimeNode(treeList.FocusedNode, ColIDs, treeList, False) Then
                treeList.FocusedNode.ImageIndex = -1
                treeList.FocusedNode.SelectImageIndex = -1
                StoreValues(StoreFilename, treeList, ColIDs, Res)
            End If
            Exit Sub
        End If

    End Sub

#End Region

#Region "DevExpress-Tooltip"

    ''' <summary>
    ''' Builds a cell hint showing the cell value, the column caption and the node Id, for example
    ''' "12.5 (Column: Duration, Node ID: 7)".
    ''' </summary>
    Private Sub toolTipController1_GetActiveObjectInfo(ByVal sender As Object, ByVal e As DevExpress.Utils.ToolTipControllerGetActiveObjectInfoEventArgs)

        ' Check whether the pointer is over a TreeList and within the cell region.
        If TypeOf (e.SelectedControl) Is DevExpress.XtraTreeList.TreeList Then
            Dim tree As DevExpress.XtraTreeList.TreeList = e.SelectedControl

            ' Calculate hit info.
            Dim hi As DevExpress.XtraTreeList.TreeListHitInfo = tree.CalcHitInfo(e.ControlMousePosition)

            ' Check whether the pointer is over a cell.
            If hi.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
                ' Create a tooltip info object specifying the ID of the row, the ID of the column, and the text for the hint.
                Dim tooltipInfo As Object = New DevExpress.XtraTreeList.ViewInfo.TreeListCellToolTipInfo(hi.Node, hi.Column, Nothing)
                ' String.Format calls ToString on the cell value, so an empty cell shows nothing
                ' before the parenthesis.
                Dim text As String = String.Format("{0} (Column: {1}, Node ID: {2})", hi.Node.Item(hi.Column), hi.Column.Caption, hi.Node.Id)

                ' Specify information needed to display a tooltip.
                e.Info = New DevExpress.Utils.ToolTipControlInfo(tooltipInfo, text)
            End If
        End If
    End Sub

#End Region

#Region "DevExpress-Misc"

    ''' <summary>
    ''' Sends an Enter keystroke to the active window when the date popup closes, just as if the
    ''' user pressed Enter after choosing a date.
    ''' </summary>
    Private Sub RepositoryItemDateEdit1_Closed(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles RepositoryItemDateEdit1.Closed
        System.Windows.Forms.SendKeys.Send("{Enter}")
    End Sub

    ''' <summary>
    ''' Each change of the spin value runs a new ExpandToLevel operation over every node through the
    ''' tree's NodesIterator.
    ''' </summary>
    Private Sub RepositoryItemSpinEdit3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepositoryItemSpinEdit3.ValueChanged
        Dim obj As New ExpandToLevel
        treeList.NodesIterator.DoOperation(obj)
    End Sub

#End Region

End Class
