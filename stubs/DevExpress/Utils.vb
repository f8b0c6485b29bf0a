' Stand-in for DevExpress.Utils and DevExpress.LookAndFeel: plain appearance, format, image and
' tooltip holders built on System.Windows.Forms, so the program runs here.

Namespace DevExpress.Utils

Public Enum DefaultBoolean
    [Default]
    [True]
    [False]
End Enum

Public Enum HorzAlignment
    [Default]
    Near
    Center
    Far
End Enum

Public Enum WordWrap
    [Default]
    NoWrap
End Enum

Public Enum FormatType
    None
    Numeric
    DateTime
End Enum

Public Enum Locations
    [Default]
    Left
End Enum

Public Class AppearanceOptions
    Public Property UseFont As Boolean
    Public Property UseImage As Boolean
    Public Property UseTextOptions As Boolean
    Public Property UseBackColor As Boolean
    Public Property UseForeColor As Boolean
End Class

Public Class TextOptions
    Public Property HAlignment As HorzAlignment
    Public Property WordWrap As WordWrap
End Class

''' <summary>
''' Colours, font and text options of a piece of a control. Empty colours mean the normal ones;
''' the font is never Nothing.
''' </summary>
Public Class AppearanceObject
    Private _BackColor, _ForeColor As Color
    ' The control that paints with this appearance repaints when a colour changes.
    Friend Changed As Action

    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Changed?.Invoke()
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
            Changed?.Invoke()
        End Set
    End Property

    Public Property Font As Font = Control.DefaultFont
    Public Property Image As Image
    Public ReadOnly Property Options As New AppearanceOptions
    Public ReadOnly Property TextOptions As New TextOptions
End Class

Public Class SerializableAppearanceObject
    Inherits AppearanceObject
End Class

Public Class FormatInfo
    Public Property FormatType As FormatType
    Public Property FormatString As String = ""
End Class

Public Class KeyShortcut
    Public Property Key As Keys

    Public Sub New(key As Keys)
        Me.Key = key
    End Sub
End Class

''' <summary>
''' The serialized images of an ImageCollection; the program's resources carry none.
''' </summary>
Public Class ImageCollectionStreamer
End Class

''' <summary>
''' The images of an ImageCollection; SetKeyName grows the list with blank transparent
''' placeholders of the collection's ImageSize.
''' </summary>
Public Class ImageCollectionImages
    Inherits List(Of Image)
    Private ReadOnly Owner As ImageCollection

    Friend Sub New(owner As ImageCollection)
        Me.Owner = owner
    End Sub

    Public Sub SetKeyName(index As Integer, name As String)
        While Count <= index
            Add(New Bitmap(Owner.ImageSize.Width, Owner.ImageSize.Height))
        End While
    End Sub
End Class

Public Class ImageCollection
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.ISupportInitialize

    Public ReadOnly Property Images As ImageCollectionImages
    Public Property ImageSize As New Size(16, 16)
    Private _ImageStream As ImageCollectionStreamer

    Public Sub New()
        Images = New ImageCollectionImages(Me)
    End Sub

    Public Sub New(container As System.ComponentModel.IContainer)
        Me.New()
        container.Add(Me)
    End Sub

    ''' <summary>
    ''' Nothing (the program has no art) leaves the collection without images.
    ''' </summary>
    Public Property ImageStream As ImageCollectionStreamer
        Get
            Return _ImageStream
        End Get
        Set(value As ImageCollectionStreamer)
            _ImageStream = value
            Images.Clear()
        End Set
    End Property

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    ''' <summary>
    ''' The image at index in an image list given as Object (an ImageCollection), or Nothing.
    ''' </summary>
    Friend Shared Function ImageAt(list As Object, index As Integer) As Image
        Dim ic = TryCast(list, ImageCollection)
        If ic Is Nothing OrElse index < 0 OrElse index >= ic.Images.Count Then Return Nothing
        Return ic.Images(index)
    End Function
End Class

Public Class ToolTipControlInfo
    Public Property [Object] As Object
    Public Property Text As String

    Public Sub New(obj As Object, text As String)
        Me.Object = obj
        Me.Text = text
    End Sub
End Class

Public Class ToolTipControllerGetActiveObjectInfoEventArgs
    Inherits EventArgs
    Public Property SelectedControl As Control
    Public Property ControlMousePosition As Point
    Public Property Info As ToolTipControlInfo
End Class

''' <summary>
''' Shows a hint at the mouse over the control under the mouse.
''' </summary>
Public Class ToolTipController
    Inherits System.ComponentModel.Component
    Private ReadOnly Tip As New ToolTip With {.ShowAlways = True}
    Private ShownOn As Control
    Private ShownText As String

    Public Property AutoPopDelay As Integer = 5000
    Public Property ReshowDelay As Integer = 100

    Public Sub New()
    End Sub

    Public Sub New(container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub

    Public Sub ShowHint(info As ToolTipControlInfo)
        Dim c As Control = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Bounds.Contains(Control.MousePosition) Then c = f
        Next
        If c Is Nothing Then Return
        ' Down to the innermost control under the mouse.
        Do
            Dim child = c.GetChildAtPoint(c.PointToClient(Control.MousePosition))
            If child Is Nothing Then Exit Do
            c = child
        Loop
        If c Is ShownOn AndAlso info.Text = ShownText Then Return
        HideHint()
        Dim p = c.PointToClient(Control.MousePosition)
        Tip.Show(info.Text, c, p.X + 12, p.Y + 18, AutoPopDelay)
        ShownOn = c
        ShownText = info.Text
    End Sub

    Public Sub HideHint()
        If ShownOn IsNot Nothing Then Tip.Hide(ShownOn)
        ShownOn = Nothing
        ShownText = Nothing
    End Sub
End Class

End Namespace

Namespace DevExpress.LookAndFeel

''' <summary>
''' The skin only keeps its name here.
''' </summary>
Public Class UserLookAndFeel
    Public Shared ReadOnly Property [Default] As New UserLookAndFeel
    Public Property SkinName As String = ""

    Public Sub SetSkinStyle(skinName As String)
        Me.SkinName = skinName
    End Sub
End Class

End Namespace
