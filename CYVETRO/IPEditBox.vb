Imports System.Net
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Turns the UserControl window into the native SysIPAddress32 control by swapping the class name
''' in CreateParams.
''' </summary>
<Obsolete()> _
Public Class IPEditBox

    '  Define Common Constants
    Private Const WM_USER As Integer = &H400
    Private Const IPM_CLEARADDRESS As Integer = WM_USER + 100   'Clear all 4 fields of the IP Address control.
    Private Const IPM_SETADDRESS As Integer = WM_USER + 101     'Sets the current value of the IP Address control.
    Private Const IPM_GETADDRESS As Integer = WM_USER + 102     'Retrieves the current value of the IP Address control.
    Private Const IPM_SETRANGE As Integer = WM_USER + 103       'Sets a range at a specified 1 field of the IP Address control.
    Private Const IPM_SETFOCUS As Integer = WM_USER + 104       'Puts the focus on a specific field of the control.
    Private Const IPM_ISBLANK As Integer = WM_USER + 105        'Checks to see if all fields of the control are blank (no values).
    Private Const IPN_FIELDCHANGED As Integer = -860            'Send to parent by IP address control when field value is changed. 

    ''' <summary>
    ''' These layouts must match the native structures field for field, because notifications are
    ''' read from lParam as NMIPADDRESS.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure INITCOMMONCONTROLSEX_
        Dim dwSize As Integer
        Dim dwICC As UInteger
    End Structure
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure NMHDR
        Public hWndFrom As IntPtr
        Public idFrom As UIntPtr
        Public uCode As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure NMIPADDRESS
        Public nmh As NMHDR

        '  These names are not defined in MSDN, but they are obvious
        Public Field As Integer
        Public Value As Integer
    End Structure

    <System.Runtime.InteropServices.DllImport("comctl32.dll")> _
    Private Shared Function InitCommonControlsEx(ByRef icc As INITCOMMONCONTROLSEX_) As Boolean
    End Function

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        addr = New IPAddress(0)

    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        ' Without the native class the address is typed into a text box on the base window.
        If Not initialized AndAlso box Is Nothing Then
            box = New TextBox()
            box.Dock = DockStyle.Fill
            Controls.Add(box)
        End If
        MyBase.OnHandleCreated(e)
    End Sub

    ''' <summary>
    ''' Current IP Address Value
    ''' </summary>
    Private addr As IPAddress
    Private initialized As Boolean = False
    Private box As TextBox
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base window answers the IPM_ messages from what is typed into its text box.
        If box IsNot Nothing Then
            Dim typed As System.Net.IPAddress = Nothing
            Select Case m.Msg
                Case IPM_GETADDRESS
                    If Not System.Net.IPAddress.TryParse(box.Text.Trim(), typed) OrElse typed.AddressFamily <> Sockets.AddressFamily.InterNetwork Then typed = New IPAddress(0)
                    Marshal.WriteInt32(m.LParam, MAKEIPADDRESS(typed.GetAddressBytes()).ToInt32())
                    Return
                Case IPM_SETADDRESS
                    box.Text = New IPAddress(BitConverter.GetBytes(System.Net.IPAddress.HostToNetworkOrder(m.LParam.ToInt32()))).ToString()
                    Return
                Case IPM_CLEARADDRESS
                    box.Text = ""
                    Return
                Case IPM_ISBLANK
                    m.Result = New IntPtr(If(box.Text.Trim() = "", 1, 0))
                    Return
            End Select
        End If
        ' Field changes come back from the parent as a reflected notify. addr is patched one byte
        ' at a time, where Field is the octet index 0 to 3.
        If m.Msg = &H204E Then 'OCM_NOTIFY
            Dim nm As NMIPADDRESS = CType(Marshal.PtrToStructure(m.LParam, GetType(NMIPADDRESS)), NMIPADDRESS)
            If nm.nmh.uCode = IPN_FIELDCHANGED Then
                Dim b() As Byte = addr.GetAddressBytes()
                If b(nm.Field) <> nm.Value Then
                    b(nm.Field) = CByte(nm.Value And 255)
                    addr = New IPAddress(b)
                End If
            End If
        End If
        MyBase.WndProc(m)
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' InitCommonControlsEx registers the IP address class. It is retried on each call
            ' until it succeeds; while it fails, the base window class is used.
            If Not initialized Then
                Dim icc As INITCOMMONCONTROLSEX_ = Nothing
                icc.dwICC = &H800   'ICC_INTERNET_CLASSES
                ' dwSize must hold the structure's own size, or the call fails.
                icc.dwSize = Marshal.SizeOf(icc)
                Try
                    initialized = InitCommonControlsEx(icc)
                Catch ex As DllNotFoundException
                End Try
            End If

            If initialized Then
                Dim cp As CreateParams = MyBase.CreateParams
                cp.ClassName = "SysIPAddress32"
                cp.Width = Width
                cp.Height = Height
                Return cp
            Else
                Return MyBase.CreateParams
            End If
        End Get
    End Property
    <Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            ' A blank control gives an empty string, not 0.0.0.0. A control with no window yet is
            ' blank (and the base CreateParams reads Text while the window is being made).
            If Not IsHandleCreated OrElse IsBlank Then Return "" Else Return IPAddress.ToString()
        End Get
        Set(ByVal value As String)
            Dim Ip As New IPAddress(0)
            If System.Net.IPAddress.TryParse(value, Ip) Then
                If Ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    IPAddress = Ip
                End If
            Else
                If value = "" Then
                    Clear()
                Else
                    IPAddress = System.Net.IPAddress.None
                End If
            End If
        End Set
    End Property
    Private Function MAKEIPADDRESS(ByVal b0 As Byte, ByVal b1 As Byte, ByVal b2 As Byte, ByVal b3 As Byte) As IntPtr
        Dim bytes(3) As Byte
        bytes(0) = b0
        bytes(1) = b1
        bytes(2) = b2
        bytes(3) = b3
        Return MAKEIPADDRESS(bytes)
    End Function
    Private Function MAKEIPADDRESS(ByVal b() As Byte) As IntPtr
        ' The native control wants the first octet in the high byte. For example, bytes 192, 168,
        ' 1, 2 read little-endian and reversed give &HC0A80102.
        Dim n As Int32 = System.Net.IPAddress.HostToNetworkOrder(BitConverter.ToInt32(b, 0))
        Return New IntPtr(n)
    End Function
    <Browsable(False)> _
    Public Property IPAddress() As System.Net.IPAddress
        Get
            Dim v As Integer
            Dim m As Message

            Dim retval As IntPtr
            ' The control writes the packed address into the buffer at lParam; it is read back
            ' before the buffer is freed.
            retval = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Integer)))
            ' Going through Me.Handle creates the window if it does not exist yet.
            m = Message.Create(Me.Handle, IPM_GETADDRESS, IntPtr.Zero, retval)
            Me.WndProc(m)
            v = m.GetLParam(GetType(Integer))
            Marshal.FreeHGlobal(retval)

            ' Reverses the packing so the bytes come out in octet order; for example, &HC0A80102
            ' becomes 192.168.1.2.
            v = System.Net.IPAddress.HostToNetworkOrder(v)

            Return New System.Net.IPAddress(BitConverter.GetBytes(v))

        End Get
        Set(ByVal Value As System.Net.IPAddress)
            Dim v As Int32 = BitConverter.ToInt32(Value.GetAddressBytes(), 0)
            v = System.Net.IPAddress.HostToNetworkOrder(v)

            Dim m As Message
            m = Message.Create(Me.Handle, IPM_SETADDRESS, IntPtr.Zero, New IntPtr(v))
            Me.WndProc(m)
        End Set
    End Property
    <Browsable(True)> _
    Public ReadOnly Property IsBlank() As Boolean
        Get
            Dim m As Message
            m = Message.Create(Me.Handle, IPM_ISBLANK, IntPtr.Zero, IntPtr.Zero)
            Me.WndProc(m)
            ' Nonzero means every field is empty.
            Return m.Result <> IntPtr.Zero
        End Get
    End Property
    ''' <summary>
    ''' Specifies the range of accepted values for a given field.
    ''' </summary>
    ''' <param name="Field">Indicates the field for which the accepted range of values is set. This member must be 0, 1, 2, or 3. 0 corresponds to the first field of the control.</param>
    ''' <value>Specifies the lower limit of the accepted range of values for the field. This member must be between 0 and 255.</value>
    ''' <remarks>
    ''' IPM_SETRANGE 
    ''' This message first appeared on Windows XP or WinSrver2003.
    ''' </remarks>
    Public WriteOnly Property Range(ByVal Field As Integer) As UInt16
        Set(ByVal Value As UInt16)
            ' In lParam, the low byte is the lower limit and the next byte is the upper limit; for
            ' example, 1 to 254 is &HFE01.
            Dim m As Message = Message.Create(Me.Handle, IPM_SETRANGE, New IntPtr(Field), New IntPtr(Value))
            Me.WndProc(m)
        End Set
    End Property
    Public Sub Clear()
        Dim m As Message = Message.Create(Me.Handle, IPM_CLEARADDRESS, IntPtr.Zero, IntPtr.Zero)
        Me.WndProc(m)
    End Sub
    Public Sub SetFocus(ByVal Field As Integer)

    End Sub
End Class
