' Stand-in for DevExpress.XtraBars and its Ribbon: a form whose ribbon is a tab control of pages
' with group boxes of plain buttons and editors, built on System.Windows.Forms, so the program
' runs here.
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars

Public Enum BarButtonStyle
    [Default]
    Check
End Enum

Public Class BarShortcut
    Public Property Key As Keys

    Public Sub New(key As Keys)
        Me.Key = key
    End Sub
End Class

Public Class ItemClickEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As BarItem

    Public Sub New(item As BarItem)
        Me.Item = item
    End Sub
End Class

''' <summary>
''' The items of a group; an item added with beginGroup starts a new column.
''' </summary>
Public Class BarItemLinkCollection
    Inherits List(Of BarItem)
    Friend ReadOnly GroupStarts As New List(Of BarItem)

    Public Overloads Sub Add(item As BarItem, beginGroup As Boolean)
        Add(item)
        If beginGroup Then GroupStarts.Add(item)
    End Sub
End Class

''' <summary>
''' An item of the ribbon. Its control is made when the ribbon is shown and follows Caption,
''' Hint (its tooltip) and Enabled.
''' </summary>
Public Class BarItem
    Inherits System.ComponentModel.Component
    Protected Shared ReadOnly Tip As New ToolTip With {.ShowAlways = True}
    Private _Caption As String = "", _Hint As String = "", _Enabled As Boolean = True
    Friend Ctl As Control

    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property ImageIndex As Integer = -1
    Public Property LargeImageIndex As Integer = -1
    Public Property CategoryGuid As Guid
    Public Property RibbonStyle As RibbonItemStyles

    Public Event ItemClick(sender As Object, e As ItemClickEventArgs)

    Public Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
            ShowState()
        End Set
    End Property

    Public Property Hint As String
        Get
            Return _Hint
        End Get
        Set(value As String)
            _Hint = value
            ShowState()
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
            ShowState()
        End Set
    End Property

    Protected Sub OnItemClick()
        RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
    End Sub

    Friend Function GetControl() As Control
        If Ctl Is Nothing Then
            Ctl = MakeControl()
            ShowState()
        End If
        Return Ctl
    End Function

    Protected Overridable Function MakeControl() As Control
        Return New Label With {.AutoSize = True}
    End Function

    Protected Overridable Sub ShowState()
        If Ctl Is Nothing Then Return
        Ctl.Text = Caption
        Ctl.Enabled = Enabled
        Tip.SetToolTip(Ctl, Hint)
    End Sub
End Class

''' <summary>
''' A button; with ButtonStyle Check it stays pressed while Down.
''' </summary>
Public Class BarButtonItem
    Inherits BarItem
    Private _Down As Boolean
    Public Property ButtonStyle As BarButtonStyle
    Public Property ItemShortcut As BarShortcut

    Public Property Down As Boolean
        Get
            Return _Down
        End Get
        Set(value As Boolean)
            _Down = value
            ShowState()
        End Set
    End Property

    ''' <summary>
    ''' As a click: a check button first toggles Down, then ItemClick is raised.
    ''' </summary>
    Public Sub PerformClick()
        If ButtonStyle = BarButtonStyle.Check Then Down = Not Down
        OnItemClick()
    End Sub

    Protected Overrides Function MakeControl() As Control
        Dim b As New CheckBox With {.Appearance = Appearance.Button, .AutoCheck = False, .AutoSize = True, .UseVisualStyleBackColor = False}
        AddHandler b.Click, Sub() PerformClick()
        Return b
    End Function

    Protected Overrides Sub ShowState()
        MyBase.ShowState()
        If Ctl Is Nothing Then Return
        DirectCast(Ctl, CheckBox).Checked = Down
        Ctl.BackColor = If(Down, Color.LightSteelBlue, SystemColors.Control)
    End Sub
End Class

''' <summary>
''' An editor in the ribbon with its caption beside it: a combo box for a
''' RepositoryItemComboBox, a NumericUpDown for a RepositoryItemSpinEdit.
''' </summary>
Public Class BarEditItem
    Inherits BarItem
    Private _EditValue As Object
    Private Updating As Boolean
    Private Lbl As Label, Ed As Control
    Public Property Edit As RepositoryItem
    Public Property Width As Integer = 100

    Public Event EditValueChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Setting it shows the value and raises EditValueChanged when it changed.
    ''' </summary>
    Public Property EditValue As Object
        Get
            Return _EditValue
        End Get
        Set(value As Object)
            If Object.Equals(value, _EditValue) Then Return
            _EditValue = value
            ShowState()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Function MakeControl() As Control
        Lbl = New Label With {.AutoSize = True, .Location = New Point(0, 4)}
        Dim spin = TryCast(Edit, RepositoryItemSpinEdit)
        If spin IsNot Nothing Then
            Dim n = DirectCast(spin.CreateEditor(_EditValue), NumericUpDown)
            ' A change by the user sets EditValue, then raises the spin edit's ValueChanged.
            AddHandler n.ValueChanged, Sub()
                                           If Updating Then Return
                                           EditValue = n.Value
                                           spin.RaiseValueChanged()
                                       End Sub
            Ed = n
        Else
            Dim combo = DirectCast(Edit, RepositoryItemComboBox)
            Dim cb As New ComboBox With {.Sorted = combo.Sorted, .MaxDropDownItems = combo.DropDownRows}
            ' The list is read from Items each time it drops down.
            AddHandler cb.DropDown, Sub()
                                        Updating = True
                                        Dim t = cb.Text
                                        cb.Items.Clear()
                                        cb.Items.AddRange(combo.Items.ToArray())
                                        cb.Text = t
                                        Updating = False
                                    End Sub
            AddHandler cb.SelectedIndexChanged, Sub() If Not Updating AndAlso cb.SelectedIndex >= 0 Then EditValue = cb.SelectedItem
            Ed = cb
        End If
        Dim p As New Panel
        p.Controls.Add(Lbl)
        p.Controls.Add(Ed)
        Return p
    End Function

    Protected Overrides Sub ShowState()
        MyBase.ShowState()
        If Ctl Is Nothing Then Return
        Lbl.Text = Caption
        Updating = True
        If TypeOf Ed Is NumericUpDown Then
            DirectCast(Ed, NumericUpDown).Value = RepositoryItemSpinEdit.Clamp(Ed, _EditValue)
        Else
            Ed.Text = Convert.ToString(_EditValue)
        End If
        Updating = False
        Tip.SetToolTip(Lbl, Hint)
        Tip.SetToolTip(Ed, Hint)
        Ed.SetBounds(Lbl.PreferredWidth + 3, 0, Width, Ed.Height)
        Ctl.Size = New Size(Ed.Right, Ed.Height)
    End Sub
