Imports System.Net
Imports FenveLia.Products.ZENNETIX
Imports FenveLia.Products.ZENNETIX.Controls
Imports ZennetixUnit

''' <summary>
''' The logo jobs, from the main window, against the unit stand-in on 127.0.0.1.
''' </summary>
Public Class LogoJobTests

    ''' <summary>A picture whose pixels all differ, with its own alpha.</summary>
    Private Shared Function Picture(ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim bmp As New Bitmap(w, h)
        For y = 0 To h - 1
            For x = 0 To w - 1
                ' Alpha runs from 255 down to 128 and starts again every 128 rows, so no pixel is
                ' fully transparent. For example, (70, 30) gets alpha 225, red 70, green 30 and
                ' blue 100.
                bmp.SetPixel(x, y, Color.FromArgb(255 - (y Mod 128), x Mod 256, y Mod 256, (x + y) Mod 256))
            Next
        Next
        Return bmp
    End Function

    ''' <summary>Writes a logo to the unit the way the program does, to find it there later.</summary>
    Private Shared Sub Preset(ByVal ctrl As LGCtrl, ByVal id As Integer, ByVal mode As Mode, ByVal title As String)
        ' Every preset is a 100x60 Picture in SD_525, whatever the mode. The tests later rebuild
        ' Picture(100, 60) to compare pixels read back from the unit.
        Using image = Picture(100, 60)
            ctrl.SendLogoImage(id, image, Format.SD_525, mode)
        End Using
        ' The name, position and key level are sent only once IsFlashWriting reads false.
        Until(Function() Not ctrl.IsFlashWriting)
        ctrl.SetLogoName(id, title)
        ' Position and key level follow the slot. Slot 0 gets (0, 0) and 50, and slot 3 gets (30,
        ' 12) and 53. That is what the rows "1 FIRST 0 0 50" and "4 SECOND 30 12 53" show, since
        ' the list numbers slots from 1.
        ctrl.SetPosition(id, New Point(10 * id, 4 * id))
        ctrl.SetKeyLevel(id, 50 + id)
    End Sub

    ''' <summary>
    ''' Starts a unit with logos in slots 0 and 3, lists it in the main window and reads it with
    ''' Device > Get device info; then the job runs with the window, the unit and a connection of
    ''' its own to look at the unit.
    ''' </summary>
    Private Shared Sub Session(ByVal job As Action(Of MainForm, UnitServer, LGCtrl))
        Ui.Run(Sub()
                   Dim unit = Ui.StartUnit("LOGO-UNIT")
                   ' look is a connection of its own, apart from the main window's. Through it the
                   ' test reads and changes the unit's slots without the window.
                   Dim look As New LGCtrl()
                   Try
                       look.Connect(IPAddress.Loopback, unit.Port)
                       ' Slots 0 and 3 are filled, which leaves slots 1 and 2 free, so slot 1 is
                       ' the lowest free slot.
                       Preset(look, 0, Mode.Sixteenth, "FIRST")
                       Preset(look, 3, Mode.Quarter, "SECOND")
                       ' Saved units are written as address@name. This one points at loopback, so
                       ' the window lists this unit alone.
                       Global.CYVETRO.My.MySettings.Default.Units = {"127.0.0.1@LOGO-UNIT"}
                       ' DeviceIP is shared, so it is cleared to drop units that an earlier test
                       ' left in it.
                       Common.DeviceIP.Clear()
                       ' The port starts at a value that is not the unit's. The connection can
                       ' then only work through the value entered in the Port dialog.
                       Common.Port = 1
                       Using main As New MainForm
                           main.Show()
                           ' Settings > Port: the unit's port, which Get device info then connects on.
                           WhenShown(Of PortSettingsDialog)(
                               Sub(dlg)
                                   Find(Of NumericUpDown)(dlg, "nudPort").Value = unit.Port
                                   Find(Of Button)(dlg, "OK_Button").PerformClick()
                               End Sub)
                           ' The dialog handler is set up before this click, because the dialog
                           ' opens during PerformClick. Code after the click runs only once the
                           ' click has returned.
                           Part(Of ToolStripMenuItem)(main, "mnuPortSetting").PerformClick()
                           ' OK must store the chosen port in the saved settings.
                           Assert.Equal(unit.Port, Global.CYVETRO.My.MySettings.Default.Port)
                           Dim units = Find(Of ListView)(main, "lvDevice")
                           ' The row is both focused and selected before the menu click, as a
                           ' user's click would leave it.
                           units.Items(0).Focused = True
                           units.Items(0).Selected = True
                           Part(Of ToolStripMenuItem)(main, "mnuGetDevInfo").PerformClick()
                           ' Read once the scan has ended and the status label reads Connect.
                           Dim status = Part(Of ToolStripStatusLabel)(main, "lblConnect")
                           ' Both presets must be listed and the status must read Common.Connect
                           ' before the job starts. A false result from Until fails the test here,
                           ' not inside the job.
                           Assert.True(Until(Function() Rows(main).Length = 2 AndAlso status.Text = Common.Connect))
                           job(main, unit, look)
                       End Using
                   Finally
                       ' These run even when the job fails, so no connection or unit is left for
                       ' the next test. Stop runs here even if the job has already stopped the
                       ' unit.
                       look.Close()
                       unit.Stop()
                   End Try
               End Sub)
    End Sub

    Private Shared Function Rows(ByVal main As MainForm) As String()
        ' Joins every sub-item's text with single spaces, so a row reads like "1 FIRST 0 0 50 SD
        ' 525 1/16". The fields are number, name, X, Y, key level, format and size.
        Return Find(Of ListView)(main, "lvLogoInfo").Items.Cast(Of ListViewItem)() _
            .Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared Function FreeSpace(ByVal main As MainForm) As Integer
        ' The bar's Value is in the same units that LGConst.GetNeedSectors returns, as the
        ' free-space arithmetic in these tests needs.
        Return Part(Of ToolStripProgressBar)(main, "prgFreeSpace").Value
    End Function

    Private Shared Sub Choose(ByVal main As MainForm, ByVal number As Integer)
        Dim list = Find(Of ListView)(main, "lvLogoInfo")
        ' Matches the number shown in the first column, which is the slot plus one. Single fails
        ' if no row, or more than one row, has that number.
        Dim row = list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = number.ToString())
        row.Focused = True
        row.Selected = True
    End Sub

    ''' <summary>Types a file name into the file dialog that the program opens, and takes it.</summary>
    Private Shared Sub PickFile(ByVal path As String)
        ' The file dialog is not a form the test creates. It is found among the open forms by its
        ' type name, DialogForm, and by being visible.
        OnceReady(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible),
                  Sub()
                      Dim dialog = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                      ' Looks only one level into the dialog's controls. The editable combo box
                      ' there is taken as the file name box.
                      Dim all = dialog.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.Cast(Of Control)().Concat({c})).ToList()
                      all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                      ' Either caption is accepted once the & access-key markers are removed, so
                      ' one helper serves both opening and saving.
                      all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
                  End Sub)
    End Sub

    <Fact>
    Public Sub GetDeviceInfoListsTheUnitsLogos()
        Session(Sub(main, unit, look)
                    Assert.Equal({"1 FIRST 0 0 50 SD 525 1/16", "4 SECOND 30 12 53 SD 525 1/4"}, Rows(main))
                    Assert.Equal("ZENNETIX GUI - [LOGO-UNIT]", main.Text)
                    ' Free space is 960 less the sectors of both presets.
                    Assert.Equal(960 - LGConst.GetNeedSectors(Format.SD_525, Mode.Sixteenth) - LGConst.GetNeedSectors(Format.SD_525, Mode.Quarter), FreeSpace(main))
                    Dim status = Part(Of ToolStripStatusLabel)(main, "lblConnect")
                    ' The unit goes off: the next check of the connection turns the label red.
                    unit.Stop()
                    ' The label must change both its text and its colour. It is given a longer
                    ' limit than the default.
                    Assert.True(Until(Function() status.Text = Common.Disconnect AndAlso status.BackColor = Color.Red, 10000))
                End Sub)
    End Sub

    <Fact>
    Public Sub LogoAddWritesTheLoadedImageToTheLowestFreeSlot()
        Dim file = IO.Path.GetTempFileName() + ".tga"
        ' Saved from a 200x100 Picture. The same Picture is rebuilt later to compare a pixel read
        ' back from the unit.
        Using image = Picture(200, 100), tga As New Targa(image)
            tga.Save(file)
        End Using
        Session(Sub(main, unit, look)
                    Dim before = FreeSpace(main)
                    WhenShown(Of LogoEditForm)(
                        Sub(edit)
                            ' Slots 0 and 3 are taken, so the form opens on slot 1, the lowest
                            ' free one. Its default title numbers the logo 002, the slot plus one.
                            Assert.Equal(1, edit.Index)
                            Assert.Equal("LOGO 002", edit.Title)
                            edit.Format = 0
                            ' Format 0 and Mode 2 end up as "SD 525 1/9" in the list, and as
                            ' Format.SD_525 and Mode.Ninth on the unit.
                            edit.Mode = 2
                            ' Set up before the load click, because the file dialog opens during
                            ' that click.
                            PickFile(file)
                            Find(Of Button)(edit, "btnLoadFill").PerformClick()
                            ' The picture button is pressed only once it is enabled. Position and
                            ' key level are set at that point, just before the press.
                            OnceReady(Function() Find(Of Button)(edit, "btnPicture").Enabled,
                                      Sub()
                                          edit.Position = New Point(40, 20)
                                          edit.KeyLevel = 70
                                          Find(Of Button)(edit, "btnPicture").PerformClick()
                                      End Sub)
                        End Sub)
                    Part(Of ToolStripMenuItem)(main, "mnuLogoAdd").PerformClick()
                    ' Contains, not Equal, because this checks only the new row among the three.
                    Assert.Contains("2 LOGO 002 40 20 70 SD 525 1/9", Rows(main))
                    Assert.Equal(before - LGConst.GetNeedSectors(Format.SD_525, Mode.Ninth), FreeSpace(main))
                    Dim info = look.GetLogoInfo(1)
                    Assert.True(info.Enable)
                    Assert.Equal(Mode.Ninth, info.Mode)
                    ' The image is read back from slot 1 in the format and mode it was written in.
                    ' It is compared at (150, 70) with a fresh Picture of the same size.
                    Using back = look.GetLogoImage(1, Format.SD_525, Mode.Ninth), image = Picture(200, 100)
                        Assert.Equal(image.GetPixel(150, 70), back.GetPixel(150, 70))
                    End Using
                End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub LogoEditBringsTheImageBackSavesItAndWritesTheChanges()
        Dim fill = IO.Path.GetTempFileName() + ".tga", key = IO.Path.GetTempFileName() + ".bmp"
        Session(Sub(main, unit, look)
                    Dim before = FreeSpace(main)
                    ' Row 4 is slot 3, the 1/4 preset named SECOND.
                    Choose(main, 4)
                    Global.CYVETRO.My.MySettings.Default.LastFillSave = 2
                    WhenShown(Of LogoEditForm)(
                        Sub(edit)
                            ' The form brings slot 3's image back from the unit. Pixel (70, 30)
                            ' must match the Picture(100, 60) that Preset wrote.
                            Using original = Picture(100, 60), back = edit.LogoImage
                                Assert.Equal(original.GetPixel(70, 30), back.GetPixel(70, 30))
                            End Using
                            ' (30, 12) is the position Preset gave slot 3.
                            Assert.Equal(New Point(30, 12), edit.Position)
                            Assert.True(Find(Of Button)(edit, "btnSaveFill").Visible)
                            PickFile(fill)
                            Find(Of Button)(edit, "btnSaveFill").PerformClick()
                            ' Each save gets its own PickFile, set up before the click that opens
                            ' the dialog.
                            PickFile(key)
                            Find(Of Button)(edit, "btnSaveKey").PerformClick()
                            edit.Title = "CHANGED"
                            edit.Position = New Point(60, 30)
                            edit.KeyLevel = 90
                            ' Mode 3 shows as 1/16, so the logo shrinks from 1/4 to 1/16.
                            edit.Mode = 3
                            Find(Of Button)(edit, "btnPicture").PerformClick()
                        End Sub)
                    Part(Of ToolStripMenuItem)(main, "mnuLogoEdit").PerformClick()
                    Assert.Contains("4 CHANGED 60 30 90 SD 525 1/16", Rows(main))
                    ' The 1/4 logo's sectors come back and the 1/16 logo's are taken. So the edit
                    ' rewrites slot 3 in place rather than adding a logo.
                    Assert.Equal(before + LGConst.GetNeedSectors(Format.SD_525, Mode.Quarter) - LGConst.GetNeedSectors(Format.SD_525, Mode.Sixteenth), FreeSpace(main))
                    Assert.Equal(Mode.Sixteenth, look.GetLogoInfo(3).Mode)
                    ' The saved fill (Targa, with its key as alpha) and key (bitmap) load again.
                    Using original = Picture(100, 60), tga As New Targa(fill), keyImage As New Bitmap(key)
                        Assert.Equal(original.GetPixel(70, 30), tga.Image.GetPixel(70, 30))
                        Dim alpha = original.GetPixel(70, 30).A
                        ' The key is grey, with every channel equal to the picture's alpha. At
                        ' (70, 30) the alpha is 225, so the key pixel reads (225, 225, 225).
                        Assert.Equal(Color.FromArgb(alpha, alpha, alpha).ToArgb(), keyImage.GetPixel(70, 30).ToArgb())
                    End Using
                End Sub)
        IO.File.Delete(fill)
        IO.File.Delete(key)
    End Sub

    <Fact>
    Public Sub LogoDeleteAndClearEmptyTheSlots()
        Session(Sub(main, unit, look)
                    Dim before = FreeSpace(main)
                    Choose(main, 1)
                    ' Each Answer is queued before the menu click whose confirmation box it
                    ' answers.
                    Answer("Yes")
                    Part(Of ToolStripMenuItem)(main, "mnuLogoDel").PerformClick()
                    ' Deleting row 1 (slot 0) leaves only slot 3's row, and frees the 1/16 logo's
                    ' sectors.
                    Assert.Equal({"4 SECOND 30 12 53 SD 525 1/4"}, Rows(main))
                    Assert.Equal(before + LGConst.GetNeedSectors(Format.SD_525, Mode.Sixteenth), FreeSpace(main))
                    Assert.False(look.GetLogoInfo(0).Enable)
                    Answer("Yes")
                    Part(Of ToolStripMenuItem)(main, "mnuLogoClear").PerformClick()
                    Assert.Empty(Rows(main))
                    ' After Clear the bar stands at its Maximum, with every sector free.
                    Assert.Equal(Part(Of ToolStripProgressBar)(main, "prgFreeSpace").Maximum, FreeSpace(main))
                    Assert.False(look.GetLogoInfo(3).Enable)
                End Sub)
    End Sub

    <Fact>
    Public Sub ALogoTheUnitDoesNotTakeAddsNoRowAndLeavesTheMenusOn()
        Session(Sub(main, unit, look)
                    ' The same steps run for each cause of refusal. A 64x32 image is added with
                    ' Format 2 and Mode 0, the error box is answered with OK, and the test checks
                    ' that nothing changed.
                    Dim refused = Sub()
                                      WhenShown(Of LogoEditForm)(
                                          Sub(edit)
                                              edit.Format = 2
                                              edit.Mode = 0
                                              edit.LogoImage = Picture(64, 32)
                                              Answer("OK")
                                              ' Setting DialogResult closes the form with OK
                                              ' without pressing the picture button.
                                              edit.DialogResult = DialogResult.OK
                                          End Sub)
                                      Part(Of ToolStripMenuItem)(main, "mnuLogoAdd").PerformClick()
                                      Assert.Equal(2, Rows(main).Length)
                                      ' Slot 1, the lowest free slot, stays empty on the unit.
                                      Assert.False(look.GetLogoInfo(1).Enable)
                                      ' The wait cursor must be off again even though the write
                                      ' was refused.
                                      Assert.False(main.UseWaitCursor)
                                      ' The menu's private Opening handler is called through
                                      ' reflection, so the enabled state of each item is worked
                                      ' out again as it would be when the menu opens.
                                      GetType(MainForm).GetMethod("mnuItemLogo_Opening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {Nothing, Nothing})
                                      Assert.True(Part(Of ToolStripMenuItem)(main, "mnuLogoAdd").Enabled)
                                  End Sub
                    ' A flash that fails to write.
                    unit.FlashFails = True
                    refused()
                    ' Turned off again, so that in the second run only the lack of free flash can
                    ' refuse the logo.
                    unit.FlashFails = False
                    ' A logo too big for the free flash: 960 - 4 - 14 * 64 = 60 sectors are free; HD
                    ' 1080 Full needs 64.
                    Using image As New Bitmap(8, 8)
                        ' Each write finishes before the next is sent, because the loop checks
                        ' IsFlashWriting after every send.
                        For id = 10 To 23
                            look.SendLogoImage(id, image, Format.HD_1080, Mode.Full)
                            Until(Function() Not look.IsFlashWriting)
                        Next
                    End Using
                    ' The same Format 2, Mode 0 logo is tried again, now against only 60 free
                    ' sectors.
                    refused()
                End Sub)
    End Sub

    <Fact>
    Public Sub TheLogoNumberIsSetAsItIsRead()
        Ui.Run(Sub()
                   Using edit As New LogoEditForm
                       ' With no free-index list given, the number set is read back.
                       edit.Index = 4
                       Assert.Equal(4, edit.Index)
                   End Using
                   Using edit As New LogoEditForm
                       ' The free list is given unsorted, and a number in it, 5, is read back as
                       ' set.
                       edit.SetFreeIndex(New List(Of Integer) From {7, 2, 5})
                       edit.Index = 5
                       Assert.Equal(5, edit.Index)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AnImageWithoutAKeyOfItsOwnSavesAWhiteKey()
        Dim key = IO.Path.GetTempFileName() + ".bmp"
        Ui.Run(Sub()
                   ' A 24-bit image has no alpha, so it has no key of its own. The saved key must
                   ' still be written, in white and at the image's size.
                   Using edit As New LogoEditForm, image As New Bitmap(20, 10, Imaging.PixelFormat.Format24bppRgb)
                       edit.LogoImage = image
                       edit.MixMode = 0
                       edit.Show()
                       PickFile(key)
                       Find(Of Button)(edit, "btnSaveKey").PerformClick()
                   End Using
                   ' The saved file is read only after the edit form is disposed.
                   Using saved As New Bitmap(key)
                       Assert.Equal(New Size(20, 10), saved.Size)
                       Assert.Equal(Color.White.ToArgb(), saved.GetPixel(5, 5).ToArgb())
                   End Using
               End Sub)
        IO.File.Delete(key)
    End Sub

    <Fact>
    Public Sub AnEditTooBigForTheFreeFlashKeepsTheRowAndTheMenus()
        Session(Sub(main, unit, look)
                    Dim before = FreeSpace(main)
                    ' 960 - 4 - 14 * 64 - 5 * 12 = 0 sectors are free; SD 525 Full needs 12.
                    Using image As New Bitmap(8, 8)
                        ' Slots 10 to 23 get HD 1080 Full and slots 24 to 28 get SD 525 Full. The
                        ' five SD logos use up the last 60 sectors.
                        For id = 10 To 28
                            look.SendLogoImage(id, image, If(id < 24, Format.HD_1080, Format.SD_525), Mode.Full)
                            Until(Function() Not look.IsFlashWriting)
                        Next
                    End Using
                    Choose(main, 1)
                    WhenShown(Of LogoEditForm)(
                        Sub(edit)
                            ' Mode 0 asks for Full on slot 0 in place of its 1/16 logo. The error
                            ' box that follows is answered with OK.
                            edit.Mode = 0
                            Answer("OK")
                            Find(Of Button)(edit, "btnPicture").PerformClick()
                        End Sub)
                    Part(Of ToolStripMenuItem)(main, "mnuLogoEdit").PerformClick()
                    ' The row, the free space and the unit's mode must all be as they were before
                    ' the edit.
                    Assert.Contains("1 FIRST 0 0 50 SD 525 1/16", Rows(main))
                    Assert.Equal(before, FreeSpace(main))
                    Assert.Equal(Mode.Sixteenth, look.GetLogoInfo(0).Mode)
                    ' The Opening handler is run again through reflection, and Edit must still be
                    ' enabled.
                    GetType(MainForm).GetMethod("mnuItemLogo_Opening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {Nothing, Nothing})
                    Assert.True(Part(Of ToolStripMenuItem)(main, "mnuLogoEdit").Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub LogoControlSwitchesTheConverterAndTheListFollowsTheUnit()
        Session(Sub(main, unit, look)
                    WhenShown(Of ControlDialog)(
                        Sub(ctrl)
                            ' The presets are SD 525, which this label shows as 525/60.
                            Assert.Equal("525/60", Find(Of Label)(ctrl, "lblFormat1").Text)
                            Dim panel = Find(Of LogoDisplayPanel)(ctrl, "lgDisplay1")
                            Dim logos = panel.Controls.OfType(Of ComboBox)().Single()
                            Assert.Equal(0, logos.SelectedIndex)
                            ' Index 1 is the second logo in the combo. The unit then reports slot
                            ' 3 assigned.
                            logos.SelectedIndex = 1
                            ' Checking the box turns the keyer on at once, and GetKeyerState reads
                            ' that straight from the unit.
                            panel.Controls.OfType(Of CheckBox)().Single().Checked = True
                            Assert.Equal(3, look.GetAssign(0))
                            Assert.True(look.GetKeyerState(0))
                            ' The name is changed through the second connection. This shows that
                            ' the main list is read from the unit again after the dialog closes.
                            look.SetLogoName(3, "RENAMED")
                            ' After the next poll the choice still stands, with the logo's place.
                            Dim polls = 0
                            ' Counts the Ticks of the dialog's polling timer. Two ticks mean at
                            ' least one poll started after the rename.
                            AddHandler Part(Of Windows.Forms.Timer)(ctrl, "timPolling").Tick, Sub() polls += 1
                            OnceReady(Function() polls >= 2,
                                      Sub()
                                          Assert.Equal(1, logos.SelectedIndex)
                                          ' The place and key level are those Preset gave slot 3.
                                          ' Two spaces separate each field.
                                          Assert.Contains("X 30  Y 12  Key level 53", panel.Controls.OfType(Of Label)().Single().Text)
                                          Find(Of Button)(ctrl, "OK_Button").PerformClick()
                                      End Sub)
                        End Sub)
                    Part(Of ToolStripMenuItem)(main, "mnuLogoCtrl").PerformClick()
                    Assert.Contains("4 RENAMED 30 12 53 SD 525 1/4", Rows(main))
                End Sub)
    End Sub

    <Fact>
    Public Sub LogoControlPollsOnlyWithAUnitAndShowsItsReadErrors()
        Ui.Run(Sub()
                   Dim unit = Ui.StartUnit("CTRL-UNIT")
                   Dim ctrl As New LGCtrl()
                   Try
                       ctrl.Connect(IPAddress.Loopback, unit.Port)
                       Dim shown = False
                       ' The flag records whether any message box appears, and it serves both
                       ' dialogs below.
                       Answer("OK", Sub(box) shown = True)
                       ' With no controller the dialog polls nothing, and shows no error.
                       Using idle As New ControlDialog
                           Dim polls = 0
                           AddHandler Part(Of Windows.Forms.Timer)(idle, "timPolling").Tick, Sub() polls += 1
                           idle.Show()
                           ' The wait ends at two ticks or at a box, whichever comes first. The
                           ' next line tells which.
                           Assert.True(Until(Function() polls >= 2 OrElse shown))
                           Assert.False(shown)
                       End Using
                       ' The unit goes off: the failed read is shown, and the dialog stays.
                       Using dlg As New ControlDialog
                           ' With Control set, the dialog polls this connection, so stopping the
                           ' unit makes its next read fail.
                           dlg.Control = ctrl
                           dlg.Show()
                           unit.Stop()
                           Assert.True(Until(Function() shown))
                           Assert.True(dlg.Visible)
                       End Using
                   Finally
                       ctrl.Close()
                       unit.Stop()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AColumnHeaderSortsTheListAndAgainReverses()
        Session(Sub(main, unit, look)
                    ' The handler is private, so it is reached through reflection. Column 2 is X,
                    ' which is 0 for row 1 and 30 for row 4.
                    Dim click = GetType(MainForm).GetMethod("lvLogoInfo_ColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    click.Invoke(main, {Nothing, New ColumnClickEventArgs(2)})
                    Assert.Equal({"1", "4"}, Rows(main).Select(Function(r) r.Split(" "c)(0)))
                    ' A second click on the same column reverses the order.
                    click.Invoke(main, {Nothing, New ColumnClickEventArgs(2)})
                    Assert.Equal({"4", "1"}, Rows(main).Select(Function(r) r.Split(" "c)(0)))
                End Sub)
    End Sub

    <Fact>
    Public Sub DeviceDeleteOfTheConnectedUnitClosesIt()
        Session(Sub(main, unit, look)
                    Answer("Yes")
                    Part(Of ToolStripMenuItem)(main, "mnuDevDel").PerformClick()
                    Assert.Empty(Find(Of ListView)(main, "lvDevice").Items)
                    Assert.Empty(Rows(main))
                    ' The main window's own connection part must be closed as well as its rows
                    ' emptied.
                    Assert.False(Part(Of LGCtrl)(main, "LgCtrl").IsConnected)
                    Assert.Empty(Common.DeviceIP)
                End Sub)
    End Sub

    <Fact>
    Public Sub TheBackgroundColourIsThePreviewsAndIsKept()
        Ui.Run(Sub()
                   Using dlg As New BackColorDialog
                       dlg.Show()
                       ' Only the preview label's colour is set, and OK takes the colour from that
                       ' label.
                       Find(Of Label)(dlg, "lblBkColor").BackColor = Color.Teal
                       Find(Of Button)(dlg, "OK_Button").PerformClick()
                   End Using
                   ' Saving and reloading makes sure the colour read next is the stored one, not
                   ' only the value held in memory.
                   Global.CYVETRO.My.MySettings.Default.Save()
                   Global.CYVETRO.My.MySettings.Default.Reload()
                   Assert.Equal(Color.Teal.ToArgb(), Common.BackColor.ToArgb())
                   ' A colour picked and then cancelled is not kept.
                   Using dlg As New BackColorDialog
                       dlg.Show()
                       Find(Of Label)(dlg, "lblBkColor").BackColor = Color.Olive
                       Find(Of Button)(dlg, "Cancel_Button").PerformClick()
                   End Using
                   ' Cancel leaves the colour kept by the first dialog.
                   Assert.Equal(Color.Teal.ToArgb(), Common.BackColor.ToArgb())
                   Using edit As New LogoEditForm
                       edit.Show()
                       ' The edit form's preview takes the kept colour.
                       Assert.Equal(Color.Teal.ToArgb(), Find(Of Panel)(edit, "pnlPreview").BackColor.ToArgb())
                   End Using
               End Sub)
    End Sub
End Class
