Option Strict On
Imports FenveLia.Products.ZENNETIX.Controls
Imports FenveLia.Products.ZENNETIX
Imports System.Net
Imports System.Net.Sockets

Imports System.Threading

''' <summary>
''' Dialog for choosing a unit by address: the user enters an address, it is checked and pinged,
''' then connected through LgCtrl, and once connected the unit's name and address are exposed
''' through UnitInfo for the caller.
''' </summary>
Public NotInheritable Class UnitDialog
    ''' <summary>
    ''' LG要素を初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UnitDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    '初期化
    btnOK.Enabled = False

    ' IPAddress.None is only a placeholder here, because TryParse overwrites the variable whether
    ' or not parsing succeeds.
    Dim savedaddress As IPAddress = IPAddress.None
    'プロパティからの値を解析してみて
    If IPAddress.TryParse(My.Settings.LastAddress, savedaddress) Then
      ipeAddress.IPAddress = savedaddress
    Else
      ' Used when the saved setting is empty or cannot be parsed, so the field always starts with
      ' some address.
      ipeAddress.IPAddress = IPAddress.Parse("192.168.0.10")
    End If
  End Sub

    ''' <summary>
    ''' 閉じたときに接続を開いていたらとじる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Unitdialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Close is only called on a live connection, so closing an unconnected dialog does nothing to
    ' LgCtrl.
    If Me.LgCtrl.IsConnected Then
      Me.LgCtrl.Close()
    End If
  End Sub

    ''' <summary>
    ''' 接続する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
    'IPアドレスを入力
    '有効アドレスならば
    Dim reply As Boolean = False
    Dim address As IPAddress = ipeAddress.IPAddress
    ' IPAddress.None means no usable entry and IPAddress.Any is ignored silently, so only a
    ' concrete address reaches the checks below.
    If Not address.Equals(IPAddress.None) Then
      If address.Equals(IPAddress.Any) Then
        Exit Sub
      ElseIf Common.DeviceIP.ContainsKey(address) OrElse IPAddress.IsLoopback(address) Then
        MsgBox(My.Resources.IPAlready, , My.Resources.ConnectErr)
        Exit Sub
      ElseIf Common.LocalIP.ContainsKey(address) Then
        MsgBox(My.Resources.IPMine, , My.Resources.ConnectErr)
        Exit Sub
      ElseIf address.Equals(LgCtrl.Address) Then
        Exit Sub
      End If

      ' OK stays disabled until a new connection completes and UpdateStatus refreshes info, so a
      ' previous unit cannot be confirmed meanwhile.
      btnOK.Enabled = False

      'すでにオープンである、自ホストである
      '疎通可能ならば
      Try
        ' If Ping throws InvalidOperationException, reply stays False, so the timeout message
        ' below is shown after the no-network message.
        reply = My.Computer.Network.Ping(address.ToString)
      Catch ex As System.InvalidOperationException
        MsgBox(My.Resources.NoNetwork, , My.Resources.ConnectErr)
        My.Common.LogWriteExc(ex)
      End Try

      If Not reply Then
        MsgBox(My.Resources.TimeOut, , My.Resources.ConnectErr)
        Exit Sub
      End If

      'TCP接続開始
      Try
        ' ConnectAsync returns at once; completion arrives through LgCtrl_Connected and failures
        ' through LgCtrl_ThrewException.
        LgCtrl.ConnectAsync(address, Common.Port)
      Catch ex As SocketException
        My.Common.LogWriteExc(ex)
        MsgBox(ex.Message)
      End Try

    End If

  End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    If Me.LgCtrl.IsConnected Then
      LgCtrl.Close()
    End If
  End Sub

    ''' <summary>
    ''' 接続が完了した場合、クライント名を調査する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LgCtrl_Connected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LgCtrl.Connected
    If LgCtrl.IsConnected Then
      Try
        ' Only ApplicationException is caught and logged here; other exceptions from UpdateStatus
        ' propagate.
        UpdateStatus()
      Catch ex As ApplicationException
        My.Common.LogWriteExc(ex)
      End Try
    End If
  End Sub

    ''' <summary>
    ''' 別スレッドで例外スロー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LgCtrl_ThrewException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs) Handles LgCtrl.ThrewException
  ' Socket failures get the connection-error title and every other exception the general error
  ' title.
  If TypeOf e.Exception Is SocketException Then
            Common.ErrorDialog(e.Exception.Message, Common.ConnectError)
        Else
            Common.ErrorDialog(e.Exception.Message, Common.ErrorTitle)
        End If
    End Sub
#Region "プロパティ"

    ''' <summary>
    ''' 選択されたユニット情報
    ''' </summary>
    ''' <remarks></remarks>
    Private info As UnitInfo
    ''' <summary>
    ''' 選択されたユニット情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property UnitInfo() As UnitInfo
        Get
            ' Stays Nothing until a connection has completed and UpdateStatus has run.
            Return info
        End Get
    End Property
    ''' <summary>
    ''' 情報を更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateStatus()
        ' The call is re-run on the UI thread, because Connected may be raised on another thread;
        ' Exit Sub stops the original call from continuing.
        If InvokeRequired Then Invoke(New MethodInvoker(AddressOf UpdateStatus)) : Exit Sub
        Dim unitname As String

        '現在のステータス返す
        unitname = LgCtrl.GetUnitName
        txtClient.Text = unitname
        ' info is replaced on each completed connection, and OK is enabled only after it is set.
        info = New UnitInfo(unitname, LgCtrl.Address)
        btnOK.Enabled = True
    End Sub

#End Region

End Class

''' <summary>
''' 選択されたユニット
''' </summary>
''' <remarks></remarks>
Friend NotInheritable Class UnitInfo
    Private address As IPAddress = IPAddress.None
    Private name As String = String.Empty
    Public Sub New(ByVal name As String, ByVal address As IPAddress)
        Me.name = name
        Me.address = address
    End Sub
    Public ReadOnly Property UnitName() As String
        Get
            Return name
        End Get
    End Property

    Public ReadOnly Property IPAddress() As IPAddress
        Get
            Return address
        End Get
    End Property
End Class