End Class

Public Class GalleryItemAppearances
    Public ReadOnly Property Normal As New AppearanceObject
End Class

Public Class GalleryAppearances
    Public ReadOnly Property ItemCaptionAppearance As New GalleryItemAppearances
End Class

Public Class RibbonGallery
    Public ReadOnly Property Appearance As New GalleryAppearances
    Public Property AllowHoverImages As Boolean
    Public Property ColumnCount As Integer
    Public Property FixedHoverImageSize As Boolean
    Public Property ImageSize As Size
    Public Property ItemImageLocation As Locations
    Public Property RowCount As Integer
End Class

''' <summary>
''' The skin gallery; the stand-in has no skins, so it only shows its caption.
''' </summary>
Public Class RibbonGalleryBarItem
    Inherits BarItem
    Public ReadOnly Property Gallery As New RibbonGallery
End Class

Public Class RibbonAppearances
    Public ReadOnly Property FormCaption As New AppearanceObject
End Class

Public Class BarProperties
    Public Property AllowLinkLighting As Boolean = True
    Public Property DefaultGlyphSize As Size
    Public Property DefaultLargeGlyphSize As Size
End Class

Public Class RibbonProperties
    Public Property ScaleIcons As Boolean
End Class

Public Class BarAndDockingController
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.ISupportInitialize

    Public ReadOnly Property AppearancesRibbon As New RibbonAppearances
    Public ReadOnly Property PropertiesBar As New BarProperties
    Public ReadOnly Property PropertiesRibbon As New RibbonProperties

    Public Sub New(container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class

End Namespace

Namespace DevExpress.XtraBars.Helpers

Public Class SkinHelper
    ''' <summary>
    ''' There are no skins to offer: the gallery stays as it is.
    ''' </summary>
    Public Shared Sub InitSkinGallery(gallery As RibbonGalleryBarItem, useDefaultCustomSkin As Boolean)
    End Sub
