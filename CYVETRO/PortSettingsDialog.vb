Option Explicit On
Option Strict On

Public Class PortSettingsDialog

    Private Sub PortSettingsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        nudPort.Value = Common.Port
    End Sub

    ''' <summary>
    ''' The port is saved only on OK; the next connection to a unit uses it.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Common.Port = Convert.ToInt32(nudPort.Value)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
