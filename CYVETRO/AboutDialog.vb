''' <summary>
''' Fills the about box from the assembly's metadata when it loads, closes with an OK result, and
''' starts the homepage link label's text as a process, logging rather than raising any launch
''' failure.
''' </summary>
Public Class AboutDialog
    Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        Me.lblVersion.Text = My.Resources.LabelVersion + info.Version.ToString(3)
        Me.lblProduct.Text = info.ProductName
        Me.lblCopyright.Text = info.Copyright
        Me.lblCompany.Text = info.CompanyName
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lblHomepage_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHomepage.LinkClicked
        Me.lblHomepage.Visible = True
        Try
            System.Diagnostics.Process.Start(Me.lblHomepage.Text)
        Catch ex As Exception
            My.Common.LogWriteExc(ex)
        End Try
    End Sub
End Class
