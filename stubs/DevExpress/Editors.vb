' Stand-in for DevExpress.XtraEditors: a plain label control and the repository items that make
' the in-cell and ribbon editors from System.Windows.Forms controls, so the program runs here.
Imports System.Globalization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

Public Enum LabelAutoSizeMode
    [Default]
    Horizontal
End Enum

Public Enum ImageLocation
    [Default]
    MiddleCenter
End Enum

''' <summary>
''' A label painted with its Appearance (colours, horizontal alignment) and ToolTip as tooltip.
''' </summary>
Public Class LabelControl
    Inherits Control
    Private ReadOnly Tip As New ToolTip With {.ShowAlways = True}
    Private _ToolTip As String = ""

    Public ReadOnly Property Appearance As New AppearanceObject
    Public Property AutoSizeMode As LabelAutoSizeMode
    Public Property BorderStyle As BorderStyles

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        Appearance.Changed = AddressOf Invalidate
    End Sub

    Public Property ToolTip As String
        Get
            Return _ToolTip
        End Get
        Set(value As String)
            _ToolTip = value
            Tip.SetToolTip(Me, value)
        End Set
    End Property

    Public Property ToolTipTitle As String
        Get
            Return Tip.ToolTipTitle
        End Get
        Set(value As String)
            Tip.ToolTipTitle = value
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(If(Appearance.BackColor.IsEmpty, BackColor, Appearance.BackColor))
        Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix
        If Appearance.TextOptions.HAlignment = HorzAlignment.Far Then flags = flags Or TextFormatFlags.Right
        If Appearance.TextOptions.HAlignment = HorzAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
        Dim r As New Rectangle(Padding.Left, 0, Width - Padding.Horizontal, Height)
        TextRenderer.DrawText(e.Graphics, Text, Font, r, If(Appearance.ForeColor.IsEmpty, ForeColor, Appearance.ForeColor), flags)
        If BorderStyle <> BorderStyles.NoBorder Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
    End Sub
End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

Public Enum ButtonPredefines
    Glyph
    Combo
End Enum

Public Enum EditValueChangedFiringMode
    [Default]
    Buffered
End Enum

Public Enum BorderStyles
    [Default]
    NoBorder
    HotFlat
End Enum

Public Enum CheckStyles
    Standard
    UserDefined
End Enum

Public Class ClosedEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' A button of an editor; the stand-in's editors draw their own, so it only keeps its kind.
''' </summary>
Public Class EditorButton
    Public Property Kind As ButtonPredefines

    Public Sub New(kind As ButtonPredefines, ParamArray more As Object())
        Me.Kind = kind
    End Sub
End Class

Public Class ImageComboBoxItem
    Public Property Description As String
    Public Property Value As Object
    Public Property ImageIndex As Integer

    Public Sub New(description As String, value As Object, imageIndex As Integer)
        Me.Description = description
        Me.Value = value
        Me.ImageIndex = imageIndex
    End Sub
End Class

''' <summary>
''' The drop-down button inside the date editor; it takes no focus, so the editor keeps it.
''' </summary>
Friend Class DropButton
    Inherits Control

    Public Sub New()
        SetStyle(ControlStyles.Selectable, False)
        Cursor = Cursors.Default
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ControlPaint.DrawComboButton(e.Graphics, ClientRectangle, ButtonState.Flat)
    End Sub
End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

Public Class MaskProperties
    Public Property EditMask As String = ""
    Public Property IgnoreMaskBlank As Boolean = True
    Public Property ShowPlaceHolders As Boolean = True
End Class

''' <summary>
''' Settings of an editor. CreateEditor makes the control that edits a tree cell's value and
''' EditorValue reads the value back; the base edits text.
''' </summary>
Public Class RepositoryItem
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.ISupportInitialize

    Public Property Name As String = ""
    Public Property AutoHeight As Boolean = True
    Public ReadOnly Property Buttons As New List(Of EditorButton)
    Public ReadOnly Property Mask As New MaskProperties

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    Friend Overridable Function CreateEditor(value As Object) As Control
        Return New TextBox With {.Text = Convert.ToString(value)}
    End Function

    Friend Overridable Function EditorValue(editor As Control) As Object
        Return editor.Text
    End Function
End Class

Public Class RepositoryItemTextEdit
    Inherits RepositoryItem
End Class

''' <summary>
''' Text over several lines: Enter starts a new line, Ctrl+Enter or leaving ends the edit.
''' </summary>
Public Class RepositoryItemMemoExEdit
    Inherits RepositoryItem
    Public Property Images As Object

    Friend Overrides Function CreateEditor(value As Object) As Control
        Return New TextBox With {.Text = Convert.ToString(value), .Multiline = True, .AcceptsReturn = True,
                                 .ScrollBars = ScrollBars.Vertical, .MinimumSize = New Size(220, 90)}
    End Function
End Class

Public Class RepositoryItemCheckEdit
    Inherits RepositoryItem
    Public Property Caption As String = ""
    Public Property CheckStyle As CheckStyles
    Public Property PictureChecked As Image
    Public Property PictureGrayed As Image
    Public Property PictureUnchecked As Image
End Class

