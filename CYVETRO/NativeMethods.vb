Imports System.Runtime.InteropServices

''' <summary>
''' Win32 calls the forms make directly.
''' </summary>
Friend NotInheritable Class NativeMethods
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function SendMessage(ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
End Class
