<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start on the demo database: the person's tree, the per-day list, the language.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsThePersonsTasksBarsTimesAndDays()
        Dim frm As Form1 = StartForm()
        Try
            Dim c As STR_COLUMN_IDS = frm.ColIDs
            Dim Bar As TreeListNode = Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger")
            Assert.NotNull(Bar)
            Assert.Equal({1, 2, 3, 4, 98}, {Bar.ParentNode.ParentNode.ParentNode.ParentNode(c.Level), Bar.ParentNode.ParentNode.ParentNode(c.Level), Bar.ParentNode.ParentNode(c.Level), Bar.ParentNode(c.Level), Bar(c.Level)})
            Assert.Equal(#1/26/2026 8:00:00 AM#, Bar(c.tBegin_pld))
            Assert.Equal("24:00", Bar(c.Work_pld))
            Assert.Equal(99, Bar.Nodes(0)(c.Level))
            ' Only the tasks that carry the person's bars: "Test" has only Jan Meier's.
            Assert.NotNull(Find(frm, "Kundenprojekte", "App", "Analyse", "Prototyp", "Anna Berger"))
            Assert.Null(Find(frm, "Kundenprojekte", "App", "Test"))
            Assert.Equal("Ausl.", frm.treeList.Columns(c.Capacity).Caption)

            ' The times are numbered, each bar and task has an empty row after them.
            Assert.Equal({"Zeit 1", "Zeit 2", "Zeit 3"}, (From n As TreeListNode In Bar.Nodes Select CStr(n(c.Name))).ToArray)
            Assert.Equal(2, Bar.Nodes(1)(c.No))
            Assert.Null(Bar.Nodes(2)(c.No))
            Assert.Equal(ImageIndx.iStart, Bar.Nodes(2).SelectImageIndex)
            Assert.Equal(2, Bar(c.Times))

            ' The parent task keeps its own time and an empty row after its sub-tasks, and counts
            ' all times below it.
            Dim Konzept As TreeListNode = Bar.ParentNode.ParentNode
            Assert.Equal({"Entwurf", "Abstimmung", "Zeit 1", "Zeit 2"}, (From n As TreeListNode In Konzept.Nodes Select CStr(n(c.Name))).ToArray)
            Assert.Equal(5, Konzept(c.Times))
            Assert.Equal(ImageIndx.FolderWithTime, Konzept.SelectImageIndex)
            Assert.Equal(ImageIndx.FolderWithoutTime, Find(frm, "Kundenprojekte", "Website", "Umsetzung").SelectImageIndex)

            ' A task is completed when its bars are.
            Assert.Equal(True, Find(frm, "Kundenprojekte", "Website", "Konzept", "Entwurf")(c.Completed))
            Assert.Equal(False, Konzept(c.Completed))

            Assert.Equal({"12.01.2026 08:00 12:00 04:00", "13.01.2026 13:00 16:30 03:30", "14.01.2026 08:00 09:30 01:30", "27.01.2026 09:00 11:00 02:00", "28.01.2026 09:00 10:00 01:00"}, Days(frm))
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub English_TranslatesCaptionsAndTimes()
        Dim frm As Form1 = StartForm(Language:="1")
        Try
            Assert.Equal("Cap.", frm.treeList.Columns(frm.ColIDs.Capacity).Caption)
            Assert.Equal("&Delete", frm.iDelete.Caption)
            Assert.NotNull(Find(frm, "Kundenprojekte", "Website", "Konzept", "Abstimmung", "Anna Berger", "Time 1"))
        Finally
            CloseForm(DialogResult.Yes)
        End Try
    End Sub

    <Fact>
    Public Sub Check_Existence_of_Res_KnowsOnlyPersons()
        Using Connection As New OleDbConnection("Provider=MSDASQL;DRIVER={MySQL ODBC 3.51 Driver};server=127.0.0.1;port=3306;database=timetracking;UID=tt;PWD=tt;Option=16387")
            Connection.Open()
            Dim Known As New Resource With {.ID_No = "101"}
            Assert.True(Check_Existence_of_Res(Known, Connection))
            Assert.Equal("Anna Berger", Known.Name)
            Assert.False(Check_Existence_of_Res(New Resource With {.ID_No = "999"}, Connection))
            ' A project's empty number is no person.
            Assert.False(Check_Existence_of_Res(New Resource With {.ID_No = ""}, Connection))
        End Using
    End Sub

End Class
