''' <summary>
''' Declares shared constant sets and plain data holders with no logic: a language choice, a set of
''' task filter switches, one integer per named column identifier, and numbered image indices.
''' </summary>
Public Enum enuLanguage
    ''' <summary>
    ''' None is 0, so a newly declared enuLanguage variable starts as None.
    ''' </summary>
    None = 0
    English = 1
    German = 2
End Enum

''' <summary>
''' A new STR_FILTER starts with every Boolean False and Level 0.
''' </summary>
Public Structure STR_FILTER
    Public Running_Tasks As Boolean
    Public Completed_Tasks As Boolean
    Public ListDurationPerDay As Boolean
    Public Level As Integer
    Public TasksWith_Times As Boolean
    Public TasksWithout_Times As Boolean
    Public Parent_Times As Boolean
    Public All_Times As Boolean
End Structure

''' <summary>
''' Every field is 0 in a new instance, so an unassigned identifier reads as 0.
''' </summary>
Public Structure STR_COLUMN_IDS
    Public Name As Integer
    Public Ord_ID As Integer
    Public Pro_ID As Integer
    Public Vor_ID As Integer
    Public Dat_ID As Integer
    Public No As Integer
    Public Note As Integer
    Public tBegin_act As Integer
    Public tEnd_act As Integer
    Public Work_act As Integer
    Public Capacity As Integer
    Public Duration_act As Integer
    Public Time_ID As Integer
    Public Times As Integer
    Public Level As Integer
    Public Completed As Integer
    Public CompletedPercent As Integer
    Public Work_act_div_pld As Integer
    Public LastModification As Integer
    Public tBegin_pld As Integer
    Public tEnd_pld As Integer
    Public Work_pld As Integer
    Public Worktime_Realtime As Integer
    Public CompletedOld As Integer
    Public CompletedPercentOld As Integer
End Structure

''' <summary>
''' Values run consecutively from 0 to 4.
''' </summary>
Public Enum ImageIndx
    Folder = 0
    iStart = 1
    iStop = 2
    FolderWithoutTime = 3
    FolderWithTime = 4
End Enum
