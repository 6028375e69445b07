' Holds process-wide state and helpers shared by the forms: a device-address-to-thread map, the
' local IPv4 addresses with their subnet masks, the port and background colour, cached resource
' strings and message-box helpers. The module constructor runs once before first use, fills the
' address table by a WMI query, reads the port from settings and measures the window frame. Port
' keeps a field but its setter also writes settings, while BackColor has no field and goes to
' settings on every get and set.
Option Explicit On
Option Strict On

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Management

Module Common
    Public ReadOnly BorderSize As Size

    Public DeviceIP As Dictionary(Of System.Net.IPAddress, Thread)

    ''' <summary>
    ''' Maps each local IPv4 address to its subnet mask; when two adapters report the same address,
    ''' the first one read is kept.
    ''' </summary>
    Private table_ip As Dictionary(Of IPAddress, IPAddress)

    Private _Port As Integer

    Public ModeStrings() As String

    ''' <summary>
    ''' Returns the dictionary itself, so changes made through it by callers change the module's
    ''' table.
    ''' </summary>
    Public ReadOnly Property LocalIP() As Dictionary(Of IPAddress, IPAddress)
        Get
            Return table_ip
        End Get
    End Property

    Public Property Port() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            _Port = value
            My.Settings.Port = value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return My.Settings.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            My.Settings.BackColor = value
        End Set
    End Property

    Public ReadOnly ErrorTitle As String
    Public ReadOnly ConnectError As String
    Public ReadOnly DeleteTitle As String
    Public ReadOnly Connect As String
    Public ReadOnly Disconnect As String

    Public Const WarnStyle As MsgBoxStyle = MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2

    ''' <summary>
    ''' Sets the module's values once, on first use. WMI is missing under Mono, so LocalIP stays
    ''' empty there.
    ''' </summary>
    Sub New()
        DeviceIP = New Dictionary(Of IPAddress, Thread)
        table_ip = New Dictionary(Of IPAddress, IPAddress)
        Try
            GetAddress()
        Catch ex As NotImplementedException
            My.Common.LogWriteExc(ex)
        End Try
        _Port = My.Settings.Port
        ModeStrings = FenveLia.Products.ZENNETIX.LGConst.ModeStrings
        ' What a sizable window's frame and caption take from its Size.
        BorderSize = New Size(SystemInformation.FrameBorderSize.Width * 2, SystemInformation.FrameBorderSize.Height * 2 + SystemInformation.CaptionHeight)
        ErrorTitle = My.Resources.ErrorTitle
        ConnectError = My.Resources.ConnectErr
        DeleteTitle = My.Resources.DeleteTitle
        Connect = My.Resources.Connect
        Disconnect = My.Resources.Disconnect
    End Sub

    Public Const Timeout As Integer = 1500
    Public Const NetInterval As Integer = 100

    Private Sub GetAddress()
        Dim sSql As String = "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled=TRUE"
        Using searcher As New ManagementObjectSearcher(sSql), colNetCards As ManagementObjectCollection = searcher.Get()
            ' Reused as the TryParse targets for every entry; their starting values never reach
            ' the table, since only successful parses are added.
            Dim UnicastAddr As IPAddress = New IPAddress(0)
            Dim MaskAddr As IPAddress = New IPAddress(0)
            For Each objNetCard As ManagementObject In colNetCards
                Dim AddrList() As String = CType(objNetCard("IPAddress"), String())
                Dim MaskList() As String = CType(objNetCard("IPSubnet"), String())
                ' Masks are matched to addresses by index, so an adapter whose address and mask
                ' arrays differ in length is skipped whole.
                If AddrList.Length > 0 AndAlso AddrList.Length = MaskList.Length Then
                    For index As Integer = 0 To AddrList.Length - 1
                        If Not String.IsNullOrEmpty(AddrList(index)) AndAlso IPAddress.TryParse(AddrList(index), UnicastAddr) AndAlso IPAddress.TryParse(MaskList(index), MaskAddr) Then
                            ' Non-IPv4 entries are dropped; an adapter listing one IPv4 and one
                            ' IPv6 address with their masks adds only the IPv4 pair.
                            If UnicastAddr.AddressFamily = AddressFamily.InterNetwork AndAlso Not table_ip.ContainsKey(UnicastAddr) Then
                                table_ip.Add(UnicastAddr, MaskAddr)
                            End If
                        End If
                    Next
                End If
                ' Each adapter object is released as soon as its values are read.
                objNetCard.Dispose()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' No is the preselected button, so pressing Enter declines.
    ''' </summary>
    Public Function WarningDialog(ByVal Message As String, ByVal Title As String) As DialogResult

        Return System.Windows.Forms.MessageBox.Show(Message, Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

    End Function


    ''' <param name="Message">表示するメッセージ</param>
    ''' <param name="Title">表示するタイトル</param>
    Public Function ErrorDialog(ByVal Message As String, ByVal Title As String) As DialogResult

        Return MessageBox.Show(Message, Title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

    End Function

End Module
