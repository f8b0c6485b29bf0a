''' <summary>
''' The window, filters and level kept between two starts in TimeTrackingSettings.xml.
''' </summary>
Public Class TimeTrackingProperties
    Public Property WindowState As FormWindowState
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Worktime As Boolean
    Public Property AllTimes As Boolean
    Public Property TasksWithTimes As Boolean
    Public Property TasksWithoutTimes As Boolean
    Public Property Level As Integer
    Public Property RunningTasks As Boolean
    Public Property CompletedTasks As Boolean
    Public Property TopVisibleNodeIndex As Integer
End Class

''' <summary>
''' The keys of an opened task, kept in TimeTrackingOpenTasks.xml.
''' </summary>
Public Class TaskID
    Public Property Ord_ID As Integer
    Public Property Pro_ID As Integer
    Public Property Vor_ID As Integer
    Public Property Dat_ID As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal Ord_ID As Integer, ByVal Pro_ID As Integer, ByVal Vor_ID As Integer, ByVal Dat_ID As Integer)
        Me.Ord_ID = Ord_ID
        Me.Pro_ID = Pro_ID
        Me.Vor_ID = Vor_ID
        Me.Dat_ID = Dat_ID
    End Sub
End Class
