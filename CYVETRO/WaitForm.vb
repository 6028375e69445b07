''' <summary>
''' Shows a message label, and once loaded, a timer repeatedly repaints the form so it keeps
''' displaying while other work runs.
''' </summary>
Public Class WaitForm

Private Sub WaitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.timRefresh.Enabled = True
  End Sub
  Public Property Message() As String
    Get
      Return lblMsg.Text
    End Get
    Set(ByVal value As String)
      lblMsg.Text = value
    End Set
  End Property
  Private Sub timRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timRefresh.Tick
    Me.Refresh()
  End Sub
End Class
