' Shows and edits logo inserter settings for two converter channels, numbered 0 and 1, through a
' controller object that is set before the form opens. On load a polling timer starts, and one
' poll runs at once if a controller exists. Each poll reads every channel's assignment, logo
' position, key level, keyer state and video format, and shows them in two display controls and
' two labels. When a display's assignment or keyer changes, both values are sent back to the
' controller for that channel.
Imports FenveLia

Public NotInheritable Class ControlDialog
    ''' <summary>
    ''' The format code from the device is the index here, so the 32 entries cover codes 0 to 31;
    ''' for example code 3 shows "1080/60i". Inserting or reordering entries changes the text for
    ''' every later code.
    ''' </summary>
    Private conv_fmt() As String = {"Loss", "525/60", "625/50", "1080/60i", "1080/59.94i", "1080/50i", _
        "1080/30PsF", "1080/29.97PsF", "1080/25PsF", "1080/24PsF", "1080/23.98PsF", _
        "1080/60p", "1080/59.94p", "1080/50p", "1080/30p", "1080/29.97p", "1080/25p", _
        "1080/24p", "1080/23.98p", "720/60p", "720/59.94p", "720/50p", "720/30p", _
        "720/29.97p", "720/25p", "720/24p", "720/23.98p", "1035/60i", "1035/59.94i", _
        "Unknown", "By-pass", "Disable"}

    ''' <summary>
    ''' Stays Nothing until the Control property is set.
    ''' </summary>
    Private ctrl As Products.ZENNETIX.Controls.LGCtrl = Nothing
#Region "起動ステータス設定"
    ''' <summary>
    ''' Set this before the dialog is shown so that Load can run the first poll at once.
    ''' </summary>
    Friend Property Control() As Products.ZENNETIX.Controls.LGCtrl
        Get
            Return ctrl
        End Get
        Set(ByVal value As Products.ZENNETIX.Controls.LGCtrl)
            ctrl = value
        End Set
    End Property
#End Region
    Private Sub ControlDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The timer starts even with no controller, but each tick returns early until one is set.
        Me.timPolling.Enabled = True
        If ctrl IsNot Nothing Then
            ' Fills the displays now instead of waiting one full timer interval.
            timPolling_Tick(sender, New EventArgs)
        End If
    End Sub
#Region "OKボタン・キャンセルボタンがクリックされたときの処理"
    ''' <summary>
    ''' The controller is updated as each change is made, so OK and Cancel only set the result and
    ''' close.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region
#Region "ロゴ位置・キーヤ設定"
    ''' <summary>
    ''' An assign change and a keyer change both send the current pair together for inserter 0.
    ''' </summary>
    Private Sub lgDisplay1_InserterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lgDisplay1.AssignChanged, lgDisplay1.KeyerChanged
        ctrl.SetInserter(0, lgDisplay1.Assign, lgDisplay1.Keyer)
    End Sub
    Private Sub lgDisplay2_InserterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lgDisplay2.AssignChanged, lgDisplay2.KeyerChanged
        ctrl.SetInserter(1, lgDisplay2.Assign, lgDisplay2.Keyer)
    End Sub

    Private Sub timPolling_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timPolling.Tick
        ' Nothing is polled until a controller is set.
        If ctrl Is Nothing Then Return
        ' Polling stops while the device is read, so a slow read or the open error box cannot let
        ' another tick start; Finally restarts it after an error too.
        timPolling.Enabled = False
        Try
            Dim assign As Integer
            Dim data As Products.ZENNETIX.LogoData
            Try
                With Me.lgDisplay1
                    ' The assignment is read first because the logo info is looked up by the
                    ' assigned number.
                    assign = ctrl.GetAssign(0)
                    data = ctrl.GetLogoInfo(assign)
                    .Assign = assign
                    .SetPosition(data.Position)
                    .SetKeyLevel(data.KeyLevel)
                End With
                With Me.lgDisplay2
                    assign = ctrl.GetAssign(1)
                    data = ctrl.GetLogoInfo(assign)
                    .Assign = assign
                    .SetPosition(data.Position)
                    .SetKeyLevel(data.KeyLevel)
                End With
                lgDisplay1.Keyer = ctrl.GetKeyerState(0)
                lgDisplay2.Keyer = ctrl.GetKeyerState(1)
                ' The device's format code indexes conv_fmt directly: 0 shows "Loss", 29 to 31 are
                ' the status entries, and a code above 31 throws, which the catch below reports.
                lblFormat1.Text = conv_fmt(ctrl.GetConvFormat(0))
                lblFormat2.Text = conv_fmt(ctrl.GetConvFormat(1))
            Catch ex As Exception
                ' Shown only: an error leaving a timer's handler would end the program.
                MessageBox.Show(ex.Message)
            End Try
        Finally
            timPolling.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Both displays receive the same list.
    ''' </summary>
    Friend Sub SetLogoInfo(ByVal data As SortedList(Of Integer, Products.ZENNETIX.LogoData))
        lgDisplay1.SetLogoInfo(data)
        lgDisplay2.SetLogoInfo(data)
    End Sub
    ''' <summary>
    ''' Only the displays are set here; this method makes no call to the controller.
    ''' </summary>
    Friend Sub SetAssign(ByVal converter1 As Integer, ByVal converter2 As Integer)
        lgDisplay1.Assign = converter1
        lgDisplay2.Assign = converter2
    End Sub
#End Region
End Class
