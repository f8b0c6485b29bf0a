' Stand-in for DevExpress.XtraTreeList: an owner-drawn tree of rows and columns with in-cell
' editors, built on System.Windows.Forms, so the program runs here.
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.XtraTreeList.StyleFormatConditions

Namespace DevExpress.XtraTreeList

Public Enum ScrollVisibility
    Auto
    Always
End Enum

Public Enum ShowButtonModeEnum
    [Default]
    ShowForFocusedCell
End Enum

Public Enum HitInfoType
    None
    Cell
    SelectImage
    Button
    Column
End Enum

Public Class TreeListHitInfo
    Public Property Node As TreeListNode
    Public Property Column As TreeListColumn
    Public Property HitInfoType As HitInfoType
    Public Property MousePoint As Point
End Class

Public Class NodeEventArgs
    Inherits EventArgs
    Public Property Node As TreeListNode
End Class

Public Class NodeClickEventArgs
    Inherits NodeEventArgs
    Public Property Point As Point
End Class

Public Class BeforeFocusNodeEventArgs
    Inherits NodeEventArgs
    Public Property OldNode As TreeListNode
    Public Property CanFocus As Boolean = True
End Class

Public Class FilterNodeEventArgs
    Inherits NodeEventArgs
    Public Property Handled As Boolean
End Class

Public Class CellValueChangedEventArgs
    Inherits NodeEventArgs
    Public Property Column As TreeListColumn
    Public Property Value As Object
End Class

''' <summary>
''' Raised for each painted cell; the tree paints with the Appearance the handlers leave.
''' </summary>
Public Class GetCustomNodeCellStyleEventArgs
    Inherits NodeEventArgs
    Public Property Column As TreeListColumn
    Public Property Appearance As AppearanceObject

    Public Sub New(node As TreeListNode, column As TreeListColumn, appearance As AppearanceObject)
        Me.Node = node
        Me.Column = column
        Me.Appearance = appearance
    End Sub
End Class

Public Class TreeListOptionsBehavior
    Private ReadOnly Tree As TreeList
    Private _EnableFiltering As Boolean
    Public Property AutoChangeParent As Boolean = True
    Public Property KeepSelectedOnClick As Boolean = True
    Public Property PopulateServiceColumns As Boolean

    Friend Sub New(tree As TreeList)
        Me.Tree = tree
    End Sub

    ''' <summary>
    ''' Switching it on raises FilterNode for every node, until a handler switches it off.
    ''' </summary>
    Public Property EnableFiltering As Boolean
        Get
            Return _EnableFiltering
        End Get
        Set(value As Boolean)
            Dim starts As Boolean = value AndAlso Not _EnableFiltering
            _EnableFiltering = value
            If starts Then Tree.FilterNodes()
        End Set
    End Property
End Class

Public Class TreeListOptionsSelection
    Public Property MultiSelect As Boolean
End Class

Public Class TreeListOptionsView
    ''' <summary>
    ''' Neither option is read anywhere here. Columns keep their own widths and no row indicator is
    ''' drawn. In the real TreeList, AutoWidth stretches the columns to fill the control's width,
    ''' and ShowIndicator draws an indicator column at the left.
    ''' </summary>
    Public Property AutoWidth As Boolean = True
    Public Property ShowIndicator As Boolean = True
End Class

Public Class TreeListOptionsFilter
    Public Property AllowColumnMRUFilterList As Boolean = True
    Public Property AllowFilterEditor As Boolean = True
    Public Property AllowMRUFilterList As Boolean = True
    Public Property ShowAllValuesInCheckedFilterPopup As Boolean = True
End Class

Public Class TreeListOptionsFind
    Public Property ShowClearButton As Boolean = True
    Public Property ShowCloseButton As Boolean = True
    Public Property ShowFindButton As Boolean = True
End Class

Public Class TreeListOptionsLayout
    Public Property AddNewColumns As Boolean = True
End Class

Public Class TreeListOptionsMenu
    Public Property EnableColumnMenu As Boolean = True
End Class

Public Class TreeListAppearanceCollection
    Public ReadOnly Property GroupButton As New AppearanceObject
    Public ReadOnly Property HeaderPanel As New AppearanceObject
End Class

Public Class TreeListNodesIterator
    Private ReadOnly Tree As TreeList

    Friend Sub New(tree As TreeList)
        Me.Tree = tree
    End Sub

    ''' <summary>
    ''' Runs the operation on every node, in tree order (a node before its children).
    ''' </summary>
    Public Sub DoOperation(operation As TreeListOperation)
        For Each n In Tree.AllNodes()
            operation.Execute(n)
        Next
    End Sub
End Class

