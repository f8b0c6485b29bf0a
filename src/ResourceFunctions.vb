Imports System.Data.OleDb
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The person for whom times are recorded, and the persons of the group lists.
''' </summary>
Public Class Resource
    Public Property Name As String
    Public Property ID_No As String
    Public Property Ord_ID As Integer
    Public Property Pro_ID As Integer
    Public Property MainCalendar As New Calendar
    ''' <summary>The person's recorded times.</summary>
    Public Property ActTimes As New List(Of TaskBar)
    ''' <summary>Holidays and absences: no working time.</summary>
    Public Property NonWorkingTimes As New List(Of Absence)

    ''' <summary>
    ''' The working segments of one day: the calendar's intervals of that weekday less the
    ''' holidays and absences.
    ''' </summary>
    Private Function WorkSegments(ByVal Day As Date) As List(Of Date())
        Dim Segments As New List(Of Date())
        For Each Interval In MainCalendar.Intervals
            If Interval.Item1 = Weekday(Day, FirstDayOfWeek.Monday) Then Segments.Add({Day.Add(Interval.Item2), Day.Add(Interval.Item3)})
        Next
        For Each Off In NonWorkingTimes
            Dim Rest As New List(Of Date())
            For Each s In Segments
                If Off.tEnd <= s(0) Or Off.tBegin >= s(1) Then
                    Rest.Add(s)
                Else
                    If Off.tBegin > s(0) Then Rest.Add({s(0), Off.tBegin})
                    If Off.tEnd < s(1) Then Rest.Add({Off.tEnd, s(1)})
                End If
            Next
            Segments = Rest
        Next
        Return Segments
    End Function

    ''' <summary>
    ''' The person's working hours between two times.
    ''' </summary>
    Public Function WorkingHours(ByVal tBegin As Date, ByVal tEnd As Date) As Single
        Dim Hours As Double = 0
        Dim Day As Date = tBegin.Date
        Do While Day < tEnd
            For Each s In WorkSegments(Day)
                Dim b As Date = If(s(0) > tBegin, s(0), tBegin)
                Dim e As Date = If(s(1) < tEnd, s(1), tEnd)
                If e > b Then Hours += (e - b).TotalHours
            Next
            Day = Day.AddDays(1)
        Loop
        Return Hours
    End Function

    ''' <summary>
    ''' The time at which the given working hours, begun at tBegin, are done. Where the calendar
    ''' holds no working time within ten years, the hours count as real time.
    ''' </summary>
    Public Function WorkEnd(ByVal tBegin As Date, ByVal Hours As Single) As Date
        Dim Left As Double = Hours
        Dim Day As Date = tBegin.Date
        If Left <= 0 Then Return tBegin
        For i As Integer = 0 To 3660
            For Each s In WorkSegments(Day.AddDays(i))
                Dim b As Date = If(s(0) > tBegin, s(0), tBegin)
                If s(1) > b Then
                    If (s(1) - b).TotalHours >= Left Then Return b.AddHours(Left)
                    Left -= (s(1) - b).TotalHours
                End If
            Next
        Next
        Return tBegin.AddHours(Hours)
    End Function
End Class

Public Class ResourceGroup
    Public Property Name As String
    Public Property Ord_ID As Integer
End Class

''' <summary>
''' A working calendar: per weekday (1 = Monday) the working intervals from - to.
''' </summary>
Public Class Calendar
    Public Property Kal_ID As Integer
    Public Property Intervals As New List(Of Tuple(Of Integer, TimeSpan, TimeSpan))
    ''' <summary>The hours of the longest working day, 8 where there is none.</summary>
    Public Property HoursPerDay As Single = 8
End Class

Public Class Task
    Public Property Ord_ID As Integer
    Public Property Pro_ID As Integer
    Public Property Vor_ID As Integer
    Public Property Parent_ID As Integer
    Public Property Name As String
    Public Property ProjectName As String
    Public Property FolderName As String
End Class

''' <summary>
''' A person's task bar on a task (planned values), or one of the person's recorded times
''' (Time_ID, actual begin, end, work and note).
''' </summary>
Public Class TaskBar
    Public Property Ord_ID As Integer
    Public Property Pro_ID As Integer
    Public Property Vor_ID As Integer
    Public Property Dat_ID As Integer
    Public Property Time_ID As Integer
    Public Property ID_No As String
    Public Property tBegin As Date
    Public Property tEnd As Date
    Public Property Work As Single
    Public Property Capacity As Single
    Public Property Completed As Boolean
    Public Property CompletedPercent As Single
    Public Property Note As String
End Class

Public Class Absence
    Public Property tBegin As Date
    Public Property tEnd As Date
End Class

