''' <summary>
''' Limits a text box to letters, digits, control keys and the punctuation in actChars. A typed key
''' outside that set is dropped in OnKeyPress. A paste is caught in WndProc instead: every clipboard
''' character not in actChars becomes a space, trailing spaces are trimmed, and the result is cut to
''' MaxLength. That result then replaces the whole text rather than being inserted at the caret, so
''' a typed non-ASCII letter is kept but a pasted one becomes a space.
''' </summary>
Public Class lgTextBox
    Const WM_PASTE As Integer = &H302
    Const actChars As String = " !""%&'()*+,.-/;:<=>?0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (Not Char.IsLetterOrDigit(e.KeyChar) And (Not Char.IsControl(e.KeyChar))) Then
            If Not (actChars.IndexOf(e.KeyChar) >= 0) Then
                e.Handled = True
            End If
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_PASTE Then
            Dim iData As IDataObject = Clipboard.GetDataObject()
            If iData.GetDataPresent(DataFormats.Text) Then
                Dim Str As String = CStr(iData.GetData(DataFormats.Text))
                Dim c As Char
                For i As Integer = 0 To Str.Length - 1
                    c = CChar(Str.Substring(i, 1))
                    If actChars.IndexOf(c) < 0 Then Str = Str.Replace(c, " "c)
                Next
                ' Remove whitespaces from End of String and truncate to maxlength
                Dim trimmed As String = Str.TrimEnd
                Me.Text = trimmed.Substring(0, Math.Min(Me.MaxLength, trimmed.Length))
                Return
            End If
        End If
        MyBase.WndProc(m)
    End Sub

End Class