''' <summary>
''' Nodes shown as rows under a header of column captions, with a select picture before the
''' first column, in-cell editors after the columns' ColumnEdit and the events the program uses.
''' </summary>
Public Class TreeList
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Private Const Indent As Integer = 16
    Private Shared ReadOnly TextItem As New RepositoryItemTextEdit
    Private ReadOnly VBar As New VScrollBar With {.Dock = DockStyle.Right}
    Private ReadOnly HBar As New HScrollBar With {.Dock = DockStyle.Bottom}
    ' The rows shown: visible nodes under expanded, visible ancestors, in tree order.
    Private ReadOnly Rows As New List(Of TreeListNode)
    Private _FocusedNode As TreeListNode
    Private SelAnchor As TreeListNode
    Private NextId As Integer
    ' The open in-cell editor and the cell it edits.
    Private Editor As Control, EditNode As TreeListNode, EditColumn As TreeListColumn
    ' The column whose right border the mouse drags, and where the drag started.
    Private SizingColumn As TreeListColumn, SizingX, SizingWidth As Integer

    Public ReadOnly Property Columns As TreeListColumnCollection
    Public ReadOnly Property Nodes As New TreeListNodes
    Public ReadOnly Property Selection As New List(Of TreeListNode)
    Public ReadOnly Property NodesIterator As TreeListNodesIterator
    Public ReadOnly Property OptionsBehavior As TreeListOptionsBehavior
    Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection
    Public ReadOnly Property OptionsView As New TreeListOptionsView
    Public ReadOnly Property OptionsFilter As New TreeListOptionsFilter
    Public ReadOnly Property OptionsFind As New TreeListOptionsFind
    Public ReadOnly Property OptionsLayout As New TreeListOptionsLayout
    Public ReadOnly Property OptionsMenu As New TreeListOptionsMenu
    Public ReadOnly Property Appearance As New TreeListAppearanceCollection
    ''' <summary>
    ''' Conditions added to this list are never applied when painting, so only NodeCellStyle
    ''' handlers change how a cell looks. The real TreeList paints cells and rows with the
    ''' appearance of the format conditions they match.
    ''' </summary>
    Public ReadOnly Property FormatConditions As New List(Of StyleFormatCondition)
    Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
    Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    Public Property ColumnsImageList As Object
    Public Property SelectImageList As Object
    ''' <summary>
    ''' ColumnsImageList and StateImageList are stored but never drawn; only SelectImageList
    ''' supplies the picture before the first column. The real TreeList also draws state images and
    ''' column header images from these lists.
    ''' </summary>
    Public Property StateImageList As Object
    Public Property CustomizationFormBounds As Rectangle
    ''' <summary>
    ''' This setting is not read. The vertical scroll bar stays docked and shown whatever the
    ''' setting, while the real TreeList with Auto shows the bar only when rows overflow.
    ''' </summary>
    Public Property VertScrollVisibility As ScrollVisibility
    ' The column of the last clicked cell, which an edit changes.
    Public Property FocusedColumn As TreeListColumn

    Public Event NodeCellStyle(sender As Object, e As GetCustomNodeCellStyleEventArgs)
    Public Event CellValueChanged(sender As Object, e As CellValueChangedEventArgs)
    Public Event BeforeFocusNode(sender As Object, e As BeforeFocusNodeEventArgs)
    Public Event AfterFocusNode(sender As Object, e As NodeEventArgs)
    Public Event FilterNode(sender As Object, e As FilterNodeEventArgs)
    Public Event SelectionChanged(sender As Object, e As EventArgs)
    Public Event SelectImageClick(sender As Object, e As NodeClickEventArgs)

    Public Sub New()
        Columns = New TreeListColumnCollection(Me)
        NodesIterator = New TreeListNodesIterator(Me)
        OptionsBehavior = New TreeListOptionsBehavior(Me)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        BackColor = SystemColors.Window
        Controls.Add(VBar)
        Controls.Add(HBar)
        AddHandler VBar.ValueChanged, Sub() Invalidate()
        AddHandler HBar.ValueChanged, Sub() Invalidate()
        AddHandler VBar.Scroll, Sub() CloseEditor(True)
        AddHandler HBar.Scroll, Sub() CloseEditor(True)
    End Sub

    ''' <summary>
    ''' BeginInit does nothing in this stub. The real TreeList uses BeginInit and EndInit to hold
    ''' back layout and repaint work while its properties are set during initialization.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

#Region "Nodes"

    ''' <summary>
    ''' Appends a node with the values by column AbsoluteIndex as last child of parentNode
    ''' (Nothing: a root node).
    ''' </summary>
    Public Function AppendNode(nodeData As Object(), parentNode As TreeListNode) As TreeListNode
        Dim n As New TreeListNode(Me, parentNode, NextId, If(nodeData, New Object() {}).ToArray())
        NextId += 1
        Dim list As TreeListNodes = If(parentNode Is Nothing, Nodes, parentNode.Nodes)
        list.Add(n)
        Invalidate()
        Return n
    End Function

    Public Sub ClearNodes()
        CloseEditor(False)
        Nodes.Clear()
        Selection.Clear()
        _FocusedNode = Nothing
        Invalidate()
    End Sub

    ''' <summary>
    ''' All nodes in tree order, hidden and collapsed ones too.
    ''' </summary>
    Friend Function AllNodes() As List(Of TreeListNode)
        Dim all As New List(Of TreeListNode)
        Collect(Nodes, all, False)
        Return all
    End Function

    ' With shownOnly, the visible nodes under expanded ones.
    Private Shared Sub Collect(list As TreeListNodes, all As List(Of TreeListNode), shownOnly As Boolean)
        For Each n In list
            If shownOnly AndAlso Not n.Visible Then Continue For
            all.Add(n)
            If n.Expanded OrElse Not shownOnly Then Collect(n.Nodes, all, shownOnly)
        Next
    End Sub

    Public Function FindNode(match As Predicate(Of TreeListNode)) As TreeListNode
        Return AllNodes().Find(match)
    End Function

    Public Sub ExpandAll()
        AllNodes().ForEach(Sub(n) n.Expanded = True)
    End Sub

    Public Sub CollapseAll()
        AllNodes().ForEach(Sub(n) n.Expanded = False)
    End Sub

    ''' <summary>
    ''' This call is empty here, so nothing is held back, and UnlockReloadNodes only repaints. In
    ''' the real TreeList, LockReloadNodes keeps nodes from being rebuilt from the data source until
    ''' UnlockReloadNodes is called.
    ''' </summary>
    Public Sub LockReloadNodes()
    End Sub

    Public Sub UnlockReloadNodes()
        Invalidate()
    End Sub

    Friend Sub FilterNodes()
        For Each n In AllNodes()
            If Not OptionsBehavior.EnableFiltering Then Exit For
            RaiseEvent FilterNode(Me, New FilterNodeEventArgs With {.Node = n})
        Next
        Invalidate()
    End Sub

    ''' <summary>
    ''' The index of a column given as TreeListColumn, field name or AbsoluteIndex.
    ''' </summary>
    Friend Function ColumnIndex(column As Object) As Integer
        If TypeOf column Is TreeListColumn Then Return DirectCast(column, TreeListColumn).AbsoluteIndex
        If TypeOf column Is String Then Return Columns(CStr(column)).AbsoluteIndex
        Return CInt(column)
    End Function

    ''' <summary>
    ''' Setting it raises BeforeFocusNode (for a node, which may refuse) and AfterFocusNode.
    ''' </summary>
    Public Property FocusedNode As TreeListNode
        Get
            Return _FocusedNode
        End Get
        Set(value As TreeListNode)
            If value Is _FocusedNode Then Return
            Dim e As New BeforeFocusNodeEventArgs With {.OldNode = _FocusedNode, .Node = value}
            If value IsNot Nothing Then RaiseEvent BeforeFocusNode(Me, e)
            If Not e.CanFocus Then Return
            _FocusedNode = value
            Invalidate()
            RaiseEvent AfterFocusNode(Me, New NodeEventArgs With {.Node = value})
        End Set
    End Property

    Public Property TopVisibleNodeIndex As Integer
        Get
            UpdateScroll()
            Return VBar.Value
        End Get
        Set(value As Integer)
            UpdateScroll()
            VBar.Value = Math.Max(0, Math.Min(value, Rows.Count - PageRows()))
        End Set
    End Property

    Public ReadOnly Property VisibleNodesCount As Integer
        Get
            UpdateScroll()
            Return Rows.Count
        End Get
    End Property

#End Region

#Region "Layout"

    ''' <summary>
    ''' Writes the columns' width, visibility and order.
    ''' </summary>
    Public Sub SaveLayoutToXml(path As String)
        ' Only each column's width, visibility and visible order are written, in an XML form of
        ' this stub's own. The real TreeList saves a much fuller layout in its own format.
        Dim d As New Xml.XmlDocument
        Dim root = d.AppendChild(d.CreateElement("TreeListLayout"))
        For Each c In Columns
            Dim el = d.CreateElement("Column")
            el.SetAttribute("FieldName", c.FieldName)
            el.SetAttribute("Width", c.Width)
            el.SetAttribute("Visible", c.Visible)
            el.SetAttribute("VisibleIndex", c.VisibleIndex)
            root.AppendChild(el)
        Next
        d.Save(path)
    End Sub

    Public Sub RestoreLayoutFromXml(path As String)
        Dim d As New Xml.XmlDocument
        d.Load(path)
        For Each el As Xml.XmlElement In d.DocumentElement.ChildNodes
            Dim c = Columns(el.GetAttribute("FieldName"))
            If c Is Nothing Then Continue For
            c.Width = CInt(el.GetAttribute("Width"))
            c.VisibleIndex = CInt(el.GetAttribute("VisibleIndex"))
            c.Visible = CBool(el.GetAttribute("Visible"))
        Next
    End Sub

    Private ReadOnly Property ImageSize As Size
        Get
            Dim ic = TryCast(SelectImageList, ImageCollection)
            Return If(ic Is Nothing, Size.Empty, ic.ImageSize)
        End Get
    End Property

    Private ReadOnly Property RowHeight As Integer
        Get
            Return Math.Max(Font.Height + 6, ImageSize.Height + 2)
        End Get
    End Property

    Private ReadOnly Property HeaderHeight As Integer
        Get
            Return Font.Height + 8
        End Get
    End Property

    ''' <summary>
    ''' The visible columns in their order, each with its left edge.
    ''' </summary>
    Private Function ColumnsAt() As List(Of (Col As TreeListColumn, X As Integer))
        Dim list As New List(Of (Col As TreeListColumn, X As Integer))
        Dim x = -HBar.Value
        For Each c In Columns.Where(Function(v) v.Visible).OrderBy(Function(v) v.VisibleIndex).ThenBy(Function(v) v.AbsoluteIndex)
            list.Add((c, x))
            x += c.Width
        Next
        Return list
    End Function

    Private Function PageRows() As Integer
        Return Math.Max(1, (ClientSize.Height - HeaderHeight - If(HBar.Visible, HBar.Height, 0)) \ RowHeight)
    End Function

    ''' <summary>
    ''' Collects the rows shown and sets the scroll bars to them and to the columns' widths.
    ''' </summary>
    Private Sub UpdateScroll()
        Rows.Clear()
        Collect(Nodes, Rows, True)
        Dim total = Columns.Where(Function(c) c.Visible).Sum(Function(c) c.Width)
        Dim w = ClientSize.Width - VBar.Width
        HBar.Visible = total > w
        HBar.Maximum = Math.Max(total - 1, 0)
        HBar.LargeChange = Math.Max(w, 1)
        HBar.Value = Math.Max(0, Math.Min(HBar.Value, total - w))
        VBar.Maximum = Math.Max(Rows.Count - 1, 0)
        VBar.LargeChange = PageRows()
        VBar.Value = Math.Max(0, Math.Min(VBar.Value, Rows.Count - PageRows()))
    End Sub

    ''' <summary>
    ''' Where a cell shows its value: in the first column after the indent, the expand button
    ''' and the select picture.
    ''' </summary>
    Private Function TextBounds(n As TreeListNode, r As Rectangle, first As Boolean) As Rectangle
        Dim off = If(first, n.Level * Indent + Indent + ImageSize.Width + 2, 2)
        Return New Rectangle(r.X + off, r.Y, r.Width - off - 2, r.Height)
    End Function

    Public Function CalcHitInfo(pt As Point) As TreeListHitInfo
        UpdateScroll()
        Dim h As New TreeListHitInfo With {.MousePoint = pt}
        Dim cols = ColumnsAt()
        Dim p = cols.FirstOrDefault(Function(q) pt.X >= q.X AndAlso pt.X < q.X + q.Col.Width)
        h.Column = p.Col
        If p.Col Is Nothing OrElse pt.Y < HeaderHeight Then
            h.HitInfoType = If(p.Col Is Nothing, HitInfoType.None, HitInfoType.Column)
            Return h
        End If
        Dim r = (pt.Y - HeaderHeight) \ RowHeight + VBar.Value
        If r >= Rows.Count Then Return h
        h.Node = Rows(r)
        h.HitInfoType = HitInfoType.Cell
        Dim off = pt.X - p.X - h.Node.Level * Indent
        If p.Equals(cols(0)) AndAlso off >= 0 AndAlso off < Indent AndAlso h.Node.HasChildren Then h.HitInfoType = HitInfoType.Button
        If p.Equals(cols(0)) AndAlso off >= Indent AndAlso off < Indent + ImageSize.Width Then h.HitInfoType = HitInfoType.SelectImage
        Return h
    End Function