End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

Public Enum RibbonControlStyle
    [Default]
    MacOffice
End Enum

<Flags>
Public Enum RibbonItemStyles
    [Default] = 0
    SmallWithText = 2
    SmallWithoutText = 4
End Enum

''' <summary>
''' A group box that sets its items in columns, top down, as many as its height holds.
''' </summary>
Friend Class RibbonGroupBox
    Inherits GroupBox
    Private ReadOnly Group As RibbonPageGroup

    Public Sub New(group As RibbonPageGroup)
        Me.Group = group
    End Sub

    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        MyBase.OnLayout(e)
        ' Room is left for the page's scroll bar.
        If Parent IsNot Nothing Then Height = Parent.ClientSize.Height - 6 - SystemInformation.HorizontalScrollBarHeight
        Dim top = Font.Height + 2, x = 6, y = top, w = 0
        For Each it In Group.ItemLinks
            Dim c = it.GetControl()
            If y > top AndAlso (y + c.Height > Height - 4 OrElse Group.ItemLinks.GroupStarts.Contains(it)) Then
                x += w + 6
                y = top
                w = 0
            End If
            c.Location = New Point(x, y)
            y += c.Height + 2
            w = Math.Max(w, c.Width)
        Next
        Width = Math.Max(x + w + 6, TextRenderer.MeasureText(Text, Font).Width + 16)
    End Sub
End Class

Public Class RibbonPageGroup
    Inherits System.ComponentModel.Component
    Private _Text As String = ""
    Private Box As GroupBox
    Public ReadOnly Property ItemLinks As New BarItemLinkCollection
    Public Property Name As String = ""
    Public Property ShowCaptionButton As Boolean = True
    ' Visible and Enabled are taken when the ribbon is shown.
    Public Property Visible As Boolean = True
    Public Property Enabled As Boolean = True

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            If Box IsNot Nothing Then Box.Text = value
        End Set
    End Property

    Friend Function MakeBox() As Control
        Box = New RibbonGroupBox(Me) With {.Text = _Text, .Visible = Visible, .Enabled = Enabled}
        For Each it In ItemLinks
            Box.Controls.Add(it.GetControl())
        Next
        Return Box
    End Function
End Class

Public Class RibbonPage
    Inherits System.ComponentModel.Component
    Private _Text As String = ""
    Friend Tab As TabPage
    Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
    Public Property Name As String = ""

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            If Tab IsNot Nothing Then Tab.Text = value
        End Set
    End Property
End Class

''' <summary>
''' The quick access toolbar: it keeps its items (none are shown).
''' </summary>
Public Class RibbonQuickAccessToolbar
    Private ReadOnly Ribbon As RibbonControl
    Public Property ShowCustomizeItem As Boolean = True
    Public ReadOnly Property ItemLinks As New BarItemLinkCollection

    Friend Sub New(ribbon As RibbonControl)
        Me.Ribbon = ribbon
    End Sub

    Public Sub SaveLayoutToXml(path As String)
        Dim d As New Xml.XmlDocument
        Dim root = d.AppendChild(d.CreateElement("Toolbar"))
        For Each it In ItemLinks
            Dim el = d.CreateElement("Item")
            el.SetAttribute("Name", it.Name)
            root.AppendChild(el)
        Next
        d.Save(path)
    End Sub

    Public Sub RestoreLayoutFromXml(path As String)
        Dim d As New Xml.XmlDocument
        d.Load(path)
        ItemLinks.Clear()
        For Each el As Xml.XmlElement In d.DocumentElement.ChildNodes
            Dim it = Ribbon.Items.FirstOrDefault(Function(i) i.Name = el.GetAttribute("Name"))
            If it IsNot Nothing Then ItemLinks.Add(it)
        Next
    End Sub
End Class

