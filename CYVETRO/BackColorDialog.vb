' Lets the user pick a background colour and keeps the colour dialog's custom palette between
' uses, both stored in application settings. On load the preview label and dialog are seeded from
' settings, double-clicking the label updates the preview, and only OK writes the colour and
' palette back, so Cancel leaves settings unchanged.
Option Explicit On
Option Strict On

Public Class BackColorDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        My.Settings.BackColor = lblBkColor.BackColor
        My.Settings.Pallet = Me.dlgColor.CustomColors

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BackColorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Pallet As Integer() = My.Settings.Pallet
        dlgColor.Color = My.Settings.BackColor
        lblBkColor.BackColor = dlgColor.Color

        ' A missing or empty stored palette is skipped so the dialog keeps its default custom
        ' colours.
        If Not Pallet Is Nothing AndAlso 0 < Pallet.Length Then
            dlgColor.CustomColors = Pallet
        End If
    End Sub

    Private Sub lblBkColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBkColor.DoubleClick
        Try
            If Me.dlgColor.ShowDialog = Windows.Forms.DialogResult.OK Then
                lblBkColor.BackColor = dlgColor.Color
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
