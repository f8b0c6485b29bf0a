''' <summary>
''' Filters, levels, the per-day filter, the saved settings and the session's end.
''' </summary>
Public Class ViewTests

    ''' <summary>
    ''' Reads a named value of the TimeTracking key below RegRoot as a string, with an empty string
    ''' when that value is missing, so the closing test can compare the flags a session leaves
    ''' behind.
    ''' </summary>
    Private Shared Function Flag(ByVal Name As String) As String
        Return My.Computer.Registry.GetValue(RegRoot & "TimeTracking", Name, "")
    End Function

    <Fact>
    Public Sub FilterButtons_ShowTheRowsTheirRulesSay()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Entwurf As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Entwurf")
            Dim Abstimmung As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger")
            Dim ParentTime As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Zeit 1")
            Dim Umsetzung As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung")

            ' Running tasks, tasks with and without times; older times beyond the last two,
            ' parent times and completed tasks hidden.
            Assert.Equal({False, False, True, True, False, True}, {Entwurf.Visible, Abstimmung.Nodes(0).Visible, Abstimmung.Nodes(1).Visible, Abstimmung.Nodes(2).Visible, ParentTime.Visible, Umsetzung.Visible})
            ' Each button toggles its filter. The first three show completed tasks, all times and
            ' parent times; the fourth hides tasks without times, so Umsetzung turns invisible.
            frm.iCompletedTasks.PerformClick()
            frm.iAllTimes.PerformClick()
            frm.iParentTimes.PerformClick()
            frm.iTasksWithoutTimes.PerformClick()
            Assert.Equal({True, True, True, False}, {Entwurf.Visible, Abstimmung.Nodes(0).Visible, ParentTime.Visible, Umsetzung.Visible})
            ' The times of a completed task stay hidden.
            Assert.False(Entwurf.Nodes(0).Nodes(0).Visible)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Level_OpensTheTreeToTheLevel()
        Dim frm As Form1 = StartForm()
        Try
            Dim Folder As TreeListNode = frm.treeList.Nodes(0)
            Dim Konzept As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept")
            ' Level 3 expands the nodes of levels 1 and 2 so that level-3 rows come into view,
            ' while Konzept, itself on level 3, stays closed.
            frm.iLevel.EditValue = 3
            Assert.Equal({True, True, False}, {Folder.Expanded, Konzept.ParentNode.Expanded, Konzept.Expanded})
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub PerDayFilter_LeavesTheSelectedDaysTimes()
        Dim frm As Form1 = StartForm()
        Try
            For Each r As DataGridViewRow In frm.Lst_DurationPerDay.Rows
                ' The first cell holds the day as dd.MM.yyyy text, so the selection is made by
                ' comparing strings.
                r.Selected = {"12.01.2026", "27.01.2026"}.Contains(r.Cells(0).Value)
            Next
            frm.Btn_FilterDurationPerDay.PerformClick()
            Dim Entwurf As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Entwurf", "Anna Berger")
            Dim Abstimmung As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger")
            ' Only the times that fall on a selected day stay visible, along with the bars and
            ' tasks above them.
            Assert.Equal({True, True, False, True, False}, {Entwurf.Visible, Entwurf.Nodes(0).Visible, Entwurf.Nodes(1).Visible, Abstimmung.Nodes(0).Visible, Abstimmung.Nodes(1).Visible})
            Assert.False(Find(frm, "Kundenprojekte", "Website", "Umsetzung").Visible)
            ' A second click lifts the day filter. Entwurf then hides again because the default
            ' filter still hides completed tasks.
            frm.Btn_FilterDurationPerDay.PerformClick()
            Assert.True(Find(frm, "Kundenprojekte", "Website", "Umsetzung").Visible)
            Assert.False(Entwurf.Visible)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub PerDayList_GivesEachDayItsPartOfATime()
        Dim frm As Form1 = StartForm()
        Try
            Dim Row As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger", "Zeit 1")
            Enter(frm, Row, frm.ColIDs.tBegin_act, #3/6/2026 4:00:00 PM#)
            Enter(frm, Row, frm.ColIDs.tEnd_act, #3/9/2026 10:00:00 AM#)
            ' Skip(5) passes over the five demo days. A time is split at each midnight and counts
            ' clock hours, not working hours: Friday 16:00 to 00:00 gives 08:00, each weekend day
            ' gives 24:00, and Monday gives 10:00.
            Assert.Equal({"06.03.2026 16:00 00:00 08:00", "07.03.2026 00:00 00:00 24:00", "08.03.2026 00:00 00:00 24:00", "09.03.2026 00:00 10:00 10:00"}, Days(frm).Skip(5))
            For Each r As DataGridViewRow In frm.Lst_DurationPerDay.Rows
                ' 07.03 lies wholly inside the new time, so a day with neither its begin nor its
                ' end still selects it.
                r.Selected = r.Cells(0).Value = "07.03.2026"
            Next
            frm.Btn_FilterDurationPerDay.PerformClick()
            Assert.True(Row.Visible)
            ' Konzept has no time on 07.03, so the filter hides it.
            Assert.False(Find(frm, "Kundenprojekte", "Website", "Konzept").Visible)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Settings_ComeBackOnTheNextStart()
        Dim frm As Form1 = StartForm()
        frm.Left = 40
        frm.iAllTimes.PerformClick()
        frm.iTasksWithoutTimes.PerformClick()
        frm.iLevel.EditValue = 2
        Find(frm, "Kundenprojekte", "Website", "Konzept").Expanded = True
        frm.treeList.Columns(frm.ColIDs.Name).Width = 300
        ' The first session ends here, and the second start must bring back what it changed.
        CloseForm(DialogResult.Yes)

        frm = StartForm(KeepSettings:=True)
        Try
            Assert.Equal(40, frm.Left)
            ' iTasksWithTimes was never clicked, so it keeps its starting state beside the two
            ' toggled buttons.
            Assert.Equal({True, False, True}, {frm.iAllTimes.Down, frm.iTasksWithoutTimes.Down, frm.iTasksWithTimes.Down})
            Assert.Equal(2, CInt(frm.iLevel.EditValue))
            ' Level 2 alone would leave Konzept closed, so its open state comes from the saved
            ' node expansion. App, which was not opened, stays closed.
            Assert.True(Find(frm, "Kundenprojekte", "Website", "Konzept").Expanded)
            Assert.False(Find(frm, "Kundenprojekte", "App").Expanded)
            Assert.Equal(300, frm.treeList.Columns(frm.ColIDs.Name).Width)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Closing_SetsTheHostsFlags()
        ' Entering a one-hour time gives the session unsaved entries, which the exit paths below
        ' react to.
        Dim Change = Sub(f As Form1)
                         Dim Row As TreeListNode = Find(f, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger", "Zeit 1")
                         Enter(f, Row, f.ColIDs.tBegin_act, #3/2/2026 8:00:00 AM#)
                         Enter(f, Row, f.ColIDs.tEnd_act, #3/2/2026 9:00:00 AM#)
                     End Sub
        Dim frm As Form1 = StartForm()
        Change(frm)
        ' Save and exit sets Save to 1 and SaveRestart to 0, and leaves the store file in place.
        frm.iSaveExit.PerformClick()
        Assert.Equal({"1", "0"}, {Flag("Save"), Flag("SaveRestart")})
        Assert.True(File.Exists(frm.StoreFilename))

        ' Unsaved entries: Cancel keeps the window, Yes discards the store file.
        frm = StartForm()
        Change(frm)
        ' The Cancel answer makes the exit keep the window, so the form is not disposed.
        AnswerDialogs(DialogResult.Cancel)
        frm.iExit.PerformClick()
        Assert.False(frm.IsDisposed)
        AnswerDialogs(DialogResult.Yes)
        frm.iExit.PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.False(File.Exists(frm.StoreFilename))
        Assert.Equal({"0", "0"}, {Flag("Save"), Flag("SaveRestart")})

        ' A master switches to another person and restarts on that person.
        frm = StartForm()
        ' Choosing the group selects its person. The restart then writes both flags as 1, together
        ' with that person's number 201 and the value 2 for Res_Ord_ID.
        frm.iGroup.EditValue = "Vertrieb"
        Assert.Equal("Eva Schulz", frm.iResource.EditValue)
        frm.iRestart.PerformClick()
        Assert.Equal({"1", "1", "201", "2"}, {Flag("Save"), Flag("SaveRestart"), Flag("Res_ID_No"), CStr(My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Res_Ord_ID", ""))})

        ' Without the master right the person cannot be switched.
        frm = StartForm(Master:="0")
        Assert.Equal({False, False, False}, {frm.iGroup.Enabled, frm.iResource.Enabled, frm.iRestart.Enabled})
        CloseForm(DialogResult.Yes)
    End Sub

End Class
