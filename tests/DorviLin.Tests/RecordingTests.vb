''' <summary>
''' Recording times through Form1's handlers: timer, entries, overlaps, deleting, the store file.
''' </summary>
Public Class RecordingTests

    ''' <summary>
    ''' Parses the store file as semicolon-separated records with quoted fields, so a note holding a
    ''' semicolon or quotes comes back as one field.
    ''' </summary>
    Private Shared Function StoreRows(ByVal frm As Form1) As List(Of String())
        Dim Rows As New List(Of String())
        Using Parser As New FileIO.TextFieldParser(frm.StoreFilename) With {.Delimiters = {";"}, .HasFieldsEnclosedInQuotes = True}
            Do Until Parser.EndOfData
                Rows.Add(Parser.ReadFields)
            Loop
        End Using
        ' The first two records of the file are dropped. The tests take the last remaining record
        ' as the one just written.
        Return Rows.Skip(2).ToList
    End Function

    <Fact>
    Public Sub Timer_StartsStopsAndStoresTheTime()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger")
            Dim Row As TreeListNode = Bar.Nodes(0)
            frm.treeList.FocusedNode = Row
            ' The lower bound has its seconds removed, so the range check still holds if the
            ' stored begin is cut to whole minutes.
            Dim BeforeClick As Date = RemoveSeconds(Now)
            Raise(frm, "treeList_SelectImageClick", New NodeClickEventArgs With {.Node = Row})
            Assert.Equal(ImageIndx.iStop, Row.ImageIndex)
            Assert.InRange(CDate(Row(c.tBegin_act)), BeforeClick, Now)
            ' A timer start puts 100 into this row's capacity. The same row shows 60 before any
            ' entry (see the entry test).
            Assert.Equal(100, Row(c.Capacity))
            ' An hour and a half later the tick ends the time now: real-time duration, and the
            ' working hours in it as work (capacity 100 %).
            Dim tBegin As Date = CDate(Row(c.tBegin_act)).AddMinutes(-90)
            ' Moving the begin back 90 minutes stands in for elapsed time. The tick then takes the
            ' end from the clock, so it is at least begin plus 90 minutes.
            Row.SetValue(c.tBegin_act, tBegin)
            Raise(frm, "Timer1_Tick", EventArgs.Empty)
            Dim tEnd As Date = Row(c.tEnd_act)
            Assert.InRange(tEnd, tBegin.AddMinutes(90), Now)
            ' The duration uses 24 hours per day, so it is plain elapsed time. The work counts
            ' only the working hours between begin and end.
            Assert.Equal(Conv_Single_to_DurationString(DateInterval.Hour, 24, (tEnd - tBegin).TotalHours), Row(c.Duration_act))
            Assert.Equal(Conv_Single_to_WorkString(DateInterval.Hour, frm.Res.WorkingHours(tBegin, tEnd)), Row(c.Work_act))
            ' Completed stays Nothing while the timer runs. It becomes False only once the row is
            ' stopped.
            Assert.Null(Row(c.Completed))

            ' Closing is refused while the timer runs.
            AnswerDialogs(DialogResult.OK)
            ' AnswerDialogs must start before Close, because the refusal appears as a message box
            ' that would otherwise wait for a click. The form is still alive afterwards, which
            ' shows the close was cancelled.
            frm.Close()
            Assert.False(frm.IsDisposed)
            Assert.Contains(fTrans("Bitte stoppen Sie zuerst den noch laufenden Timer!"), Shown)

            ' The second click stops the timer. The row loses its image and gets number 1, and a
            ' new row "Zeit 2" with the start image is added under the bar.
            Raise(frm, "treeList_SelectImageClick", New NodeClickEventArgs With {.Node = Row})
            Assert.Equal(-1, Row.ImageIndex)
            Assert.Equal(1, Row(c.No))
            Assert.Equal(False, Row(c.Completed))
            Assert.Equal({"Zeit 1", "Zeit 2"}, (From n As TreeListNode In Bar.Nodes Select CStr(n(c.Name))).ToArray)
            Assert.Equal(ImageIndx.iStart, Bar.Nodes(1).ImageIndex)
            Assert.Equal("keep", StoreRows(frm).Last.Last)
            Assert.True(frm.iSaveExit.Enabled)
        Finally
            ' Yes answers any question asked on closing, so unsaved changes don't hold the form
            ' open for the next test.
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Entry_GivesDurationWorkTotalsDayAndStoreRow()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger")
            Dim Row As TreeListNode = Bar.Nodes(0)
            frm.treeList.FocusedNode = Row
            ' The row takes the bar's capacity of 60 % before anything is entered.
            Assert.Equal(60.0!, CSng(Row(c.Capacity)))
            Assert.False(frm.iSaveRestart.Enabled)

            ' Friday 16:00 to Monday 10:00 in real time, with the bar's capacity of 60 %: the work is
            ' the three working hours in it times 60 %.
            Enter(frm, Row, c.tBegin_act, #3/6/2026 4:00:00 PM#)
            Enter(frm, Row, c.tEnd_act, #3/9/2026 10:00:00 AM#)
            ' Friday 16:00 to Monday 10:00 is 66 hours, which is 2 days and 18 hours at 24 hours
            ' per day.
            Assert.Equal("2 18:00", Row(c.Duration_act))
            ' Three working hours are 180 minutes, and 180 × 0.6 = 108 minutes, which is 01:48.
            Assert.Equal("01:48", Row(c.Work_act))
            ' In working time the weekend does not count in the duration either: three hours.
            Enter(frm, Row, c.Worktime_Realtime, sWorktime)
            Assert.Equal("0 03:00", Row(c.Duration_act))
            Assert.Equal("01:48", Row(c.Work_act))
            ' With a single entry, the bar and its parent show the same work. Their begin and end
            ' are taken from the entry as well, as the next checks show.
            Assert.Equal("01:48", Bar(c.Work_act))
            Assert.Equal("01:48", Bar.ParentNode(c.Work_act))
            ' Rounded to three places so that float error does not break the comparison.
            Assert.Equal(1.5, Math.Round(Bar(c.Work_act_div_pld), 3))
            Assert.Equal(#3/6/2026 4:00:00 PM#, Bar.ParentNode(c.tBegin_act))
            Assert.Equal(#3/9/2026 10:00:00 AM#, Bar.ParentNode.ParentNode(c.tEnd_act))
            Assert.Contains("06.03.2026", From r As DataGridViewRow In frm.Lst_DurationPerDay.Rows Select CStr(r.Cells(0).Value))
            Assert.True(frm.iSaveRestart.Enabled)

            ' The store row: row id, keys, person, begin, end, capacity, work, completed %, note, modified, status.
            Enter(frm, Row, c.Note, "Zeile ""1"";" & vbNewLine & "Zeile 2")
            Dim Fields() As String = StoreRows(frm).Last
            ' The begin and end fields are formatted with Date.ToString in the current culture, so
            ' the expected values are built the same way. The note's line break comes back as |,
            ' while its quote and semicolon survive through the quoted field.
            Assert.Equal({Row.Id.ToString, "10", "1", "4", "1", "0", "101", #3/6/2026 4:00:00 PM#.ToString, #3/9/2026 10:00:00 AM#.ToString, "60", "01:48", "0", "Zeile ""1"";|Zeile 2"}, Fields.Take(13).ToArray)
            Assert.Equal("keep", Fields.Last)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub BeginAndDuration_GiveTheEndTheNumberAndTheNextRow()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger")
            Dim Row As TreeListNode = Bar.Nodes(0)
            frm.treeList.FocusedNode = Row
            Enter(frm, Row, c.tBegin_act, #3/6/2026 4:00:00 PM#)
            ' With the begin already set, entering a duration yields the end. 16:00 Friday plus 2
            ' days 18:00 in real time is Monday 10:00.
            Enter(frm, Row, c.Duration_act, "2 18:00")
            Assert.Equal(#3/9/2026 10:00:00 AM#, Row(c.tEnd_act))
            ' The row is numbered and its image cleared, just as after stopping the timer.
            Assert.Equal({1, -1}, {Row(c.No), Row.ImageIndex})
            Assert.Equal({"Zeit 1", "Zeit 2"}, (From n As TreeListNode In Bar.Nodes Select CStr(n(c.Name))).ToArray)
            Assert.Equal(ImageIndx.iStart, Bar.Nodes(1).ImageIndex)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Overlap_IsMarkedUntilTheTimeIsMoved()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Earlier As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger", "Zeit 1")
            Dim Row As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger", "Zeit 1")
            ' The overlap mark appears in the Name cell only after the style handler has run for
            ' that row. Both rows are therefore styled before each check.
            Dim Style = Sub(n As TreeListNode) Raise(frm, "treelist_NodeCellStyle", New GetCustomNodeCellStyleEventArgs(n, frm.treeList.Columns(c.Name), New AppearanceObject))
            ' The earlier row ends at 11:00 that day, so 10:00–12:00 overlaps it, while
            ' 11:00–12:00 only touches it.
            Enter(frm, Row, c.tBegin_act, #1/27/2026 10:00:00 AM#)
            Enter(frm, Row, c.tEnd_act, #1/27/2026 12:00:00 PM#)
            Style(Row)
            Style(Earlier)
            Assert.Equal("Zeit 1 (Überlagerung!)", Row(c.Name))
            Assert.Equal("Zeit 1 (Überlagerung!)", Earlier(c.Name))
            ' Beginning when the other ends is no overlap.
            Enter(frm, Row, c.tBegin_act, #1/27/2026 11:00:00 AM#)
            Style(Row)
            Style(Earlier)
            Assert.Equal("Zeit 1", Row(c.Name))
            Assert.Equal("Zeit 1", Earlier(c.Name))
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAndComplete_WriteTheirRows()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger")
            frm.iAllTimes.PerformClick()
            Bar.Nodes(0).Selected = True
            Bar.Nodes(1).Selected = True
            frm.iDelete.PerformClick()
            ' Deleted rows stay in the tree. Their level is set to 100, they are hidden, and each
            ' writes a record with status delete.
            Assert.Equal({100, 100}, {Bar.Nodes(0)(c.Level), Bar.Nodes(1)(c.Level)})
            Assert.False(Bar.Nodes(0).Visible)
            Assert.Equal(2, StoreRows(frm).Where(Function(f) f.Last = "delete").Count)
            ' With both times deleted, the bar has no work left.
            Assert.Null(Bar(c.Work_act))

            Enter(frm, Bar, c.Completed, True)
            ' The bar's row with its task's completed % (25).
            Dim Fields() As String = StoreRows(frm).Last
            ' The fields are the keys and person, the task's completed percentage (field 11) and
            ' the status. Here the third key is 3, against 4 for the Umsetzung bar.
            Assert.Equal({"10", "1", "3", "1", "0", "101", "25", "completed"}, Fields.Skip(1).Take(6).Concat({Fields(11), Fields.Last}).ToArray)
            ' Completing the bar also marks its parent as completed, and the bar's note can no
            ' longer be edited.
            Assert.Equal(True, Bar.ParentNode(c.Completed))
            Assert.False(IsCellEditable(c, frm.treeList, Bar, c.Note))
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Complete_BarWithoutTimesWritesItsRow()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Umsetzung", "Anna Berger")
            Enter(frm, Bar, c.Completed, True)
            ' Keys, empty begin and end, completed % and status.
            Dim Fields() As String = StoreRows(frm).Last
            ' A bar without times writes empty begin and end fields (7 and 8) and a completed
            ' percentage of 0.
            Assert.Equal({"10", "1", "4", "1", "", "", "0", "completed"}, Fields.Skip(1).Take(4).Concat({Fields(7), Fields(8), Fields(11), Fields.Last}).ToArray)
            Assert.True(frm.iSaveExit.Enabled)
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

End Class
