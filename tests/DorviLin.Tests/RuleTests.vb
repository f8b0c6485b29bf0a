''' <summary>
''' The working-time and format rules that durations, work and the store file rest on.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Monday to Friday 8-12 and 13-17, a holiday on 24.12.2026 and an absence on 16.03.2026.
    ''' </summary>
    Private Function Person() As Resource
        Dim Res As New Resource
        For Day = 1 To 5
            Res.MainCalendar.Intervals.Add(Tuple.Create(Day, New TimeSpan(8, 0, 0), New TimeSpan(12, 0, 0)))
            Res.MainCalendar.Intervals.Add(Tuple.Create(Day, New TimeSpan(13, 0, 0), New TimeSpan(17, 0, 0)))
        Next
        Res.NonWorkingTimes.Add(New Absence With {.tBegin = #12/24/2026#, .tEnd = #12/25/2026#})
        Res.NonWorkingTimes.Add(New Absence With {.tBegin = #3/16/2026#, .tEnd = #3/16/2026 11:59:00 PM#})
        Return Res
    End Function

    <Fact>
    Public Sub WorkingHours_LeaveOutBreaksWeekendsHolidaysAndAbsences()
        Dim Res As Resource = Person()
        Assert.Equal(2.0!, Res.WorkingHours(#3/9/2026 11:00:00 AM#, #3/9/2026 2:00:00 PM#))
        ' Friday 16:00 to Monday 10:00: one hour on Friday, two on Monday.
        Assert.Equal(3.0!, Res.WorkingHours(#3/6/2026 4:00:00 PM#, #3/9/2026 10:00:00 AM#))
        ' The absence takes Monday 16.03. away, the holiday Thursday 24.12.
        Assert.Equal(2.0!, Res.WorkingHours(#3/13/2026 4:00:00 PM#, #3/17/2026 9:00:00 AM#))
        Assert.Equal(2.0!, Res.WorkingHours(#12/23/2026 4:00:00 PM#, #12/25/2026 9:00:00 AM#))
        ' The end of two working hours begun on Friday 16:00 falls on Tuesday after the absence.
        Assert.Equal(#3/17/2026 9:00:00 AM#, Res.WorkEnd(#3/13/2026 4:00:00 PM#, 2))
        Assert.Equal(#3/9/2026 2:00:00 PM#, Res.WorkEnd(#3/9/2026 11:00:00 AM#, 2))
    End Sub

    <Fact>
    Public Sub Durations_CountDaysAsWorkingOrRealDays()
        Assert.Equal(10.5!, Conv_DurationString_to_Single(DateInterval.Hour, True, 8, "1 02:30"))
        Assert.Equal(26.5!, Conv_DurationString_to_Single(DateInterval.Hour, False, 8, "1 02:30"))
        Assert.Equal(1.5!, Conv_DurationString_to_Single(DateInterval.Hour, True, 8, "1,5"))
        Assert.Equal("125:30", Conv_Single_to_WorkString(DateInterval.Hour, 125.5))
        Assert.Equal(#1/27/2026#, Conv_to_Date("27.01.2026", False))
        Assert.Null(Conv_to_Date("(keine)", False))
    End Sub

End Class