''' <summary>
''' The ribbon: a tab for each page, holding a group box for each group with its items.
''' </summary>
Public Class RibbonControl
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize
    Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}

    Public ReadOnly Property Pages As New List(Of RibbonPage)
    Public ReadOnly Property Items As New List(Of BarItem)
    Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
    Public ReadOnly Property PageHeaderItemLinks As New BarItemLinkCollection
    Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
    Public ReadOnly Property Toolbar As RibbonQuickAccessToolbar
    Public Property ApplicationButtonText As String
    Public Property AutoSaveLayoutToXmlPath As String = ""
    Public Property AutoSizeItems As Boolean
    Public Property Controller As BarAndDockingController
    Public Property Images As Object
    Public Property LargeImages As Object
    Public Property MaxItemId As Integer
    Public Property RibbonStyle As RibbonControlStyle
    Public Property ShowApplicationButton As DefaultBoolean
    Public Property ShowExpandCollapseButton As DefaultBoolean
    Public Property ShowFullScreenButton As DefaultBoolean
    Public Property ShowToolbarCustomizeItem As Boolean = True
    Public Property StatusBar As RibbonStatusBar

    Public Sub New()
        Toolbar = New RibbonQuickAccessToolbar(Me)
        Controls.Add(Tabs)
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    ''' <summary>
    ''' The tabs, groups and item controls are made when the ribbon is first shown, and its
    ''' height set to them; a page scrolls sideways where its groups are wider than it.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' As high as the tabs, three rows of items and a scroll bar need.
        Height = Tabs.ItemSize.Height + Font.Height + 3 * 25 + SystemInformation.HorizontalScrollBarHeight + 20
        For Each p In Pages
            p.Tab = New TabPage(p.Text)
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}
            For Each g In p.Groups
                flow.Controls.Add(g.MakeBox())
            Next
            p.Tab.Controls.Add(flow)
            Tabs.TabPages.Add(p.Tab)
        Next
    End Sub

    ''' <summary>
    ''' Writes the selected page.
    ''' </summary>
    Public Sub SaveLayoutToXml(path As String)
        Dim d As New Xml.XmlDocument
        Dim el = d.CreateElement("Ribbon")
        Dim sel = Pages.FirstOrDefault(Function(p) p.Tab IsNot Nothing AndAlso p.Tab Is Tabs.SelectedTab)
        el.SetAttribute("SelectedPage", If(sel Is Nothing, "", sel.Name))
        d.AppendChild(el)
        d.Save(path)
    End Sub

    Public Sub RestoreLayoutFromXml(path As String)
        Dim d As New Xml.XmlDocument
        d.Load(path)
        Dim sel = Pages.FirstOrDefault(Function(p) p.Name = d.DocumentElement.GetAttribute("SelectedPage"))
        If sel IsNot Nothing AndAlso sel.Tab IsNot Nothing Then Tabs.SelectedTab = sel.Tab
    End Sub
End Class

Public Class RibbonStatusBar
    Inherits Control
    Public Property Ribbon As RibbonControl
End Class

''' <summary>
''' A form with its Ribbon docked at the top and its StatusBar at the bottom; the items'
''' shortcuts work from the whole form while no editor has the keyboard.
''' </summary>
Public Class RibbonForm
    Inherits Form
    Public Property AllowFormGlass As DefaultBoolean
    Public ReadOnly Property Appearance As New AppearanceObject
    Public Property Ribbon As RibbonControl
    Public Property StatusBar As RibbonStatusBar

    Protected Overrides Sub OnLoad(e As EventArgs)
        If Ribbon IsNot Nothing Then Ribbon.Dock = DockStyle.Top
        If StatusBar IsNot Nothing Then StatusBar.Dock = DockStyle.Bottom
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Once shown, the form lays out again (Resize), now that scaling has sized its controls.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        OnResize(EventArgs.Empty)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If Ribbon IsNot Nothing AndAlso Not EditorHasFocus() Then
            For Each b In Ribbon.Items.OfType(Of BarButtonItem)()
                If b.Enabled AndAlso b.ItemShortcut IsNot Nothing AndAlso b.ItemShortcut.Key = keyData Then
                    b.PerformClick()
                    Return True
                End If
            Next
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' True while a text box, combo box or spin edit has the keyboard.
    ''' </summary>
    Private Function EditorHasFocus() As Boolean
        Dim c As Control = Me
        Do
            Dim inner = c.Controls.Cast(Of Control)().FirstOrDefault(Function(x) x.ContainsFocus)
            If inner Is Nothing Then Exit Do
            c = inner
        Loop
        Return TypeOf c Is TextBoxBase OrElse TypeOf c Is ComboBox OrElse TypeOf c Is UpDownBase OrElse TypeOf c.Parent Is UpDownBase
    End Function
End Class

End Namespace