''' <summary>
''' Reading the host's database and the per-day list.
''' </summary>
Public Module ResourceFunctions

    Private Function Query(ByVal Connection As OleDbConnection, ByVal Statement As String, ByVal ParamArray Values() As Object) As OleDbDataReader
        Dim Command As New OleDbCommand(Statement, Connection)
        For Each v In Values
            Command.Parameters.AddWithValue("?", v)
        Next
        Return Command.ExecuteReader
    End Function

    ''' <summary>
    ''' True where the database holds the person (Kennung 200 in Projekte); then its name is kept.
    ''' </summary>
    Public Function Check_Existence_of_Res(ByVal Res As Resource, ByVal Connection As OleDbConnection) As Boolean
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Bezeich FROM Projekte WHERE Kennung = 200 AND ID_Nr = ?", Res.ID_No)
        Check_Existence_of_Res = Reader.Read
        If Check_Existence_of_Res Then Res.Name = Reader.Item("Bezeich")
        Reader.Close()
    End Function

    Public Function Read_Calendars_from_DB(ByVal Connection As OleDbConnection) As List(Of Calendar)
        Dim Calendars As New List(Of Calendar)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Kal_ID, Wochentag, Von, Bis FROM Kalender ORDER BY Kal_ID, Wochentag, Von")
        While Reader.Read
            Dim Cal As Calendar = Calendars.Find(Function(c) c.Kal_ID = Reader.Item("Kal_ID"))
            If Cal Is Nothing Then
                Cal = New Calendar With {.Kal_ID = Reader.Item("Kal_ID")}
                Calendars.Add(Cal)
            End If
            Cal.Intervals.Add(Tuple.Create(CInt(Reader.Item("Wochentag")), CType(Reader.Item("Von"), TimeSpan), CType(Reader.Item("Bis"), TimeSpan)))
        End While
        Reader.Close()
        For Each Cal In Calendars
            Cal.HoursPerDay = (From i In Cal.Intervals Group By Day = i.Item1 Into Hours = Sum((i.Item3 - i.Item2).TotalHours) Select Hours).Max()
        Next
        Return Calendars
    End Function

    ''' <summary>
    ''' All tasks with their project and folder names, in the order of the projects.
    ''' </summary>
    Public Function Read_Tasks_from_DB(ByVal Connection As OleDbConnection) As List(Of Task)
        Dim Tasks As New List(Of Task)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT v.Ord_ID, v.Pro_ID, v.Vor_ID, v.Parent_ID, v.Bezeich, p.Bezeich AS Projekt, o.Bezeich AS Ordner FROM Vorgaenge v INNER JOIN Projekte p ON p.Ord_ID = v.Ord_ID AND p.Pro_ID = v.Pro_ID INNER JOIN Ordner o ON o.Ord_ID = v.Ord_ID ORDER BY v.Ord_ID, v.Pro_ID, v.Sort, v.Vor_ID")
        While Reader.Read
            Tasks.Add(New Task With {.Ord_ID = Reader.Item("Ord_ID"), .Pro_ID = Reader.Item("Pro_ID"), .Vor_ID = Reader.Item("Vor_ID"), .Parent_ID = Reader.Item("Parent_ID"),
                                     .Name = Reader.Item("Bezeich"), .ProjectName = Reader.Item("Projekt"), .FolderName = Reader.Item("Ordner")})
        End While
        Reader.Close()
        Return Tasks
    End Function

    Public Function Read_TaskBars_from_DB(ByVal Connection As OleDbConnection) As List(Of TaskBar)
        Dim TaskBars As New List(Of TaskBar)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Ord_ID, Pro_ID, Vor_ID, Dat_ID, ID_Nr, Beginn, Ende, Aufwand, Auslastung, Erledigt, ErledigtProz FROM Balken")
        While Reader.Read
            TaskBars.Add(New TaskBar With {.Ord_ID = Reader.Item("Ord_ID"), .Pro_ID = Reader.Item("Pro_ID"), .Vor_ID = Reader.Item("Vor_ID"), .Dat_ID = Reader.Item("Dat_ID"),
                                           .ID_No = Reader.Item("ID_Nr"), .tBegin = Reader.Item("Beginn"), .tEnd = Reader.Item("Ende"), .Work = Reader.Item("Aufwand"),
                                           .Capacity = Reader.Item("Auslastung"), .Completed = CInt(Reader.Item("Erledigt")) <> 0, .CompletedPercent = Reader.Item("ErledigtProz")})
        End While
        Reader.Close()
        Return TaskBars
    End Function

    ''' <summary>
    ''' The holidays the host keeps in the registry under RegRoot\Holidays: one value per holiday,
    ''' its data the day as yyyy-MM-dd. Each is a whole day without working time.
    ''' </summary>
    Public Function Read_Holidays_from_DB(ByVal RegRoot As String) As List(Of Absence)
        Dim Holidays As New List(Of Absence)
        Dim Key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(Mid(RegRoot, InStr(RegRoot, "\") + 1) & "Holidays")
        If Key Is Nothing Then Return Holidays
        For Each ValueName In Key.GetValueNames
            Dim Day As Date = Date.ParseExact(CStr(Key.GetValue(ValueName)), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            Holidays.Add(New Absence With {.tBegin = Day, .tEnd = Day.AddDays(1)})
        Next
        Key.Close()
        Return Holidays
    End Function

    Public Function Read_Absences_from_DB(ByVal Res As Resource, ByVal Connection As OleDbConnection) As List(Of Absence)
        Dim Absences As New List(Of Absence)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Beginn, Ende FROM tblAbsence WHERE ID_Nr = ?", Res.ID_No)
        While Reader.Read
            Absences.Add(New Absence With {.tBegin = Reader.Item("Beginn"), .tEnd = Reader.Item("Ende")})
        End While
        Reader.Close()
        Return Absences
    End Function

    ''' <summary>
    ''' The person's recorded times, in the order of their begin.
    ''' </summary>
    Public Sub Add_actTimes_to_Res(ByVal Res As Resource, ByVal Connection As OleDbConnection)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Time_ID, Ord_ID, Pro_ID, Vor_ID, Dat_ID, Beginn, Ende, Auslastung, Aufwand, Notiz FROM Zeiten WHERE ID_Nr = ? ORDER BY Beginn", Res.ID_No)
        While Reader.Read
            Res.ActTimes.Add(New TaskBar With {.Time_ID = Reader.Item("Time_ID"), .Ord_ID = Reader.Item("Ord_ID"), .Pro_ID = Reader.Item("Pro_ID"), .Vor_ID = Reader.Item("Vor_ID"),
                                               .Dat_ID = Reader.Item("Dat_ID"), .ID_No = Res.ID_No, .tBegin = Reader.Item("Beginn"), .tEnd = Reader.Item("Ende"),
                                               .Capacity = Reader.Item("Auslastung"), .Work = Reader.Item("Aufwand"), .Note = If(IsDBNull(Reader.Item("Notiz")), "", Reader.Item("Notiz"))})
        End While
        Reader.Close()
    End Sub

    ''' <summary>
    ''' The person's working times: the person's calendar, less holidays and absences.
    ''' </summary>
    Public Sub Add_WorkingTimes_to_Res(ByVal Res As Resource, ByVal Calendars As List(Of Calendar), ByVal Holidays As List(Of Absence), ByVal Absences As List(Of Absence), ByVal Connection As OleDbConnection)
        Dim Reader As OleDbDataReader = Query(Connection, "SELECT Kal_ID FROM Projekte WHERE Kennung = 200 AND ID_Nr = ?", Res.ID_No)
        If Reader.Read AndAlso Not IsDBNull(Reader.Item("Kal_ID")) Then
            Dim Kal_ID As Integer = Reader.Item("Kal_ID")
            Res.MainCalendar = If(Calendars.Find(Function(c) c.Kal_ID = Kal_ID), Res.MainCalendar)
        End If
        Reader.Close()
        Res.NonWorkingTimes.AddRange(Holidays)
        Res.NonWorkingTimes.AddRange(Absences)
    End Sub

    ''' <summary>
    ''' One row a day with recorded times: the date, the earliest begin, the latest end and the
    ''' day's total duration. A time that spans days gives each day its part, clipped to that day.
    ''' </summary>
    Public Sub Fill_Lst_DurationPerDay(ByVal treeList As TreeList, ByVal ColIDs As STR_COLUMN_IDS, ByVal frm As Form1)
        Dim Days As New SortedDictionary(Of Date, Object())
        For Each node In TreeViewFunctions.TimeNodes(treeList.Nodes, ColIDs)
            Dim tFirst As Date = node(ColIDs.tBegin_act)
            Dim tLast As Date = node(ColIDs.tEnd_act)
            Dim tDay As Date = tFirst.Date
            Do
                Dim tBegin As Date = If(tFirst > tDay, tFirst, tDay)
                Dim tEnd As Date = If(tLast < tDay.AddDays(1), tLast, tDay.AddDays(1))
                Dim Hours As Single = If(node(ColIDs.Worktime_Realtime) = sWorktime, frm.Res.WorkingHours(tBegin, tEnd), (tEnd - tBegin).TotalHours)
                If Not Days.ContainsKey(tDay) Then Days(tDay) = {tBegin, tEnd, 0.0!}
                Dim Day() As Object = Days(tDay)
                If tBegin < Day(0) Then Day(0) = tBegin
                If tEnd > Day(1) Then Day(1) = tEnd
                Day(2) += Hours
                tDay = tDay.AddDays(1)
            Loop While tDay < tLast
        Next

        ' The selection changes that filling brings must not switch the per-day filter on; the days
        ' that were selected stay selected.
        frm.Skip_Filter_DurationPerDay = True
        Dim Selected As New List(Of Object)
        For Each Row As DataGridViewRow In frm.Lst_DurationPerDay.SelectedRows
            Selected.Add(Row.Cells(0).Value)
        Next
        frm.Lst_DurationPerDay.Rows.Clear()
        For Each Day In Days
            frm.Lst_DurationPerDay.Rows.Add(Day.Key.ToString("dd.MM.yyyy"), CDate(Day.Value(0)).ToString("HH:mm"), CDate(Day.Value(1)).ToString("HH:mm"), Conv_Single_to_WorkString(DateInterval.Hour, Day.Value(2)))
        Next
        For Each Row As DataGridViewRow In frm.Lst_DurationPerDay.Rows
            Row.Selected = Selected.Contains(Row.Cells(0).Value)
        Next
    End Sub

End Module
