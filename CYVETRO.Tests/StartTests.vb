Imports System.Net
Imports FenveLia.Products.ZENNETIX

''' <summary>
''' The program's start: the address box, the saved unit rows and Device > Add.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub TheAddressBoxAnswersFromWhatIsTyped()
        Ui.Run(Sub()
                   Using f As New Form, box As New IPEditBox
                       f.Controls.Add(box)
                       f.Show()
                       ' The box is driven through its one inner TextBox, as typing would drive
                       ' it.
                       Dim typed = box.Controls.OfType(Of TextBox)().Single()
                       Assert.True(box.IsBlank)
                       Assert.Equal("", box.Text)
                       ' Setting the inner text is enough for both IPAddress and Text to follow
                       ' it.
                       typed.Text = "10.231.1.2"
                       Assert.Equal(IPAddress.Parse("10.231.1.2"), box.IPAddress)
                       Assert.Equal("10.231.1.2", box.Text)
                       ' Setting IPAddress works the other way, writing the address into the inner
                       ' text.
                       box.IPAddress = IPAddress.Parse("10.231.2.3")
                       Assert.Equal("10.231.2.3", typed.Text)
                       box.Clear()
                       Assert.True(box.IsBlank)
                       typed.Text = "no address"
                       ' Text that is not an address gives IPAddress.Any rather than Nothing.
                       Assert.Equal(IPAddress.Any, box.IPAddress)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub MainFormListsTheSavedUnitsAndSkipsARowWithoutAt()
        Ui.Run(Sub()
                   ' The middle entry has no @ and is skipped. The others split into an address
                   ' and a name, and the list shows the name first.
                   Global.CYVETRO.My.MySettings.Default.Units = {"10.231.1.2@UNIT-A", "broken", "10.231.2.2@UNIT-B"}
                   Common.DeviceIP.Clear()
                   Using main As New MainForm
                       main.Show()
                       Dim rows = Find(Of ListView)(main, "lvDevice").Items.Cast(Of ListViewItem)() _
                                  .Select(Function(i) i.Text + " " + i.SubItems(1).Text).ToArray()
                       Assert.Equal({"UNIT-A 10.231.1.2", "UNIT-B 10.231.2.2"}, rows)
                       ' DeviceIP holds one entry for each listed unit and none for the broken
                       ' entry.
                       Assert.Equal(2, Common.DeviceIP.Count)
                       Dim status = Part(Of ToolStripStatusLabel)(main, "lblConnect")
                       ' Only the colour is waited for, up to 5000. The text is then checked once.
                       Assert.True(Until(Function() status.BackColor = Color.Red, 5000))
                       Assert.Equal(Common.Disconnect, status.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub DeviceAddListsTheUnitThatAnswered()
        Ui.Run(Sub()
                   ' With no saved units the window starts empty, so Single below finds only the
                   ' added row.
                   Global.CYVETRO.My.MySettings.Default.Units = Nothing
                   Common.DeviceIP.Clear()
                   Dim unit = Ui.StartUnit("UNIT-T")
                   Try
                       Using main As New MainForm
                           main.Show()
                           ' Set up before the Add click, because the dialog opens during that
                           ' click.
                           Ui.WhenShown(Of UnitDialog)(
                               Sub(dlg)
                                   Find(Of IPEditBox)(dlg, "ipeAddress").Text = "127.0.0.1"
                                   ' Loopback is refused by Connect on purpose, so the dialog's own
                                   ' connection is made here; its Connected handler reads the name.
                                   Part(Of Controls.LGCtrl)(dlg, "LgCtrl").ConnectAsync(IPAddress.Loopback, Common.Port)
                                   Dim ok = Find(Of Button)(dlg, "btnOK")
                                   ' OK is pressed only once it is enabled, after the Connected
                                   ' handler has filled txtClient with the unit's name.
                                   Ui.OnceReady(Function() ok.Enabled,
                                           Sub()
                                               Assert.Equal("UNIT-T", Find(Of TextBox)(dlg, "txtClient").Text)
                                               ok.PerformClick()
                                           End Sub)
                               End Sub)
                           Part(Of ToolStripMenuItem)(main, "mnuDevAdd").PerformClick()
                           Dim row = Find(Of ListView)(main, "lvDevice").Items.Cast(Of ListViewItem)().Single()
                           Assert.Equal("UNIT-T", row.Text)
                           Assert.Equal("127.0.0.1", row.SubItems(1).Text)
                           ' DeviceIP is keyed by address, here the loopback address.
                           Assert.True(Common.DeviceIP.ContainsKey(IPAddress.Loopback))
                           ' The address typed in the dialog is kept as LastAddress.
                           Assert.Equal("127.0.0.1", Global.CYVETRO.My.MySettings.Default.LastAddress)
                       End Using
                   Finally
                       unit.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DeviceAddRefusesALoopbackAddressAndDoesNotConnect()
        Ui.Run(Sub()
                   Common.DeviceIP.Clear()
                   ' A unit answers on loopback, so a Connect that went on would reach it.
                   Dim unit = Ui.StartUnit("UNIT-L")
                   Try
                       Using dlg As New UnitDialog
                           dlg.Show()
                           Find(Of IPEditBox)(dlg, "ipeAddress").Text = "127.0.0.1"
                           Dim caption As String = Nothing
                           ' The caption of the box is captured to compare with the ConnectErr
                           ' resource.
                           Ui.Answer("OK", Sub(box) caption = box.Text)
                           Find(Of Button)(dlg, "btnConnect").PerformClick()
                           Assert.Equal(Global.CYVETRO.My.Resources.ConnectErr, caption)
                           ' Until must stay false for the whole 2000 limit, so the dialog's
                           ' connection never opens.
                           Assert.False(Until(Function() Part(Of Controls.LGCtrl)(dlg, "LgCtrl").IsConnected, 2000))
                           ' OK stays disabled, so the refused address cannot be added.
                           Assert.False(Find(Of Button)(dlg, "btnOK").Enabled)
                       End Using
                   Finally
                       unit.Stop()
                   End Try
               End Sub)
    End Sub
End Class