''' <summary>
''' A number; in the tree and in the ribbon a NumericUpDown, whose value is a Decimal.
''' </summary>
Public Class RepositoryItemSpinEdit
    Inherits RepositoryItem
    Public Property DisplayFormat As New FormatInfo
    Public Property EditFormat As New FormatInfo
    Public Property EditValueChangedFiringMode As EditValueChangedFiringMode
    Public Property IsFloatValue As Boolean = True
    Public Property MinValue As Decimal
    Public Property MaxValue As Decimal

    ''' <summary>
    ''' Raised when the user changes the value in the ribbon's spin edit.
    ''' </summary>
    Public Event ValueChanged(sender As Object, e As EventArgs)

    Friend Sub RaiseValueChanged()
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
    End Sub

    Friend Overrides Function CreateEditor(value As Object) As Control
        ' MinValue = MaxValue means no limits.
        Dim n As New NumericUpDown With {.DecimalPlaces = If(IsFloatValue, 1, 0), .Minimum = -1000000000D, .Maximum = 1000000000D}
        If MaxValue > MinValue Then
            n.Minimum = MinValue
            n.Maximum = MaxValue
        End If
        n.Value = Clamp(n, value)
        Return n
    End Function

    Friend Shared Function Clamp(n As NumericUpDown, value As Object) As Decimal
        Dim d As Decimal = If(IsNumeric(value), CDec(value), 0D)
        Return Math.Min(Math.Max(d, n.Minimum), n.Maximum)
    End Function

    Friend Overrides Function EditorValue(editor As Control) As Object
        ' Typed text that has not been validated yet counts too.
        Dim n = DirectCast(editor, NumericUpDown)
        Return If(IsNumeric(n.Text), Clamp(n, n.Text), n.Value)
    End Function
End Class

''' <summary>
''' A date and time typed as dd.MM.yyyy HH:mm or picked from a calendar that drops down from
''' the button; closing the calendar raises Closed.
''' </summary>
Public Class RepositoryItemDateEdit
    Inherits RepositoryItem
    Private Const Fmt As String = "dd.MM.yyyy HH:mm"
    Public Property CalendarTimeEditing As DefaultBoolean
    Public ReadOnly Property CalendarTimeProperties As New RepositoryItemTextEdit
    Public Property ShowWeekNumbers As Boolean

    Public Event Closed(sender As Object, e As ClosedEventArgs)

    Friend Overrides Function CreateEditor(value As Object) As Control
        Dim tb As New TextBox With {.MinimumSize = New Size(130, 0)}
        If TypeOf value Is Date Then tb.Text = CDate(value).ToString(Fmt, CultureInfo.InvariantCulture) Else tb.Text = Convert.ToString(value)
        Dim b As New DropButton With {.Dock = DockStyle.Right, .Width = 16}
        AddHandler b.MouseDown, Sub() ShowCalendar(tb)
        tb.Controls.Add(b)
        Return tb
    End Function

    ''' <summary>
    ''' The calendar drops down below the editor. When it closes, Closed is raised and the
    ''' keyboard goes back to the tree, which ends the edit with the picked date.
    ''' </summary>
    Private Sub ShowCalendar(tb As TextBox)
        Dim cal As New MonthCalendar With {.MaxSelectionCount = 1, .ShowWeekNumbers = ShowWeekNumbers}
        Dim d As Date = Now
        Try
            Dim v = EditorValue(tb)
            If v IsNot Nothing Then d = v
        Catch
        End Try
        cal.SetDate(d)
        Dim dd As New ToolStripDropDown With {.Padding = Padding.Empty}
        dd.Items.Add(New ToolStripControlHost(cal) With {.Margin = Padding.Empty, .Padding = Padding.Empty})
        ' The picked day keeps the time of day that was there.
        AddHandler cal.DateSelected, Sub(s, e)
                                         tb.Text = (e.Start.Date + d.TimeOfDay).ToString(Fmt, CultureInfo.InvariantCulture)
                                         dd.Close()
                                     End Sub
        AddHandler dd.Closed, Sub(s, e)
                                  RaiseEvent Closed(Me, New ClosedEventArgs)
                                  If tb.Parent IsNot Nothing Then tb.Parent.Focus()
                              End Sub
        dd.Show(tb, New Point(0, tb.Height))
    End Sub

    ''' <summary>
    ''' Empty text is no date; text that is no date throws, which cancels the edit.
    ''' </summary>
    Friend Overrides Function EditorValue(editor As Control) As Object
        Dim t = editor.Text.Trim
        If t = "" Then Return Nothing
        Dim d As Date
        If Date.TryParseExact(t, {Fmt, "d.M.yyyy H:mm", "d.M.yy H:mm", "d.M.yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return CDate(t)
    End Function
End Class

''' <summary>
''' A list of items: the tree shows and offers their Description and stores their Value.
''' </summary>
Public Class RepositoryItemImageComboBox
    Inherits RepositoryItem
    Public Property ImmediatePopup As Boolean
    Public ReadOnly Property Items As New List(Of ImageComboBoxItem)
    Public Property SmallImages As Object

    Friend Overrides Function CreateEditor(value As Object) As Control
        Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        For Each it In Items
            cb.Items.Add(it.Description)
            If Object.Equals(it.Value, value) Then cb.SelectedIndex = cb.Items.Count - 1
        Next
        Return cb
    End Function

    Friend Overrides Function EditorValue(editor As Control) As Object
        Return Items(DirectCast(editor, ComboBox).SelectedIndex).Value
    End Function

    Friend Function DisplayText(value As Object) As String
        For Each it In Items
            If Object.Equals(it.Value, value) Then Return it.Description
        Next
        Return Convert.ToString(value)
    End Function
End Class

''' <summary>
''' A text box with a list (in the ribbon); Items are read each time the list drops down.
''' </summary>
Public Class RepositoryItemComboBox
    Inherits RepositoryItem
    Public Property DropDownRows As Integer = 7
    Public Property Sorted As Boolean
    Public ReadOnly Property Items As New List(Of Object)
End Class

End Namespace
