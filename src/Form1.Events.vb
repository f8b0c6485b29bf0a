' Handles the events of a ribbon form that keeps time entries in a tree list. It loads resource
' groups and resources from an OleDb database into two combo boxes. It also answers ribbon
' buttons, lays out the controls when the window is resized, and saves settings when the form
' closes. Filter buttons store their state in Filters and then make the tree filter again, and the
' expand buttons run node operations over every node through NodesIterator. The save, exit and
' restart buttons talk to FormClosing only through the registry values Save and SaveRestart under
' RegRoot, which decide whether the user is asked to discard entries.
Imports System.Data
Imports System.Data.OleDb
Imports System.Deployment.Application
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.Utils.Menu

Imports System.IO
Imports System.Xml.Serialization


Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Runs two queries on the shared Connection, both restricted to Kennung = 200. The first fills
    ''' ResourceGroups and ComboBox_Groups. The second fills Resources in name order. Both pick the
    ''' entries that match the current Res.
    ''' </summary>
    Private Sub Fill_Group_and_Resource_List()

        Dim Command As OleDbCommand
        Dim Reader As OleDbDataReader

        ' Bearbeitergruppen
        Command = New OleDbCommand
        Command.Connection = Me.Connection
        Dim Statement As String = "SELECT Ord_ID, Bezeich FROM Ordner WHERE Kennung = 200"
        Command.CommandText = Statement
        Reader = Command.ExecuteReader

        While Reader.Read
            ' Rows without an Ord_ID are skipped, so every stored group and resource has one.
            If Not IsDBNull(Reader.Item("Ord_ID")) Then
                Dim ResourceGroup As New ResourceGroup

                ResourceGroup.Name = Reader.Item("Bezeich")
                ResourceGroup.Ord_ID = Reader.Item("Ord_ID")
                Me.ResourceGroups.Add(ResourceGroup)

                Me.ComboBox_Groups.Items.Add(ResourceGroup.Name)

                ' Selecting the group raises iGroup_EditValueChanged. At that point Resources may
                ' still be empty, which is why the resource combo is cleared again below.
                If ResourceGroup.Ord_ID = Res.Ord_ID Then
                    Me.iGroup.EditValue = ResourceGroup.Name
                End If
            End If
        End While

        ' The first reader is closed before the second command runs on the same connection.
        Reader.Close()
        Command.Dispose()

        ' Bearbeiter
        Me.ComboBox_Resources.Items.Clear()
        Dim Command_Res As New OleDbCommand
        Command_Res.Connection = Me.Connection
        Statement = "SELECT Ord_ID, Pro_ID, ID_Nr, Bezeich FROM Projekte WHERE Kennung = 200 ORDER BY Bezeich"
        Command_Res.CommandText = Statement
        Dim Reader_Res As OleDbDataReader = Command_Res.ExecuteReader

        While Reader_Res.Read
            If Not IsDBNull(Reader_Res.Item("Ord_ID")) Then
                Dim Resource As New Resource

                Resource.Name = Reader_Res.Item("Bezeich")
                Resource.Ord_ID = Reader_Res.Item("Ord_ID")
                Resource.Pro_ID = Reader_Res.Item("Pro_ID")
                Resource.ID_No = Reader_Res.Item("ID_Nr")
                Me.Resources.Add(Resource)
            End If
        End While

        Reader_Res.Close()
        Command_Res.Dispose()

        ' Ressourcen in der Combobox hinzufügen
        For Each Resource In Me.Resources
            ' The resource combo lists all resources from every group, not only those of the
            ' selected group.
            Me.ComboBox_Resources.Items.Add(Resource.Name)

            ' A resource is selected only when both Ord_ID and Pro_ID match Res. With duplicate
            ' matches, the last one in name order wins.
            If Resource.Ord_ID = Res.Ord_ID And Resource.Pro_ID = Res.Pro_ID Then Me.iResource.EditValue = Resource.Name
        Next

    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' A node whose Completed cell holds Nothing counts as a running timer. Its parent's Name
        ' is shown in the message.
        Dim RunningTimer As TreeListNode = Me.treeList.FindNode(Function(node) node.Item(Me.ColIDs.Completed) Is Nothing)

        Dim iResult As Integer
        Dim bCancel As Boolean

        If Not RunningTimer Is Nothing Then

            bCancel = False
            'Show the dialog        
            iResult = MessageBoxEx.Show( _
                Tools.fTrans("Timer stoppen"), _
                Tools.fTrans("Bitte stoppen Sie zuerst den noch laufenden Timer!"), _
                Tools.fTrans("Siehe Vorgang '" & RunningTimer.ParentNode().Item(Me.ColIDs.Name).ToString() & "'"), _
                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 9999, "", bCancel)

            ' Closing is refused while any timer runs, so nothing below, including the settings
            ' files, is written.
            e.Cancel = True

            Exit Sub
        End If

        ' Save is "0" after iExit, or when the value is missing because the default is "0". The
        ' save buttons set it to "1", which skips this whole question.
        If Me.ValuesToStore And My.Computer.Registry.GetValue(Me.RegRoot & "TimeTracking", "Save", "0") = "0" Then
            If Not IsNothing(Me.StoreFilename) Then
                If My.Computer.FileSystem.GetFileInfo(Me.StoreFilename).Exists Then

                    bCancel = False

                    'Show the dialog        
                    iResult = MessageBoxEx.Show( _
                        Tools.fTrans("Eingaben verwerfen?"), _
                        Tools.fTrans("Sollen Ihre Eingaben bzw. Änderungen verworfen werden?"), _
                        Tools.fTrans("Wenn Sie auf 'Ja' klicken, werden Ihre Eingaben verworfen, bei 'Nein' werden Ihre Eingaben vor dem Schließen der Zeiterfassung in die A-Plan-Datenbank übernommen."), _
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, 9999, "", bCancel)

                    ' Cancel aborts the close before any settings are written.
                    If iResult = System.Windows.Forms.DialogResult.Cancel Then
                        'Cancel the closing event of the form
                        e.Cancel = True

                        Exit Sub
                    End If

                Else
                    ' Without a store file there is nothing to discard, so the case is treated as
                    ' "No" and Save is set to "1".
                    iResult = Windows.Forms.DialogResult.No
                End If

                ' "Yes" deletes the stored entries and resets both registry flags. "No" only sets
                ' Save to "1".
                If iResult = Windows.Forms.DialogResult.Yes Then
                    If My.Computer.FileSystem.GetFileInfo(Me.StoreFilename).Exists Then
                        My.Computer.FileSystem.DeleteFile(Me.StoreFilename)
                    End If

                    My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "0")
                    My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "SaveRestart", "0")
                Else
                    My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "1")
                End If
            End If

        End If


        ' Einstellungen merken
        Try

            ' Each of the three Try blocks swallows its own errors. A failure to write one file
            ' therefore neither stops the others nor blocks closing.
            Dim FileName As String = Me.Profile_Path_local & "\TimeTrackingSettings.xml"

            If My.Computer.FileSystem.FileExists(FileName) Then
                My.Computer.FileSystem.DeleteFile(FileName)
            End If

            Dim TimeTracking_Properties As New TimeTrackingProperties
            TimeTracking_Properties.WindowState = Me.WindowState
            TimeTracking_Properties.Top = Me.Top
            TimeTracking_Properties.Left = Me.Left
            TimeTracking_Properties.Width = Me.Width
            TimeTracking_Properties.Height = Me.Height

            TimeTracking_Properties.Worktime = Me.iWorktime.Down
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Worktime", Me.iWorktime.Down)

            TimeTracking_Properties.AllTimes = Me.iAllTimes.Down
            TimeTracking_Properties.TasksWithTimes = Me.iTasksWithTimes.Down
            TimeTracking_Properties.TasksWithoutTimes = Me.iTasksWithoutTimes.Down

            TimeTracking_Properties.Level = Me.iLevel.EditValue
            TimeTracking_Properties.RunningTasks = Me.iRuningTasks.Down
            TimeTracking_Properties.CompletedTasks = Me.iCompletedTasks.Down

            TimeTracking_Properties.TopVisibleNodeIndex = Me.treeList.TopVisibleNodeIndex

            ' The old file was deleted above, so the XML written here replaces it completely.
            Dim objStreamWriter As New StreamWriter(FileName)
            Dim x As New XmlSerializer(TimeTracking_Properties.GetType)
            x.Serialize(objStreamWriter, TimeTracking_Properties)
            objStreamWriter.Close()

        Catch ex As Exception
        End Try


        Try

            ' Aufgeklappte Vorgänge merken
            Dim FileName As String = Me.Profile_Path_local & "\TimeTrackingOpenTasks.xml"

            If My.Computer.FileSystem.FileExists(FileName) Then
                My.Computer.FileSystem.DeleteFile(FileName)
            End If

            Dim TaskIDs As New List(Of TaskID)
            ' SaveExpandedTaskIDs is given the TaskIDs list and fills it while the iterator visits
            ' every node. The same list object is then serialized.
            Dim ExpandAction As New SaveExpandedTaskIDs(Me.ColIDs, TaskIDs)

            Me.treeList.NodesIterator.DoOperation(ExpandAction)

            Dim objStreamWriter As New StreamWriter(FileName)
            Dim x As New XmlSerializer(TaskIDs.GetType)
            x.Serialize(objStreamWriter, TaskIDs)
            objStreamWriter.Close()

        Catch ex As Exception
        End Try


        Try

            ' Spaltenausrichtung und Position merken

            Dim FileName As String = Me.Profile_Path_local & "\TimeTrackingListLayout.xml"

            Me.treeList.SaveLayoutToXml(FileName)


            Dim FileName2 As String = Me.Profile_Path_local & "\TimeTrackingMenuLayout.xml"

            Me.ribbonControl.SaveLayoutToXml(FileName2)

            Dim FileName3 As String = Me.Profile_Path_local & "\TimeTrackingToolbar.xml"

            Me.ribbonControl.Toolbar.SaveLayoutToXml(FileName3)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Positions scale with ScreenScale. Example at scale 1, client 1200×800, ribbon 150,
        ' status bar 30, left container 300 wide: tree Top 156, Height 608, Width 888; container
        ' Left 895.
        Me.treeList.Top = Me.ribbonControl.Height + 6 * Me.ScreenScale
        Me.treeList.Height = Me.ClientSize.Height - Me.ribbonControl.Height - Me.ribbonStatusBar.Height - 12 * Me.ScreenScale
        Me.treeList.Width = Me.ClientSize.Width - Me.Container_Left.Width - 12 * Me.ScreenScale

        Me.Container_Left.Top = Me.treeList.Top
        Me.Container_Left.Height = Me.treeList.Height
        Me.Container_Left.Left = Me.ClientSize.Width - Me.Container_Left.Width - 5 * Me.ScreenScale

        ' The per-day list stretches to the bottom of the container from its own Top.
        Me.Lst_DurationPerDay.Height = Me.Container_Left.Height - Me.Lst_DurationPerDay.Top
    End Sub

    Private Sub iAllTimes_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iAllTimes.ItemClick
        ' Switching filtering off and on again makes the tree filter its rows anew with the flag
        ' just stored. The other filter buttons repeat this pattern.
        Me.Filters.All_Times = Me.iAllTimes.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub iCollapsAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iCollapsAll.ItemClick
        Me.treeList.CollapseAll()
    End Sub

    Private Sub iCompletedTasks_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iCompletedTasks.ItemClick
        Me.Filters.Completed_Tasks = Me.iCompletedTasks.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub iDelete_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iDelete.ItemClick

        Dim NodesToDelete As New List(Of TreeListNode)
        ' Node reloading stays locked until the Finally block, even if storing or recalculation
        ' throws.
        Me.treeList.LockReloadNodes()

        For Each node In Me.treeList.Selection

            ' Only rows with Level 99 are touched. With Work_act filled they are queued for
            ' deletion. With it empty or missing, only their actual begin and end are cleared.
            If node(Me.ColIDs.Level) = 99 Then
                If node(Me.ColIDs.Work_act) <> "" Then
                    NodesToDelete.Add(node)
                Else
                    node.SetValue(Me.ColIDs.tBegin_act, "")
                    node.SetValue(Me.ColIDs.tEnd_act, "")
                End If
            End If

        Next

        Try
            Dim node_completion_change As TreeListNode = Nothing

            For Each node As TreeListNode In NodesToDelete
                ' Queued rows are not removed from the tree. They are set to Level 100 and stamped
                ' with the current time before StoreValues writes the tree to StoreFilename.
                node.SetValue(Me.ColIDs.Level, 100)
                node.SetValue(Me.ColIDs.LastModification, Now)
            Next

            TreeViewFunctions.StoreValues(Me.StoreFilename, Me.treeList, Me.ColIDs, Me.Res)

            ' Parent begin, end and work values are recalculated from each marked node, as the
            ' marked nodes may belong to different tasks.
            For Each node_completion_change In NodesToDelete
                TreeViewFunctions.Set_Value_to_Parents(Me, Me.ColIDs, node_completion_change, Me.ColIDs.tBegin_act, Nothing, False)
                TreeViewFunctions.Set_Value_to_Parents(Me, Me.ColIDs, node_completion_change, Me.ColIDs.tEnd_act, Nothing, False)
                TreeViewFunctions.Set_Value_to_Parents(Me, Me.ColIDs, node_completion_change, Me.ColIDs.Work_act, Nothing, False)
                TreeViewFunctions.Set_Value_to_Parents(Me, Me.ColIDs, node_completion_change, Me.ColIDs.Work_act_div_pld, Nothing, False)
            Next

            ' The per-day duration list is rebuilt after the parent totals change.
            ResourceFunctions.Fill_Lst_DurationPerDay(Me.treeList, Me.ColIDs, Me)

            Me.treeList.OptionsBehavior.EnableFiltering = False
            Me.treeList.OptionsBehavior.EnableFiltering = True

        Finally
            Me.treeList.UnlockReloadNodes()

        End Try

        ' When the per-day filter is on, its button is clicked twice. The filter runs again on the
        ' changed rows and ends in its previous on/off state.
        If Me.Filters.ListDurationPerDay Then
            Me.Btn_FilterDurationPerDay.PerformClick()
            Me.Btn_FilterDurationPerDay.PerformClick()
        End If

    End Sub

    Private Sub iExpandAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iExpandAll.ItemClick
        Me.treeList.ExpandAll()
    End Sub

    Private Sub iExpandToLevel_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iExpandToLevel.ItemClick

        ' The operation is applied to every node through NodesIterator. iLevel changes trigger the
        ' same operation.
        Dim ExpandToLevel As New TreeViewFunctions.ExpandToLevel

        Me.treeList.NodesIterator.DoOperation(ExpandToLevel)

    End Sub

    Private Sub iExit_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iExit.ItemClick

        ' Both flags are reset, so FormClosing asks about discarding when there are values to
        ' store and a store file exists.
        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "SaveRestart", "0")
        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "0")

        Me.Close()

    End Sub

    Private Sub iGroup_EditValueChanged(sender As Object, e As EventArgs) Handles iGroup.EditValueChanged

        ' Groups are matched by display name, so the first group with the selected name is used.
        Dim IsSelectedGroup = Function(ResGroup As ResourceGroup) ResGroup.Name.Equals(iGroup.EditValue)
        Dim ResourceGroups_List = From Res_Group In Me.ResourceGroups Where IsSelectedGroup(Res_Group)

        If Not IsNothing(ResourceGroups_List(0)) Then
            ' Outside the query, Res is the form's field. Its Ord_ID is changed here to the
            ' selected group.
            Res.Ord_ID = ResourceGroups_List(0).Ord_ID

            ' Inside the query, Res is the range variable and Me.Res is the field. The query is
            ' deferred and evaluated in the loop below with the Ord_ID just set.
            Dim Resources_In_Group = From Res In Me.Resources Where Res.Ord_ID = Me.Res.Ord_ID
            Me.ComboBox_Resources.Items.Clear()
            ' The placeholder text stays only when the group has no resources. Otherwise the first
            ' resource in name order replaces it.
            Me.iResource.EditValue = Tools.fTrans("(keine Ressource vorhanden)")
            Dim bFirstRes As Boolean = True

            For Each Resource In Resources_In_Group
                Me.ComboBox_Resources.Items.Add(Resource.Name)
                If bFirstRes Then
                    Me.iResource.EditValue = Resource.Name
                    bFirstRes = False
                End If
            Next

        End If
    End Sub

    Private Sub iLevel_EditValueChanged_1(sender As Object, e As EventArgs) Handles iLevel.EditValueChanged

        Dim ExpandToLevel As New TreeViewFunctions.ExpandToLevel

        Me.treeList.NodesIterator.DoOperation(ExpandToLevel)

    End Sub

    Private Sub iParentTimes_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iParentTimes.ItemClick
        Me.Filters.Parent_Times = Me.iParentTimes.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub iRestart_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iRestart.ItemClick

        ' Bearbeiter wechseln
        Dim IsSelectedResource = Function(Res As Resource) Res.Name.Equals(Me.iResource.EditValue)
        ' The resource chosen in iResource is found by name among the loaded Resources.
        Dim Resources_List = From Res In Me.Resources Where IsSelectedResource(Res)

        If Not IsNothing(Resources_List(0)) Then

            ' The chosen resource's IDs and name are written to the registry before closing. Both
            ' flags are set to "1", so FormClosing skips the discard question.
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Res_ID_No", Resources_List(0).ID_No)
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Res_Ord_ID", Resources_List(0).Ord_ID)
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Res_Pro_ID", Resources_List(0).Pro_ID)
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Res_Name", Resources_List(0).Name)

            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "SaveRestart", "1")
            My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "1")

            Me.Close()
        End If


    End Sub

    Private Sub iRuningTasks_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iRuningTasks.ItemClick
        Me.Filters.Running_Tasks = Me.iRuningTasks.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub iSaveRestart_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iSaveRestart.ItemClick

        ' SaveRestart "1" and Save "1" mark this close as save-and-restart. iSaveExit differs only
        ' in leaving SaveRestart at "0".
        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "SaveRestart", "1")
        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "1")

        Me.Close()

    End Sub

    Private Sub iSaveExit_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iSaveExit.ItemClick

        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "SaveRestart", "0")
        My.Computer.Registry.SetValue(Me.RegRoot & "TimeTracking", "Save", "1")

        Me.Close()

    End Sub

    Private Sub iTasksWithTimes_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iTasksWithTimes.ItemClick
        Me.Filters.TasksWith_Times = Me.iTasksWithTimes.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub iTasksWithoutTimes_ItemClick(sender As Object, e As ItemClickEventArgs) Handles iTasksWithoutTimes.ItemClick
        Me.Filters.TasksWithout_Times = Me.iTasksWithoutTimes.Down
        Me.treeList.OptionsBehavior.EnableFiltering = False
        Me.treeList.OptionsBehavior.EnableFiltering = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Every tick runs the RunningTimer operation over all nodes.
        Dim RunningTimer As New TreeViewFunctions.RunningTimer

        Me.treeList.NodesIterator.DoOperation(RunningTimer)

        Dim TopRowIndexAfterLoading As Integer

        ' SettingsPerformed makes files and settings load only on the first tick.
        If Not Me.SettingsPerformed Then

            ' TopRowIndexAfterLoading is handed to Init_Files_and_Settings and then used to
            ' restore the scroll position.
            Init_Files_and_Settings(TopRowIndexAfterLoading)

            ' Spaltenpositionen und Spaltenausrichtung wiederherstellen
            SetCaptions()

            Me.SettingsPerformed = True

            Me.treeList.TopVisibleNodeIndex = TopRowIndexAfterLoading
            ' The index is applied again only when it is positive and below the visible count plus
            ' 3. With 40 visible nodes, 42 passes and 43 does not.
            If TopRowIndexAfterLoading > 0 And TopRowIndexAfterLoading < Me.treeList.VisibleNodesCount + 3 Then
                Me.treeList.TopVisibleNodeIndex = TopRowIndexAfterLoading
            End If

        End If


    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

        ' Timer2 is one-shot: it sends a single Enter key and disables itself. It is enabled only
        ' from treeList_AfterFocusNode.
        System.Windows.Forms.SendKeys.Send("{Enter}")
        Me.Timer2.Enabled = False

    End Sub

    Private Sub treeList_AfterFocusNode(sender As Object, e As NodeEventArgs) Handles treeList.AfterFocusNode

        ' Focus changes are ignored while the tree is being filled or nothing is focused. They are
        ' also ignored while a timer runs, unless the mouse is over the Name column.
        If Me.TreeList_Fill_Performing Then
            Exit Sub
        ElseIf IsNothing(Me.treeList.FocusedNode) Then
            Exit Sub
        ElseIf Me.TimerIsRunning And Me.ColUnderMouse <> Me.ColIDs.Name Then
            Exit Sub
        End If

        Select Case Me.treeList.FocusedNode(Me.ColIDs.Level)

            Case 98
                ' For a Level 98 row clicked in the Completed column, Timer2 is started so an
                ' Enter key follows on its next tick.
                If Me.ColUnderMouse = Me.ColIDs.Completed Then
                    Me.Timer2.Enabled = True
                End If

                TreeViewFunctions.Show_Totals(Me, Me.treeList.FocusedNode, Me.ColIDs, Me.treeList)

            Case 99
                ' Zeiteinträge
                TreeViewFunctions.TreeList_FillRow(Me, Me.treeList.FocusedNode, Me.ColIDs, Me.treeList, Me.ColUnderMouse)

                ' After a Level 99 row is filled, totals are shown for its parent rather than for
                ' the row itself.
                TreeViewFunctions.Show_Totals(Me, Me.treeList.FocusedNode.ParentNode, Me.ColIDs, Me.treeList)

            Case Else
                TreeViewFunctions.Show_Totals(Me, Me.treeList.FocusedNode, Me.ColIDs, Me.treeList)

        End Select

    End Sub

    Private Sub treeList_MouseDown(sender As Object, e As MouseEventArgs) Handles treeList.MouseDown

        If IsNothing(Me.treeList.FocusedNode) Then
            Exit Sub
        End If

        Dim TopVisibleNodeIndex As Integer = Me.treeList.TopVisibleNodeIndex

        ' Clearing focus makes the focus set by this click a change, so AfterFocusNode runs even
        ' for the row that was already focused.
        Me.treeList.FocusedNode = Nothing

        ' The scroll position is restored so that clearing the focus does not move the list.
        Me.treeList.TopVisibleNodeIndex = TopVisibleNodeIndex

    End Sub

End Class