#End Region

#Region "Painting"

    Private Shared Function Flags(h As HorzAlignment) As TextFormatFlags
        Dim f = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
        If h = HorzAlignment.Far Then f = f Or TextFormatFlags.Right
        If h = HorzAlignment.Center Then f = f Or TextFormatFlags.HorizontalCenter
        Return f
    End Function

    ''' <summary>
    ''' A value as its column shows it: by the column's Format, by the Description of an image
    ''' combo item; Nothing as empty.
    ''' </summary>
    Private Shared Function CellText(v As Object, c As TreeListColumn) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Dim ic = TryCast(c.ColumnEdit, RepositoryItemImageComboBox)
        If ic IsNot Nothing Then Return ic.DisplayText(v)
        If c.Format.FormatType <> FormatType.None AndAlso c.Format.FormatString <> "" Then Return String.Format("{0:" & c.Format.FormatString & "}", v)
        Return v.ToString().Replace(vbCrLf, " ").Replace(vbLf, " ")
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        UpdateScroll()
        Dim g = e.Graphics
        g.Clear(BackColor)
        Dim cols = ColumnsAt()
        Dim y = HeaderHeight, w = cols.Sum(Function(p) p.Col.Width)
        For r = VBar.Value To Math.Min(Rows.Count, VBar.Value + PageRows() + 1) - 1
            Dim n = Rows(r)
            For Each p In cols
                If p.X + p.Col.Width > 0 AndAlso p.X < ClientSize.Width Then PaintCell(g, n, p.Col, New Rectangle(p.X, y, p.Col.Width, RowHeight), p.Equals(cols(0)))
            Next
            ' Focused and selected rows are highlighted, the focused one framed.
            If n.Selected OrElse n Is _FocusedNode Then
                Using b As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                    g.FillRectangle(b, -HBar.Value, y, w, RowHeight)
                End Using
            End If
            If n Is _FocusedNode Then
                Using pen As New Pen(SystemColors.Highlight, 2)
                    g.DrawRectangle(pen, -HBar.Value + 1, y + 1, w - 2, RowHeight - 2)
                End Using
            End If
            y += RowHeight
        Next
        g.FillRectangle(SystemBrushes.Control, 0, 0, ClientSize.Width, HeaderHeight)
        For Each p In cols
            Dim c = p.Col
            ControlPaint.DrawBorder3D(g, p.X, 0, c.Width, HeaderHeight, Border3DStyle.Etched)
            Dim f = If(c.AppearanceHeader.Options.UseFont, c.AppearanceHeader.Font, Font)
            TextRenderer.DrawText(g, c.Caption, f, New Rectangle(p.X + 3, 0, c.Width - 6, HeaderHeight), SystemColors.ControlText, Flags(c.AppearanceHeader.TextOptions.HAlignment))
        Next
    End Sub

    ''' <summary>
    ''' Paints a cell with the appearance NodeCellStyle gives it (empty colours: the normal ones).
    ''' </summary>
    Private Sub PaintCell(g As Graphics, n As TreeListNode, c As TreeListColumn, r As Rectangle, first As Boolean)
        Dim a As New AppearanceObject With {.Font = Font}
        RaiseEvent NodeCellStyle(Me, New GetCustomNodeCellStyleEventArgs(n, c, a))
        g.SetClip(r)
        Using b As New SolidBrush(If(a.BackColor.IsEmpty, BackColor, a.BackColor))
            g.FillRectangle(b, r)
        End Using
        g.DrawRectangle(SystemPens.ControlLight, r.X - 1, r.Y - 1, r.Width, r.Height)
        If first Then
            Dim x = r.X + n.Level * Indent
            If n.HasChildren Then
                Dim box As New Rectangle(x + 3, r.Y + (r.Height - 9) \ 2, 8, 8)
                g.FillRectangle(SystemBrushes.Window, box)
                g.DrawRectangle(SystemPens.ControlDarkDark, box)
                g.DrawLine(SystemPens.ControlText, box.X + 2, box.Y + 4, box.X + 6, box.Y + 4)
                If Not n.Expanded Then g.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Y + 6)
            End If
            Dim img = ImageCollection.ImageAt(SelectImageList, n.SelectImageIndex)
            If img IsNot Nothing Then g.DrawImage(img, x + Indent, r.Y + (r.Height - ImageSize.Height) \ 2, ImageSize.Width, ImageSize.Height)
        End If
        Dim t = TextBounds(n, r, first)
        Dim v = n(c)
        If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit Then
            Dim state = If(TypeOf v Is Boolean AndAlso CBool(v), ButtonState.Checked, ButtonState.Normal)
            ControlPaint.DrawCheckBox(g, t.X + (t.Width - 13) \ 2, t.Y + (t.Height - 13) \ 2, 13, 13, state Or ButtonState.Flat)
        Else
            ' Text that does not fit starts at the left, so that its end is cut, not its start.
            Dim s = CellText(v, c)
            Dim h = If(TextRenderer.MeasureText(s, a.Font).Width > t.Width, HorzAlignment.Near, c.AppearanceCell.TextOptions.HAlignment)
            TextRenderer.DrawText(g, s, a.Font, t, If(a.ForeColor.IsEmpty, ForeColor, a.ForeColor), Flags(h))
        End If
        g.ResetClip()
    End Sub

#End Region

#Region "Mouse and keyboard"

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Return {Keys.Up, Keys.Down, Keys.Left, Keys.Right}.Contains(keyData And Keys.KeyCode) OrElse MyBase.IsInputKey(keyData)
    End Function

    ' The header column whose right border is under the mouse.
    Private Function EdgeColumn(pt As Point) As TreeListColumn
        If pt.Y >= HeaderHeight Then Return Nothing
        Return ColumnsAt().FirstOrDefault(Function(p) Math.Abs(pt.X - p.X - p.Col.Width) <= 3).Col
    End Function

    ''' <summary>
    ''' After the MouseDown event: a header border starts a resize, the expand button toggles, a
    ''' row is focused and selected, its picture raises SelectImageClick and an editable cell
    ''' opens its editor.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        CloseEditor(True)
        Focus()
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Return
        SizingColumn = EdgeColumn(e.Location)
        If SizingColumn IsNot Nothing Then
            SizingX = e.X
            SizingWidth = SizingColumn.Width
            Return
        End If
        Dim h = CalcHitInfo(e.Location)
        If h.Node Is Nothing Then Return
        If h.HitInfoType = HitInfoType.Button Then
            h.Node.Expanded = Not h.Node.Expanded
            Return
        End If
        FocusedColumn = h.Column
        FocusedNode = h.Node
        If FocusedNode IsNot h.Node Then Return
        SelectRow(h.Node, ModifierKeys)
        If h.HitInfoType = HitInfoType.SelectImage Then RaiseEvent SelectImageClick(Me, New NodeClickEventArgs With {.Node = h.Node, .Point = e.Location})
        If h.HitInfoType = HitInfoType.Cell AndAlso ModifierKeys = Keys.None Then ShowEditor()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        If SizingColumn IsNot Nothing Then
            SizingColumn.Width = Math.Max(SizingColumn.MinWidth, SizingWidth + e.X - SizingX)
        Else
            Cursor = If(EdgeColumn(e.Location) Is Nothing, Cursors.Default, Cursors.VSplit)
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        SizingColumn = Nothing
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        CloseEditor(True)
        TopVisibleNodeIndex -= Math.Sign(e.Delta) * 3
    End Sub

    ''' <summary>
    ''' Up and Down move the focus (Shift extends the selection), Left and Right collapse and
    ''' expand, F2 opens the editor, Space toggles a check cell. Enter is left alone: the
    ''' program sends one to end an edit.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Dim isCheck = TypeOf FocusedColumn?.ColumnEdit Is RepositoryItemCheckEdit
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down
                UpdateScroll()
                If Rows.Count = 0 Then Return
                Dim i = Math.Max(0, Math.Min(Rows.Count - 1, Rows.IndexOf(_FocusedNode) + If(e.KeyCode = Keys.Up, -1, 1)))
                FocusedNode = Rows(i)
                If FocusedNode IsNot Rows(i) Then Return
                SelectRow(Rows(i), e.Modifiers)
                If i < VBar.Value Then TopVisibleNodeIndex = i
                If i >= VBar.Value + PageRows() Then TopVisibleNodeIndex = i - PageRows() + 1
            Case Keys.Left, Keys.Right
                If _FocusedNode IsNot Nothing Then _FocusedNode.Expanded = (e.KeyCode = Keys.Right)
            Case Keys.F2, Keys.Space
                If isCheck = (e.KeyCode = Keys.Space) Then ShowEditor()
        End Select
    End Sub

    ''' <summary>
    ''' With MultiSelect Ctrl toggles the row and Shift selects the range from the last row; else
    ''' only the row is selected. Raises SelectionChanged where the selection changed.
    ''' </summary>
    Private Sub SelectRow(n As TreeListNode, mods As Keys)
        UpdateScroll()
        Dim before = Selection.ToArray()
        Dim multi = OptionsSelection.MultiSelect
        If multi AndAlso mods = Keys.Control Then
            If Not Selection.Remove(n) Then Selection.Add(n)
        ElseIf multi AndAlso mods = Keys.Shift AndAlso Rows.Contains(SelAnchor) Then
            Dim a = Rows.IndexOf(SelAnchor), b = Rows.IndexOf(n)
            Selection.Clear()
            Selection.AddRange(Rows.GetRange(Math.Min(a, b), Math.Abs(a - b) + 1))
        Else
            Selection.Clear()
            Selection.Add(n)
        End If
        If mods <> Keys.Shift Then SelAnchor = n
        Invalidate()
        If Not before.SequenceEqual(Selection) Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Editing"

    ''' <summary>
    ''' Opens the editor of the focused cell where its column allows editing; a check cell
    ''' toggles and commits at once.
    ''' </summary>
    Private Sub ShowEditor()
        Dim n = _FocusedNode, c = FocusedColumn
        If n Is Nothing OrElse c Is Nothing OrElse Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly Then Return
        If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit Then
            Commit(n, c, Not (TypeOf n(c) Is Boolean AndAlso CBool(n(c))))
            Return
        End If
        UpdateScroll()
        Dim cols = ColumnsAt()
        Dim p = cols.Find(Function(q) q.Col Is c)
        Dim row = Rows.IndexOf(n) - VBar.Value
        If p.Col Is Nothing OrElse row < 0 OrElse row >= PageRows() Then Return
        Dim r = TextBounds(n, New Rectangle(p.X, HeaderHeight + row * RowHeight, c.Width, RowHeight), p.Equals(cols(0)))
        Dim ed = If(c.ColumnEdit, TextItem).CreateEditor(n(c))
        Editor = ed
        EditNode = n
        EditColumn = c
        ed.Font = Font
        ed.SetBounds(r.X, r.Y, Math.Max(r.Width, ed.MinimumSize.Width), Math.Max(r.Height, ed.MinimumSize.Height))
        ' A spin edit takes its keys in an inner text box.
        For Each k In ed.Controls.Cast(Of Control).Append(ed)
            AddHandler k.KeyDown, AddressOf EditorKeyDown
        Next
        AddHandler ed.Leave, Sub() If Editor Is ed Then CloseEditor(True)
        Dim cb = TryCast(ed, ComboBox)
        If cb IsNot Nothing Then AddHandler cb.SelectionChangeCommitted, Sub() BeginInvoke(New MethodInvoker(Sub() If Editor Is ed Then CloseEditor(True)))
        Controls.Add(ed)
        ed.Focus()
        If cb IsNot Nothing Then cb.DroppedDown = True
    End Sub

    ' Enter (Ctrl+Enter in a text of several lines) commits, Escape cancels.
    Private Sub EditorKeyDown(sender As Object, e As KeyEventArgs)
        Dim tb = TryCast(sender, TextBox)
        If e.KeyCode = Keys.Escape Then
            CloseEditor(False)
        ElseIf e.KeyCode = Keys.Enter AndAlso (tb Is Nothing OrElse Not tb.Multiline OrElse e.Control) Then
            CloseEditor(True)
        Else
            Return
        End If
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Closes the open editor; with save a changed value is set and CellValueChanged raised. A
    ''' value the editor cannot read (no date) cancels.
    ''' </summary>
    Private Sub CloseEditor(save As Boolean)
        Dim ed = Editor
        If ed Is Nothing Then Return
        Editor = Nothing
        Dim v As Object = Nothing
        If save Then
            Try
                v = If(EditColumn.ColumnEdit, TextItem).EditorValue(ed)
            Catch
                save = False
            End Try
        End If
        If ed.ContainsFocus Then Focus()
        Controls.Remove(ed)
        BeginInvoke(New MethodInvoker(AddressOf ed.Dispose))
        If save AndAlso Not Same(EditNode(EditColumn), v) Then Commit(EditNode, EditColumn, v)
    End Sub

    Private Sub Commit(n As TreeListNode, c As TreeListColumn, v As Object)
        n.SetValue(c, v)
        RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs With {.Node = n, .Column = c, .Value = v})
    End Sub

    ' Equal values, numbers of equal amount, or both empty.
    Private Shared Function Same(a As Object, b As Object) As Boolean
        If Convert.ToString(a) = "" AndAlso Convert.ToString(b) = "" Then Return True
        If TypeOf a Is String OrElse TypeOf b Is String OrElse Not IsNumeric(a) OrElse Not IsNumeric(b) Then Return Object.Equals(a, b)
        Return CDec(a) = CDec(b)
    End Function

#End Region

End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes

Public Class TreeListNodes
    Inherits List(Of TreeListNode)
End Class

''' <summary>
''' A row of the tree: its values by column AbsoluteIndex and its child nodes. Changes repaint
''' the tree and raise no event.
''' </summary>
Public Class TreeListNode
    Private Values As Object()
    Private _Expanded As Boolean, _Visible As Boolean = True
    Private _ImageIndex As Integer = -1, _SelectImageIndex As Integer = -1

    Public ReadOnly Property Nodes As New TreeListNodes
    Public ReadOnly Property ParentNode As TreeListNode
    Public ReadOnly Property TreeList As TreeList
    Public ReadOnly Property Id As Integer

    Friend Sub New(tree As TreeList, parent As TreeListNode, id As Integer, values As Object())
        TreeList = tree
        ParentNode = parent
        Me.Id = id
        Me.Values = values
    End Sub

    ''' <summary>
    ''' The value of a column (TreeListColumn, AbsoluteIndex or field name); Nothing where empty.
    ''' </summary>
    Default Public Property Item(column As Object) As Object
        Get
            Dim i = TreeList.ColumnIndex(column)
            Return If(i < Values.Length, Values(i), Nothing)
        End Get
        Set(value As Object)
            SetValue(column, value)
        End Set
    End Property

    Public Sub SetValue(column As Object, value As Object)
        Dim i = TreeList.ColumnIndex(column)
        If i >= Values.Length Then ReDim Preserve Values(i)
        If Object.Equals(Values(i), value) Then Return
        Values(i) = value
        TreeList.Invalidate()
    End Sub

    Public ReadOnly Property HasChildren As Boolean
        Get
            Return Nodes.Count > 0
        End Get
    End Property

    ' The depth: 0 for a root node.
    Public ReadOnly Property Level As Integer
        Get
            Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
        End Get
    End Property

    Public Property Expanded As Boolean
        Get
            Return _Expanded
        End Get
        Set(value As Boolean)
            _Expanded = value
            TreeList.Invalidate()
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            TreeList.Invalidate()
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return TreeList.Selection.Contains(Me)
        End Get
        Set(value As Boolean)
            TreeList.Selection.Remove(Me)
            If value Then TreeList.Selection.Add(Me)
            TreeList.Invalidate()
        End Set
    End Property

    Public Property ImageIndex As Integer
        Get
            Return _ImageIndex
        End Get
        Set(value As Integer)
            _ImageIndex = value
            TreeList.Invalidate()
        End Set
    End Property

    Public Property SelectImageIndex As Integer
        Get
            Return _SelectImageIndex
        End Get
        Set(value As Integer)
            _SelectImageIndex = value
            TreeList.Invalidate()
        End Set
    End Property
