Imports DevExpress.Utils
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' The row NodeCellStyle paints; CheckOverlapsForNodeCellStyle looks for a time overlapping it.
    ''' </summary>
    Private NodeToCheck As TreeListNode

    ''' <summary>
    ''' Sets the tool texts to the language the host keeps under RegRoot; German where it is missing.
    ''' </summary>
    Private Sub Init()
        Tools.Init(My.Computer.Registry.GetValue(RegRoot & "Options", "Language", enuLanguage.German))
    End Sub

    ''' <summary>
    ''' The appearance NodeCellStyle gives the cell.
    ''' </summary>
    Private Function GetCellAppearance(ByVal tree As TreeList, ByVal node As TreeListNode, ByVal column As TreeListColumn) As AppearanceObject
        Dim e As New GetCustomNodeCellStyleEventArgs(node, column, New AppearanceObject)
        treelist_NodeCellStyle(tree, e)
        Return e.Appearance
    End Function

    Private Function CheckOverlapsForNodeCellStyle(ByVal node As TreeListNode) As Boolean
        Return Overlaps(NodeToCheck, node)
    End Function

    ''' <summary>
    ''' The focused time row where it overlaps another time of the person.
    ''' </summary>
    Private Function CheckOverlapps(ByVal node As TreeListNode) As Boolean
        Return node Is treeList.FocusedNode AndAlso treeList.FindNode(Function(other) Overlaps(node, other)) IsNot Nothing
    End Function

    ''' <summary>
    ''' True where two different time rows have spans that overlap; one ending when the other
    ''' begins does not.
    ''' </summary>
    Private Function Overlaps(ByVal a As TreeListNode, ByVal b As TreeListNode) As Boolean
        If a Is b OrElse a(ColIDs.Level) <> 99 OrElse b(ColIDs.Level) <> 99 Then Return False
        If Not (IsDate(a(ColIDs.tBegin_act)) And IsDate(a(ColIDs.tEnd_act)) And IsDate(b(ColIDs.tBegin_act)) And IsDate(b(ColIDs.tEnd_act))) Then Return False
        Return a(ColIDs.tBegin_act) < b(ColIDs.tEnd_act) And b(ColIDs.tBegin_act) < a(ColIDs.tEnd_act)
    End Function

End Class
