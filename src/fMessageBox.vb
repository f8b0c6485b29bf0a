''' <summary>
''' The dialog behind MessageBoxEx.Show: a title, a bold message, a second message below it, the
''' system icon for a MessageBoxIcon at the left, the buttons of a MessageBoxButtons value and,
''' when ShowCheckBox is set, the check box chkDontShowAgain with ChkBoxText. ShowDialog returns
''' the DialogResult of the pressed button.
''' </summary>
Public Class fMessageBox

    Private _Buttons As MessageBoxButtons = MessageBoxButtons.OK
    Private _Icon As MessageBoxIcon = MessageBoxIcon.None
    Private _DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
    Private _ShowCheckBox As Boolean = False

    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    Public Property Message2() As String
        Get
            Return lblMessage2.Text
        End Get
        Set(ByVal value As String)
            lblMessage2.Text = value
        End Set
    End Property

    Public Property Buttons() As MessageBoxButtons
        Get
            Return _Buttons
        End Get
        Set(ByVal value As MessageBoxButtons)
            _Buttons = value
        End Set
    End Property

    ''' <summary>The message icon; it hides Form.Icon, the dialog shows no title bar icon.</summary>
    Public Shadows Property Icon() As MessageBoxIcon
        Get
            Return _Icon
        End Get
        Set(ByVal value As MessageBoxIcon)
            _Icon = value
            If picIcon.Image IsNot Nothing Then picIcon.Image.Dispose()
            picIcon.Image = IconImage(value)
        End Set
    End Property

    Public Property DefaultButton() As MessageBoxDefaultButton
        Get
            Return _DefaultButton
        End Get
        Set(ByVal value As MessageBoxDefaultButton)
            _DefaultButton = value
        End Set
    End Property

    Public Property ChkBoxText() As String
        Get
            Return chkDontShowAgain.Text
        End Get
        Set(ByVal value As String)
            chkDontShowAgain.Text = value
        End Set
    End Property

    Public Property ShowCheckBox() As Boolean
        Get
            Return _ShowCheckBox
        End Get
        Set(ByVal value As Boolean)
            _ShowCheckBox = value
        End Set
    End Property

    Private Shared Function IconImage(ByVal pIcon As MessageBoxIcon) As Image
        ' Hand and Stop share the value of Error, Exclamation that of Warning, Asterisk that of
        ' Information.
        Select Case pIcon
            Case MessageBoxIcon.Error, MessageBoxIcon.Hand, MessageBoxIcon.Stop
                Return SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Warning, MessageBoxIcon.Exclamation
                Return SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information, MessageBoxIcon.Asterisk
                Return SystemIcons.Information.ToBitmap()
            Case MessageBoxIcon.Question
                Return SystemIcons.Question.ToBitmap()
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>The buttons of the Buttons value, from left to right.</summary>
    Private Function ButtonList() As Button()
        Select Case _Buttons
            Case MessageBoxButtons.OKCancel
                Return New Button() {btnOK, btnCancel}
            Case MessageBoxButtons.YesNo
                Return New Button() {btnYes, btnNo}
            Case MessageBoxButtons.YesNoCancel
                Return New Button() {btnYes, btnNo, btnCancel}
            Case MessageBoxButtons.RetryCancel
                Return New Button() {btnRetry, btnCancel}
            Case MessageBoxButtons.AbortRetryIgnore
                Return New Button() {btnAbort, btnRetry, btnIgnore}
            Case Else
                Return New Button() {btnOK}
        End Select
    End Function

    Private Sub fMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const Edge As Integer = 12
        Const Gap As Integer = 8

        ' Icon at the left, the texts to the right of it, one below the other; each label sizes
        ' itself to its text, wrapped at its MaximumSize width.
        Dim hasIcon As Boolean = picIcon.Image IsNot Nothing
        picIcon.Visible = hasIcon
        Dim textLeft As Integer = Edge
        If hasIcon Then textLeft = picIcon.Right + Edge

        Dim y As Integer = Edge
        Dim contentRight As Integer = textLeft
        Dim items As New List(Of Control)
        If lblMessage.Text <> "" Then items.Add(lblMessage) Else lblMessage.Visible = False
        If lblMessage2.Text <> "" Then items.Add(lblMessage2) Else lblMessage2.Visible = False
        chkDontShowAgain.Visible = _ShowCheckBox
        If _ShowCheckBox Then items.Add(chkDontShowAgain)
        For Each c As Control In items
            If c Is chkDontShowAgain Then y += Gap
            c.Location = New Point(textLeft, y)
            If TypeOf c Is Label Then
                c.Size = LabelSize(CType(c, Label))
            Else
                c.Size = c.PreferredSize
            End If
            y = c.Bottom + Gap
            contentRight = Math.Max(contentRight, c.Right)
        Next
        Dim contentBottom As Integer = y - Gap
        If hasIcon Then contentBottom = Math.Max(contentBottom, picIcon.Bottom)

        ' The buttons in one row at the bottom right, captioned in the host's language.
        Dim list As Button() = ButtonList()
        For Each b In list
            b.Text = fTrans(b.Text)
        Next
        Dim rowWidth As Integer = list.Length * btnOK.Width + (list.Length - 1) * Gap
        Dim w As Integer = Math.Max(Math.Max(contentRight + Edge, rowWidth + 2 * Edge), 260)
        Dim buttonTop As Integer = contentBottom + 2 * Edge
        Dim x As Integer = w - Edge - rowWidth
        For i As Integer = 0 To list.Length - 1
            list(i).Location = New Point(x, buttonTop)
            list(i).TabIndex = 4 + i
            list(i).Visible = True
            x += list(i).Width + Gap
        Next
        Me.ClientSize = New Size(w, buttonTop + btnOK.Height + Edge)

        ' Default button: Enter presses it and it has the focus.
        Dim idx As Integer = 0
        If _DefaultButton = MessageBoxDefaultButton.Button2 Then idx = 1
        If _DefaultButton = MessageBoxDefaultButton.Button3 Then idx = 2
        If idx >= list.Length Then idx = 0
        Me.AcceptButton = list(idx)
        Me.ActiveControl = list(idx)

        ' Escape: Cancel where there is one, OK where OK is the only button.
        If Array.IndexOf(list, btnCancel) >= 0 Then
            Me.CancelButton = btnCancel
        ElseIf _Buttons = MessageBoxButtons.OK Then
            Me.CancelButton = btnOK
        End If
    End Sub

    ''' <summary>
    ''' The size of a label's text wrapped at its MaximumSize width. Windows sizes an AutoSize
    ''' label so by itself; Mono keeps it on one line, so the size is measured here and the label
    ''' made fixed-size.
    ''' </summary>
    Private Shared Function LabelSize(ByVal lbl As Label) As Size
        Dim maxWidth As Integer = lbl.MaximumSize.Width
        If maxWidth <= 0 Then maxWidth = 420
        Dim sz As Size = TextRenderer.MeasureText(lbl.Text, lbl.Font, New Size(maxWidth, Integer.MaxValue), _
                                                  TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix)
        lbl.AutoSize = False
        Return New Size(Math.Min(sz.Width + lbl.Padding.Horizontal + 4, maxWidth), sz.Height + lbl.Padding.Vertical + 2)
    End Function

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The X (or Alt+F4) closes with Cancel; with OK as the only button it closes with OK.
        If Me.DialogResult = DialogResult.None Then Me.DialogResult = DialogResult.Cancel
        If _Buttons = MessageBoxButtons.OK AndAlso Me.DialogResult = DialogResult.Cancel Then
            Me.DialogResult = DialogResult.OK
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
