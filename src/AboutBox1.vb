''' <summary>
''' The about box (iAbout_ItemClick shows it through the default instance AboutBox1): title,
''' version, copyright, company and description from the assembly information of the program.
''' Lines whose value is not set are left out.
''' </summary>
Public Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shown without an owner, the box would fall behind the main form at its first click.
        If Me.Owner Is Nothing AndAlso Form.ActiveForm IsNot Nothing AndAlso Form.ActiveForm IsNot Me Then
            Me.Owner = Form.ActiveForm
        End If

        Dim info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        Dim title As String = info.Title
        If title = "" Then title = System.IO.Path.GetFileNameWithoutExtension(info.AssemblyName)
        Me.Text = String.Format("About {0}", title)
        Me.LabelProductName.Text = title
        Me.LabelVersion.Text = String.Format("Version {0}", info.Version.ToString)
        Me.LabelCopyright.Text = info.Copyright
        Me.LabelCompanyName.Text = info.CompanyName
        Me.TextBoxDescription.Text = info.Description

        ' Close up the lines that have no value or only repeat the title or assembly name (the
        ' SDK's default company name is the assembly name).
        Dim y As Integer = Me.LabelVersion.Bottom + 2
        For Each lbl As Label In New Label() {Me.LabelCopyright, Me.LabelCompanyName}
            If lbl.Text = "" OrElse lbl.Text = title OrElse lbl.Text = info.AssemblyName Then
                lbl.Visible = False
            Else
                lbl.Top = y
                y = lbl.Bottom + 2
            End If
        Next
        Dim bottom As Integer = y + 6
        If info.Description = "" Then
            Me.TextBoxDescription.Visible = False
        Else
            Me.TextBoxDescription.Top = bottom
            bottom = Me.TextBoxDescription.Bottom + 12
        End If
        Me.OKButton.Top = bottom
        Me.ClientSize = New Size(Me.ClientSize.Width, Me.OKButton.Bottom + 12)
        Me.ActiveControl = Me.OKButton
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