End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes.Operations

''' <summary>
''' An operation that TreeList.NodesIterator.DoOperation runs on every node.
''' </summary>
Public MustInherit Class TreeListOperation
    Public MustOverride Sub Execute(node As TreeListNode)
End Class

End Namespace

Namespace DevExpress.XtraTreeList.StyleFormatConditions

Public Class StyleFormatCondition
    Public ReadOnly Property Appearance As New AppearanceObject
    Public Property ApplyToRow As Boolean
    Public Property Expression As String = ""
End Class

End Namespace

Namespace DevExpress.XtraTreeList.ViewInfo

Public Class TreeListCellToolTipInfo
    Public ReadOnly Property Node As TreeListNode
    Public ReadOnly Property Column As TreeListColumn
    Public ReadOnly Property [Object] As Object

    Public Sub New(node As TreeListNode, column As TreeListColumn, obj As Object)
        Me.Node = node
        Me.Column = column
        Me.Object = obj
    End Sub
End Class

End Namespace

Namespace DevExpress.XtraTreeList.Columns

''' <summary>
''' Only None and Left exist here; the real enum also has Right. Fixed is stored but never read, so
''' no column stays pinned while the tree scrolls sideways, unlike fixed columns in the real
''' TreeList.
''' </summary>
Public Enum FixedStyle
    None
    Left
