Imports System.Globalization

''' <summary>
''' Language and conversions used by every part of the program.
''' </summary>
Public Module Tools

    ''' <summary>
    ''' German text -> English text, read once from the translation table Translation.txt that is
    ''' embedded in the program (one line per text: German, a tab, English).
    ''' </summary>
    Private Translations As Dictionary(Of String, String)

    ''' <summary>
    ''' Sets the language of the host and loads the translation table.
    ''' </summary>
    Public Sub Init(ByVal Language As enuLanguage)
        pLanguage = Language

        Translations = New Dictionary(Of String, String)
        Using r As New IO.StreamReader(GetType(Tools).Assembly.GetManifestResourceStream("DorviLin.Translation.txt"), System.Text.Encoding.UTF8)
            Do While Not r.EndOfStream
                Dim parts() As String = r.ReadLine().Split(vbTab)
                If parts.Length = 2 Then Translations(parts(0)) = parts(1)
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Returns the text in the language of the host: German as given, or its English text.
    ''' A text that is not in the table comes back unchanged.
    ''' </summary>
    Public Function fTrans(ByVal Text As String) As String
        Dim English As String = Nothing
        If pLanguage = enuLanguage.English AndAlso Translations IsNot Nothing AndAlso Translations.TryGetValue(Text, English) Then
            Return English
        End If
        Return Text
    End Function

    ''' <summary>
    ''' Reads a date ("dd.MM.yyyy" or "dd.MM.yyyy HH:mm") or a Date. Without WithTime only the day
    ''' is returned. Returns Nothing for anything else.
    ''' </summary>
    Public Function Conv_to_Date(ByVal Value As Object, ByVal WithTime As Boolean) As Object
        Dim dt As Date
        If TypeOf Value Is Date Then
            dt = Value
        ElseIf Not Date.TryParseExact(CStr(Value), {"dd.MM.yyyy", "dd.MM.yyyy HH:mm", "dd.MM.yyyy HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return Nothing
        End If
        If WithTime Then Return dt
        Return dt.Date
    End Function

    ''' <summary>
    ''' Converts a duration text "d hh:mm", "hh:mm" or a plain number of hours into hours. A day is
    ''' HoursPerDay hours where WorkDays is True, else 24 hours. Empty or unreadable text gives 0.
    ''' </summary>
    Public Function Conv_DurationString_to_Single(ByVal Interval As DateInterval, ByVal WorkDays As Boolean, ByVal HoursPerDay As Single, ByVal Text As String) As Single
        Dim Days As Single = 0
        Text = Trim(Text)
        If Text = "" Then Return 0
        If InStr(Text, " ") > 0 Then
            Days = Val(Strings.Left(Text, InStr(Text, " ") - 1))
            Text = Trim(Mid(Text, InStr(Text, " ") + 1))
        End If
        Dim Hours As Single
        If InStr(Text, ":") > 0 Then
            Hours = Val(Strings.Left(Text, InStr(Text, ":") - 1)) + Val(Mid(Text, InStr(Text, ":") + 1)) / 60
        Else
            Hours = Val(Text.Replace(",", "."))
        End If
        Return Days * If(WorkDays, HoursPerDay, 24) + Hours
    End Function

    ''' <summary>
    ''' Hours as work text "hh:mm" (hours may pass 24, e.g. 125.5 gives "125:30").
    ''' </summary>
    Public Function Conv_Single_to_WorkString(ByVal Interval As DateInterval, ByVal Hours As Single) As String
        Dim Minutes As Long = CLng(Hours * 60)
        Return Format(Minutes \ 60, "00") & ":" & Format(Minutes Mod 60, "00")
    End Function

    ''' <summary>
    ''' Hours as duration text "d hh:mm", a day being HoursPerDay hours (24 for real time).
    ''' </summary>
    Public Function Conv_Single_to_DurationString(ByVal Interval As DateInterval, ByVal HoursPerDay As Single, ByVal Hours As Single) As String
        Dim Minutes As Long = CLng(Hours * 60)
        Dim DayMinutes As Long = CLng(HoursPerDay * 60)
        Return (Minutes \ DayMinutes).ToString & " " & Conv_Single_to_WorkString(Interval, (Minutes Mod DayMinutes) / 60)
    End Function

    ''' <summary>
    ''' The time cut to the whole minute.
    ''' </summary>
    Public Function RemoveSeconds(ByVal Time As Date) As Date
        Return New Date(Time.Year, Time.Month, Time.Day, Time.Hour, Time.Minute, 0)
    End Function

End Module

''' <summary>
''' Values and procedures shared by the whole program.
''' </summary>
Public Module static_vars_and_procedures_Module

    ''' <summary>
    ''' The language of the host, set by Init.
    ''' </summary>
    Public pLanguage As enuLanguage

    ''' <summary>
    ''' The stored values of the two items of the work-/real-time column, as SetCaptions sets them.
    ''' </summary>
    Public ReadOnly Property sWorktime As String
        Get
            Return fTrans("Arb.-Zeit")
        End Get
    End Property

    Public ReadOnly Property sRealtime As String
        Get
            Return fTrans("Echtzeit")
        End Get
    End Property

    ''' <summary>
    ''' Counts ticks; there is no Windows counter here, so it reads the .NET one.
    ''' </summary>
    Public Sub QueryPerformanceCounter(ByRef Count As Decimal)
        Count = Stopwatch.GetTimestamp()
    End Sub

End Module
