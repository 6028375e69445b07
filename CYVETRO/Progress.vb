''' <summary>
''' Wraps a progress bar and a message label. Value and Max are passed straight through to the bar,
''' and Message is passed through to the label's text, so callers never touch the inner controls.
''' </summary>
Public Class Progress

    Public Property Value() As Integer
        Get
            Return prgComplete.Value
        End Get
        Set(ByVal value As Integer)
            prgComplete.Value = value
        End Set
    End Property
    Public Property Max() As Integer
        Get
            Return prgComplete.Maximum
        End Get
        Set(ByVal value As Integer)
            prgComplete.Maximum = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return lblMsg.Text
        End Get
        Set(ByVal value As String)
            lblMsg.Text = value
        End Set
    End Property

End Class