End Enum

Public Class TreeListOptionsColumn
    Public Property AllowEdit As Boolean = True
    Public Property AllowMove As Boolean = True
    Public Property AllowMoveToCustomizationForm As Boolean = True
    Public Property AllowSort As Boolean = True
    Public Property [ReadOnly] As Boolean
    Public Property ShowInCustomizationForm As Boolean = True
    Public Property ShowInExpressionEditor As Boolean = True
End Class

Public Class TreeListOptionsColumnFilter
    Public Property AllowAutoFilter As Boolean = True
    Public Property AllowFilter As Boolean = True
End Class

''' <summary>
''' A column: its caption, width and place among the visible columns, its editor and format.
''' </summary>
Public Class TreeListColumn
    Private _Caption As String = ""
    Private _Width As Integer = 75
    Private _Visible As Boolean
    Private _VisibleIndex As Integer = -1
    Friend Index As Integer, Tree As TreeList

    Public ReadOnly Property AppearanceCell As New AppearanceObject
    Public ReadOnly Property AppearanceHeader As New AppearanceObject
    Public Property ColumnEdit As RepositoryItem
    Public Property FieldName As String = ""
    Public Property Fixed As FixedStyle
    Public ReadOnly Property Format As New FormatInfo
    Public Property MinWidth As Integer = 20
    Public Property Name As String = ""
    Public ReadOnly Property OptionsColumn As New TreeListOptionsColumn
    Public ReadOnly Property OptionsFilter As New TreeListOptionsColumnFilter
    Public Property ShowButtonMode As ShowButtonModeEnum
    Public Property ToolTip As String = ""

    ' The position in the tree's Columns, by which nodes keep their values.
    Public ReadOnly Property AbsoluteIndex As Integer
        Get
            Return Index
        End Get
    End Property

    Public ReadOnly Property TreeList As TreeList
        Get
            Return Tree
        End Get
    End Property

    Public Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
            Tree?.Invalidate()
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return _Width
        End Get
        Set(value As Integer)
            _Width = value
            Tree?.Invalidate()
        End Set
    End Property

    ' A column made visible without a place goes last.
    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            If value AndAlso _VisibleIndex < 0 AndAlso Tree IsNot Nothing Then _VisibleIndex = Tree.Columns.Max(Function(c) c.VisibleIndex) + 1
            Tree?.Invalidate()
        End Set
    End Property

    Public Property VisibleIndex As Integer
        Get
            Return _VisibleIndex
        End Get
        Set(value As Integer)
            _VisibleIndex = value
            Tree?.Invalidate()
        End Set
    End Property
End Class

Public Class TreeListColumnCollection
    Inherits System.Collections.ObjectModel.Collection(Of TreeListColumn)
    Private ReadOnly Tree As TreeList

    Friend Sub New(tree As TreeList)
        Me.Tree = tree
    End Sub

    Public Sub AddRange(columns As TreeListColumn())
        For Each c In columns
            Add(c)
        Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As TreeListColumn)
        MyBase.InsertItem(index, item)
        item.Index = index
        item.Tree = Tree
    End Sub

    ' The column with this FieldName, or Nothing.
    Default Public Overloads ReadOnly Property Item(fieldName As String) As TreeListColumn
        Get
            Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
        End Get
    End Property
End Class

End Namespace
