' Main window for a list of network units and the logo slots of the unit being worked on. Units
' are kept in the device list and saved in settings as "address@name" strings. Requesting device
' info connects LgCtrl to the focused unit's address, and a background worker then scans up to 256
' slots to fill the slot list, FreeIndex and the free-space bar. The bar's value counts free
' sectors: it starts at the unit's maximum and each listed logo subtracts its sectors, so the add,
' edit, delete and clear commands adjust the bar, the list and FreeIndex together. NetAccess marks
' a network exchange in progress; together with a ping on each timer tick, it decides which
' commands are enabled and what the connection label shows. Calls from the worker reach the
' controls through helpers that re-invoke themselves on the window's thread.
Imports FenveLia.Products.ZENNETIX

Public NotInheritable Class MainForm
    ''' <summary>
    ''' Zero-based numbers of the empty logo slots. The scan and deletions fill it, and reconnecting
    ''' clears it. The Add command takes its smallest entry, and the Add menu stays disabled while
    ''' the list is empty.
    ''' </summary>
    Private FreeIndex As New List(Of Integer)
    ''' <summary>
    ''' Sector capacity of the unit. It stays 0 until the scan sets it, so at load time the free
    ''' list holds only slot 0.
    ''' </summary>
    Private Max As Integer = 0
    ''' <summary>
    ''' Address of the unit whose slots are shown. IPAddress.None means no unit has been chosen yet,
    ''' and Nothing follows deleting the connected unit or a failed connect. MenuCheck and the ping
    ''' timer treat both values as disconnected.
    ''' </summary>
    Private Address As Net.IPAddress = Net.IPAddress.None
    ''' <summary>
    ''' True while an exchange with the unit is running. The menu Opening handlers disable commands
    ''' while it is set, and the ping timer skips its state query.
    ''' </summary>
    Private NetAccess As Boolean = False

#Region "メニューコマンドイベントハンドラ"
    Private Sub mnuDevAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDevAdd.Click
        Using Dlg As New UnitDialog
            If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim ui = Dlg.UnitInfo
                Dim lvi As ListViewItem
                With ui
                    ' Cells follow the device list's column order: name first, then the address
                    ' that GetCurrentIP and the delete command parse back.
                    lvi = lvDevice.Items.Add(.UnitName)
                    lvi.SubItems.Add(.IPAddress.ToString)
                    ' Registers the address in Common.DeviceIP with a Nothing value; the delete
                    ' command removes the same key.
                    Common.DeviceIP.Add(.IPAddress, Nothing)
                    ' The next Add dialog opens on this address.
                    My.Settings.LastAddress = .IPAddress.ToString
                End With
                MenuCheck()
                lvDevice.AutoResizeColumns(Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
                lvi.EnsureVisible()
            End If
        End Using
    End Sub

    Private Sub mnuDevDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDevDel.Click
        ' A focused row is required here. The Delete-key path checks for one, and the menu is
        ' enabled only when MenuCheck or the Opening handler finds one.
        Dim lvi = lvDevice.FocusedItem
        Dim msg = String.Format(My.Resources.Messages.UnitRemove, lvi.Text, lvi.SubItems(colAddress.Index).Text)
        ' DefaultButton2 makes No the default answer, so pressing Enter keeps the unit.
        Dim result = MsgBox(msg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Common.DeleteTitle)
        If result = MsgBoxResult.Yes Then
            Dim IPa As Net.IPAddress
            Dim index As Integer
            With lvDevice.FocusedItem
                ' The address is parsed back from its cell text, so that text must remain a valid
                ' address.
                IPa = Net.IPAddress.Parse(.SubItems(colAddress.Index).Text)
                index = .Index
            End With
            lvDevice.Items.RemoveAt(index)
            ' The slot list is cleared on any deletion, even when the removed unit is not the
            ' connected one.
            lvLogoInfo.Items.Clear()
            ' Only removing the connected unit closes the link and clears Address, which MenuCheck
            ' then reads to disable the logo menu.
            If Address IsNot Nothing AndAlso IPa.Equals(Address) Then
                LgCtrl.Close()
                Address = Nothing
            End If
            Common.DeviceIP.Remove(IPa)
            MenuCheck()
        End If
    End Sub

    Private Sub mnuLogoAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoAdd.Click
        Dim EditDlg As New LogoEditForm
        Dim Result As DialogResult
        Dim newid As Integer
        ' Sorting first makes FreeIndex(0) the lowest free slot. An empty list would make the
        ' index throw, which the Add menu's FreeIndex.Count test prevents.
        FreeIndex.Sort()
        newid = FreeIndex(0)
        With EditDlg
            ' The minimum size is lowered before the width, so the old minimum does not hold back
            ' the 160-pixel narrowing.
            Dim minSize As Size = .MinimumSize
            minSize.Width -= 160
            .MinimumSize = minSize
            .Width -= 160
            ' The dialog receives the free list so the user can choose another empty slot; the
            ' chosen slot is read back from .Index after OK.
            .SetFreeIndex(FreeIndex)
            ' The dialog shows slots one-based. For example, free slot 0 is shown as index 1 and
            ' titled "LOGO 001".
            .Index = newid
            .Text = My.Resources.Resources.LogoRegisterMode
            .Format = My.Settings.LastFormat
            .Mode = My.Settings.LastMode
            .MixMode = 0
            .KeyLevel = 100
            .Title = "LOGO " + (newid + 1).ToString("000")
            .EnableFormat()
            Result = .ShowDialog()
            If Result = DialogResult.OK Then

                Dim wf As New WaitForm
                ' The user may have picked a different slot, so the final slot is taken from the
                ' dialog rather than from FreeIndex(0).
                newid = .Index
                Me.Refresh()
                ' NetAccess, the wait cursor and the disabled device list block other commands and
                ' unit switches during the upload. Each exit below calls ResetState to undo them.
                NetAccess = True
                Me.UseWaitCursor = True
                LgCtrl.SetLogoName(newid, .Title)
                lvDevice.Enabled = False
                Try
                    ' The format and mode chosen in the dialog are converted by My.Common before
                    ' they are sent with the image.
                    LgCtrl.SendLogoImage(newid, .LogoImage, My.Common.ToFormat(.Format), My.Common.ToMode(.Mode))
                Catch ex As Net.Sockets.SocketException
                    My.Common.LogWriteExc(ex)
                    ResetState()
                    Exit Sub
                Catch ex As FieldAccessException
                    MessageBox.Show(ex.Message, My.Resources.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ResetState()
                    Exit Sub
                Catch ex As Exception
                    My.Common.LogWriteExc(ex)
                    MessageBox.Show(ex.Message, My.Resources.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ResetState()
                    Exit Sub
                End Try
                Me.Refresh()
                wf.Show()
                wf.Refresh()
                ' Polls every 500 ms while the unit writes flash. DoEvents keeps both windows
                ' painting, but it also lets other handlers run, which is why NetAccess and the
                ' disabled device list are set.
                While LgCtrl.IsFlashWriting
                    Me.Refresh()
                    wf.Refresh()
                    Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(500)
                End While
                wf.Dispose()

                Dim li As LogoData
                Try
                    ' If the read fails, an empty LogoData is used, so the Enable test below
                    ' decides the outcome.
                    li = LgCtrl.GetLogoInfo(newid)
                Catch ex As Exception
                    My.Common.LogWriteExc(ex)
                    li = New LogoData
                End Try
                ' Enable tells whether the slot now holds a logo. Only then are name, position and
                ' key level written and the format and mode remembered for the next Add.
                If li.Enable Then
                    LgCtrl.SetLogoName(newid, .Title)
                    LgCtrl.SetPosition(newid, .Position)
                    LgCtrl.SetKeyLevel(newid, .KeyLevel)
                    My.Settings.LastFormat = li.Format
                    My.Settings.LastMode = li.Mode
                Else
                    MsgBox(My.Resources.Resources.FlashError, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Resources.Resources.ErrorTitle)
                    .Dispose()
                    ResetState()
                    Exit Sub
                End If

                Try
                    ' Reading again gives the values the unit now holds; AddListItem shows them
                    ' and subtracts the logo's sectors from the bar.
                    li = LgCtrl.GetLogoInfo(newid)
                    If li.Enable Then
                        AddListItem(newid, li)
                        Try
                            ' The slot leaves the free list once its row exists. List.Remove
                            ' returns False if the number is already gone.
                            FreeIndex.Remove(newid)
                        Catch ex As Exception
                            My.Common.LogWriteExc(ex)
                        End Try
                    End If
                Catch ex As Exception
                    My.Common.LogWriteExc(ex)
                Finally
                    ' Finally resets the busy state whether or not the second read succeeded.
                    ResetState()
                End Try
            End If
        End With
        EditDlg.Dispose()
        MenuCheck()
    End Sub

    Private Sub mnuLogoDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoDel.Click
        Dim result As MsgBoxResult
        If lvLogoInfo.FocusedItem IsNot Nothing Then
            With lvLogoInfo.FocusedItem
                ' Row text is the one-based slot number: "5" gives slot 4, and the message shows 5
                ' again.
                Dim idx = Integer.Parse(.Text) - 1
                ' The info is read before deleting, so the freed sectors are computed from this
                ' logo's own format and mode.
                Dim li = LgCtrl.GetLogoInfo(idx)
                result = MsgBox(String.Format(My.Resources.Resources.LogoDelete, idx + 1), MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Common.DeleteTitle)
                If result = MsgBoxResult.Yes Then
                    LgCtrl.Delete(idx)
                    FreeIndex.Add(idx)
                    .Remove()
                    ' Adds back the sectors that AddListItem subtracted when the row was made, so
                    ' the bar stays at the unit's free sector count.
                    prgFreeSpace.Value += LGConst.GetNeedSectors(li.Format, li.Mode)
                End If
            End With
        End If
        MenuCheck()
    End Sub

    Private Sub mnuLogoEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoEdit.Click
        Dim item = lvLogoInfo.FocusedItem
        ' Same one-based to zero-based conversion as the delete command. The Edit menu's Opening
        ' check requires a focused row.
        Dim index = Integer.Parse(item.Text) - 1
        Dim li As LogoData
        Dim TmpMode As Mode
        Dim TmpFormat As Format
        Dim result As DialogResult
        Me.Refresh()
        Try
            ' A failed read returns before NetAccess or the device list change, so there is
            ' nothing to reset.
            li = LgCtrl.GetLogoInfo(index)
        Catch ex As Exception
            ErrorDialog(ex.Message, Common.ErrorTitle)
            My.Common.LogWriteExc(ex)
            Exit Sub
        End Try
        Using editdlg As New LogoEditForm
            With editdlg
                .Index = index
                .Title = li.Title
                NetAccess = True
                .Format = li.Format
                .Mode = li.Mode
                ' The old format and mode are kept so the change in free sectors can be computed
                ' after the dialog.
                TmpMode = li.Mode
                TmpFormat = li.Format
                lvDevice.Enabled = False
                Try
                    ' The stored image is fetched in its current format and mode so the dialog can
                    ' show it.
                    .LogoImage = LgCtrl.GetLogoImage(index, li.Format, li.Mode)
                Catch ex As Exception
                    Me.Refresh()
                    My.Common.LogWriteExc(ex)
                    ErrorDialog(ex.Message, Common.ConnectError)
                    ResetState()
                    Return
                Finally
                    ' Finally re-enables the device list on both paths; it is disabled again only
                    ' after OK.
                    lvDevice.Enabled = True
                End Try
                NetAccess = False
                Me.Refresh()
                .Position = li.Position
                .MixMode = 0
                .Text = My.Resources.Resources.LogoEditMode
                .KeyLevel = li.KeyLevel
                result = .ShowDialog()
                If result = DialogResult.OK Then
                    Me.Refresh()
                    NetAccess = True
                    lvDevice.Enabled = False
                    Dim Send As Boolean
                    ' Only a changed image is resent and waited for. Title, position and key level
                    ' are written below whenever the slot still holds a logo.
                    If .LogoChanged Then
                        Try
                            LgCtrl.SendLogoImage(index, .LogoImage, My.Common.ToFormat(.Format), My.Common.ToMode(.Mode))
                            Send = True
                        Catch ex As Net.Sockets.SocketException
                            My.Common.LogWriteExc(ex)
                            ResetState()
                            Exit Sub
                        Catch ex As FieldAccessException
                            MessageBox.Show(ex.Message, My.Resources.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ResetState()
                            Exit Sub
                        End Try
                        Me.Refresh()
                        Using wf As New WaitForm
                            wf.Show()
                            wf.Refresh()
                            While LgCtrl.IsFlashWriting
                                Me.Refresh()
                                wf.Refresh()
                                Windows.Forms.Application.DoEvents()
                                Threading.Thread.Sleep(500)
                            End While
                            wf.Close()
                        End Using
                    End If
                    Try
                        ' Reading again shows whether the slot still holds a logo after any
                        ' upload.
                        li = LgCtrl.GetLogoInfo(index)
                    Catch ex As Exception
                        li = New LogoData
                    End Try
                    ' While the slot holds a logo, the dialog's values are written to the unit and
                    ' copied into the row's cells.
                    If li.Enable Then
                        LgCtrl.SetLogoName(index, .Title)
                        LgCtrl.SetPosition(index, .Position)
                        LgCtrl.SetKeyLevel(index, .KeyLevel)

                        item.SubItems(colTitle.Index).Text = .Title
                        item.SubItems(colPosX.Index).Text = .Position.X.ToString
                        item.SubItems(colPosY.Index).Text = .Position.Y.ToString
                        item.SubItems(colKeyLevel.Index).Text = .KeyLevel.ToString
                        item.SubItems(colLogoFormat.Index).Text = LGConst.FormatStrings(.Format)
                        item.SubItems(colLogoMode.Index).Text = LGConst.ModeStrings(.Mode)
                        item.EnsureVisible()
                        ' The bar changes by old sectors minus new sectors. If the old format
                        ' needed 4 sectors and the new one needs 6, the bar drops by 2.
                        prgFreeSpace.Value += (LGConst.GetNeedSectors(TmpFormat, TmpMode) - LGConst.GetNeedSectors(My.Common.ToFormat(.Format), My.Common.ToMode(.Mode)))
                        My.Settings.LastFormat = li.Format
                        My.Settings.LastMode = li.Mode
                    Else
                        ' The slot is empty now: its old sectors go back to the bar, the row is
                        ' removed, and the slot number returns to the free list.
                        prgFreeSpace.Value += LGConst.GetNeedSectors(TmpFormat, TmpMode)
                        lvLogoInfo.FocusedItem.Remove()
                        FreeIndex.Add(index)
                    End If
                    ResetState()
                ElseIf result = DialogResult.Cancel Then
                    ' Cancel puts the row's position and key-level cells back to the values read
                    ' before the dialog opened; any other result leaves the row as it is.
                    item.SubItems(colPosX.Index).Text = li.Position.X.ToString
                    item.SubItems(colPosY.Index).Text = li.Position.Y.ToString
                    item.SubItems(colKeyLevel.Index).Text = li.KeyLevel.ToString
                End If
            End With
        End Using
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Using ver As New AboutDialog
            ver.ShowDialog()
        End Using
    End Sub

#End Region

#Region "メニューチェック"
    '軽い処理のみ
    Private Sub MenuCheck()
        ' The logo menu needs an actual address; Nothing and IPAddress.None both disable it.
        mnuItemLogo.Enabled = Address IsNot Nothing AndAlso Not Net.IPAddress.None.Equals(Address)
        ' Deleting a unit needs a row that is both focused and selected.
        mnuDevDel.Enabled = Not lvDevice.FocusedItem Is Nothing AndAlso lvDevice.SelectedItems.Count > 0
    End Sub
#End Region

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '設定変数に設定を取り込む
        Dim ComPort As Integer = Common.Port

        '空きスロットリストを初期化する
        FreeIndex = New Collections.Generic.List(Of Integer)
        ' Max is still 0 here, so the list starts with slot 0 only. GetLogoItems clears it before
        ' a scan refills it.
        For i = 0 To Max
            FreeIndex.Add(i)
        Next
        '不要なメニューを隠しておく
        mnuLogoSep1.Visible = False
        ' The slot-control command and its separator appear once GetLogoItems has started a scan.
        mnuLogoCtrl.Visible = False

        'メニューバー設定
        MenuCheck()

        'ユニット一覧の初期値を入れる
        If My.Settings.Units IsNot Nothing AndAlso 0 < My.Settings.Units.Length Then
            For Each ul In My.Settings.Units
                Try
                    ' Each saved entry is "address@name", the form FormClosing writes. The split
                    ' is at the first '@', so a name may itself contain '@'.
                    Dim i = ul.IndexOf("@"c)
                    Dim uid = ul.Substring(0, i)
                    Dim uName = ul.Substring(i + 1)
                    Dim lvi = New ListViewItem({uName, uid})
                    ' An entry without '@' or with an address that does not parse throws before
                    ' its row is added. It is logged and skipped, so no unit is half-added.
                    Common.DeviceIP.Add(Net.IPAddress.Parse(uid), Nothing)
                    lvDevice.Items.Add(lvi)
                Catch ex As Exception
                    My.Common.LogWriteExc(ex)
                End Try
            Next
        End If

        '列幅の自動最適化
        lvDevice.AutoResizeColumns(Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
        lvLogoInfo.AutoResizeColumns(Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)

        '項目の種類を設定
        colDev.Tag = ListViewItemComparer.CompareMode.String
        colAddress.Tag = ListViewItemComparer.CompareMode.IPAddress
        colID.Tag = ListViewItemComparer.CompareMode.Integer
        colTitle.Tag = ListViewItemComparer.CompareMode.String
        colPosX.Tag = ListViewItemComparer.CompareMode.Integer
        colPosY.Tag = ListViewItemComparer.CompareMode.Integer
        colKeyLevel.Tag = ListViewItemComparer.CompareMode.Integer
        colLogoFormat.Tag = ListViewItemComparer.CompareMode.Format
        colLogoMode.Tag = ListViewItemComparer.CompareMode.Mode

        'ダブルバッファリングを有効にする
        Dim exStyle As Integer = CInt(NativeMethods.SendMessage( _
            New Runtime.InteropServices.HandleRef(lvLogoInfo, lvLogoInfo.Handle), _
            &H1037, _
            IntPtr.Zero, _
            IntPtr.Zero))
        ' The current extended style is read first and one bit is ORed in, so styles already set
        ' on the list view are kept when it is written back.
        exStyle = exStyle Or &H10000
        NativeMethods.SendMessage( _
            New Runtime.InteropServices.HandleRef(lvLogoInfo, lvLogoInfo.Handle), _
            &H1036, _
            IntPtr.Zero, _
            New IntPtr(exStyle))
        ' Trace output goes to the same listeners as the application log.
        Trace.Listeners.AddRange(My.Application.Log.TraceSource.Listeners)
    End Sub

    Private Sub lvDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvDevice.SelectedIndexChanged
        ' The ping timer is stopped while the selection is handled and restarted on each return
        ' path.
        timNetCheck.Enabled = False
        If lvDevice.SelectedItems.Count = 0 Then
            timNetCheck.Enabled = True
            Return
        End If
        mnuGetDevInfo.Enabled = lvDevice.FocusedItem IsNot Nothing
        If lvDevice.FocusedItem Is Nothing Then
            timNetCheck.Enabled = True
            Return
        End If
        Dim IP = GetCurrentIP(lvDevice.FocusedItem)
        ' Reselecting the unit already shown keeps its connection and its slot list.
        If IP.Equals(Address) Then
            timNetCheck.Enabled = True
            Return
        End If
        ' Switching to another unit closes the live connection and empties the bar and the slot
        ' list. The new unit is connected only when device info is requested.
        If Not IP.Equals(Address) AndAlso LgCtrl.IsConnected Then
            LgCtrl.Close()
            prgFreeSpace.Value = 0
            lvLogoInfo.Items.Clear()
            Address = Nothing
        End If
        lvLogoInfo.Items.Clear()
        SetTitle("")
        MenuCheck()
        timNetCheck.Enabled = True
    End Sub

    Private Sub lvLogoInfo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvLogoInfo.SelectedIndexChanged
        MenuCheck()
    End Sub

    Private Sub lvLogoInfo_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvLogoInfo.ColumnClick
        ' Static locals keep this handler's sort order and last column between clicks.
        Static st As SortOrder = Windows.Forms.SortOrder.None
        Static OldColumn As Integer = -1

        ' The order flips only on the first click or when the same column is clicked again; a new
        ' column keeps the current order. First click on X gives Ascending, a second click on X
        ' gives Descending, then a click on Y sorts Y Descending.
        If OldColumn = e.Column OrElse OldColumn = -1 Then
            If st <> Windows.Forms.SortOrder.Ascending Then
                st = Windows.Forms.SortOrder.Ascending
            Else
                st = Windows.Forms.SortOrder.Descending
            End If
        End If
        ' The Tag set at load decides how the comparer reads the column's text.
        Dim sortmode As ListViewItemComparer.CompareMode = lvLogoInfo.Columns.Item(e.Column).Tag
        Dim comparer As New ListViewItemComparer(e.Column, st, sortmode)

        lvLogoInfo.Sorting = st
        ' Setting the sorter makes the ListView sort at once.
        lvLogoInfo.ListViewItemSorter = comparer
        OldColumn = e.Column
    End Sub

    Private Sub lvDevice_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvDevice.KeyUp
        ' KeyData must equal Delete alone, so Shift+Delete or Ctrl+Delete does nothing. The menu
        ' handler is reused, confirmation included.
        If e.KeyData = Keys.Delete AndAlso Not lvDevice.FocusedItem Is Nothing Then
            mnuDevDel_Click(mnuDevice, EventArgs.Empty)
        End If
    End Sub

    Private Sub bgwGetLogoInfo_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwGetLogoInfo.DoWork
        '256段階確認をする場合があるため
        '取得している番号を可視化する

        Using prg As New Progress
            ' The free-space bar is set to all of the unit's sectors and filled. AddListItem then
            ' subtracts the sectors of each logo found.
            Max = LGConst.MaxSectors
            SetMax(Max)
            SetValue(Max)
            ' The dialog follows the slot loop, which covers at most 256 slots even when the unit
            ' reports more sectors.
            prg.Max = Math.Min(Max, 256)
            prg.Value = 0
            prg.Message = My.Resources.Resources.GetRegist
            prg.Show()
            prg.Refresh()

            NetAccess = True
            ' Cancellation is checked before any query to the unit.
            If bgwGetLogoInfo.CancellationPending Then
                NetAccess = False
                e.Cancel = True
                Exit Sub
            End If

            ' GetUnitName reads the name from the unit and writes it into the focused row on the
            ' window's thread; the title then shows it.
            SetTitle(GetUnitName())
            For i = 0 To Math.Min(256, Max) - 1
                Application.DoEvents()
                If bgwGetLogoInfo.CancellationPending Then
                    NetAccess = False
                    e.Cancel = True
                    Exit Sub
                End If

                '空き容量なしのケースはないだろうが判定
                If prgFreeSpace.Value <> 0 Then
                    Dim li As LogoData
                    Try
                        li = LgCtrl.GetLogoInfo(i)
                    Catch ex As Exception
                        My.Common.LogWriteExc(ex)
                        ' A failed read ends the scan; slots not yet read are neither listed nor
                        ' marked free.
                        Exit For
                    End Try

                    If li.Enable Then
                        ' Passing False stops each found row from scrolling the list.
                        AddListItem(i, li, False)
                    Else
                        FreeIndex.Add(i)
                    End If
                Else
                    'freeindexへの追加が最初に行われない場合があったので、追加
                    FreeIndex.Add(i)
                End If
                prg.Value = i
            Next
            NetAccess = False
        End Using
    End Sub

    ''' <summary>
    ''' Sets the bar from either thread. Invoke is synchronous, so the value is in place when the
    ''' caller continues.
    ''' </summary>
    Private Sub SetValue(ByVal value As Integer)
        If InvokeRequired Then
            Invoke(New Action(Of Integer)(AddressOf SetValue), value)
            Exit Sub
        End If
        prgFreeSpace.Value = value
    End Sub

    Private Sub SetMax(ByVal value As Integer)
        If InvokeRequired Then
            Invoke(New Action(Of Integer)(AddressOf SetMax), value)
            Exit Sub
        End If
        ' The value is zeroed before Maximum changes and then set to the new maximum, so the bar
        ' ends full.
        prgFreeSpace.Value = 0
        prgFreeSpace.Maximum = value
        prgFreeSpace.Value = value
    End Sub
    Private Sub mnuGetDevInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetDevInfo.Click
        '動作中は実行されない
        Try
            ' GetLogoItems has already shown and logged any failure before rethrowing, so the
            ' exception is dropped here.
            GetLogoItems()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    '''スロット情報を取得する
    ''' </summary>
    Private Sub GetLogoItems()
        ' While a scan is running, another request is ignored.
        If bgwGetLogoInfo.IsBusy Then Exit Sub
        ' This maximum is temporary; SetMax replaces it when the scan starts.
        prgFreeSpace.Maximum = 100
        Dim focused = lvDevice.FocusedItem
        If focused IsNot Nothing AndAlso focused.IndentCount >= 0 Then
            ' Without a focused row, the previous Address is reused.
            Address = GetCurrentIP(focused)
        End If
        ' The scan rebuilds the free list and the slot list from empty.
        FreeIndex.Clear()
        lvLogoInfo.Items.Clear()
        timNetCheck.Enabled = False

        Try
            ' Connect must succeed before the worker starts, since the worker only queries the
            ' unit.
            LgCtrl.Connect(Address, Common.Port)
            bgwGetLogoInfo.WorkerSupportsCancellation = True
            bgwGetLogoInfo.RunWorkerAsync()
            mnuLogoCtrl.Visible = True
            mnuLogoSep1.Visible = True
        Catch ex As Exception
            ErrorDialog(ex.Message, Common.ErrorTitle)
            ' Clearing Address makes the logo menu and the timer show the disconnected state.
            Address = Nothing
            My.Common.LogWriteExc(ex)
            Throw
        Finally
            timNetCheck.Enabled = True
        End Try
    End Sub

    Private Sub AddListItem(ByVal id As Integer, ByVal info As LogoData, Optional ByVal move As Boolean = True)
        If InvokeRequired Then
            Invoke(New Action(Of Integer, LogoData, Boolean)(AddressOf AddListItem), id, info, move)
            Exit Sub
        End If
        ' The sorter is removed while the row is built, so the ListView cannot place the new row
        ' with a comparer before the row's sub-items exist. Restoring it in Finally sorts the list
        ' again.
        Dim comparer = lvLogoInfo.ListViewItemSorter
        lvLogoInfo.ListViewItemSorter = Nothing
        Try
            With lvLogoInfo.Items
                ' The first cell is the one-based slot, so slot 0 shows as "1". The delete, edit
                ' and control commands subtract 1 from it.
                Dim lvi = .Add((id + 1).ToString)
                lvi.SubItems.Add(info.Title)
                lvi.SubItems.Add(info.Position.X.ToString)
                lvi.SubItems.Add(info.Position.Y.ToString)
                lvi.SubItems.Add(info.KeyLevel.ToString)
                ' Sub-items follow the column order title, X, Y, key level, format, mode, which
                ' the edit command addresses by column index.
                lvi.SubItems.Add(LGConst.FormatStrings(info.Format))
                lvi.SubItems.Add(Common.ModeStrings(info.Mode))
                If move Then
                    lvi.EnsureVisible()
                End If

                ' Each listed logo removes its sectors from the bar, which starts full, so the bar
                ' shows the sectors remaining.
                prgFreeSpace.Value -= LGConst.GetNeedSectors(info.Format, info.Mode)
            End With
        Catch ex As Exception
            My.Common.LogWriteExc(ex)
        Finally
            lvLogoInfo.ListViewItemSorter = comparer
        End Try
    End Sub

    Private Sub bgwGetLogoInfo_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwGetLogoInfo.RunWorkerCompleted
        ' A cancelled scan returns here without running MenuCheck, the device-list enable or the
        ' timer refresh below.
        If e.Cancelled Then Exit Sub
        Me.Invoke(New Windows.Forms.MethodInvoker(AddressOf MenuCheck))
        lvDevice.Enabled = True
        lvLogoInfo.AutoResizeColumns(Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
        If InvokeRequired Then
            ' The tick runs at once, so the connection label updates without waiting for the
            ' timer.
            Invoke(New Action(Of Object, EventArgs)(AddressOf timNetCheck_Tick), sender, EventArgs.Empty)
        Else
            timNetCheck_Tick(sender, EventArgs.Empty)
        End If
    End Sub

    Private Sub RemoveIP(ByVal Address As String)
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf RemoveIP), Address)
            Exit Sub
        End If
        ' Removes the device row found by this text, on the window's thread.
        lvDevice.FindItemWithText(Address).Remove()
    End Sub

    Private Sub mnuLogoCtrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoCtrl.Click
        Dim li As LogoData
        ' A snapshot keyed by each row's one-based slot number, read before the dialog opens.
        Dim slist = New Generic.SortedList(Of Integer, LogoData)
        For Each lvi As ListViewItem In lvLogoInfo.Items
            li = LgCtrl.GetLogoInfo(Integer.Parse(lvi.Text) - 1)
            slist.Add(Integer.Parse(lvi.Text), li)
        Next
        NetAccess = True
        GC.Collect()
        Try
            Using ctrl As New ControlDialog
                ' The dialog receives the live LgCtrl object and works on the unit through it.
                ctrl.Control = LgCtrl
                ctrl.SetLogoInfo(slist)
                ctrl.SetAssign(LgCtrl.GetAssign(1), LgCtrl.GetAssign(2))
                ctrl.ShowDialog()
            End Using
        Catch ex As Exception
            ' Failures in the dialog are logged, and the refresh below still runs.
            My.Common.LogWriteExc(ex)
        End Try
        Me.Refresh()
        Try
            ' Title, position and key level are read back for every row because the dialog can
            ' change them on the unit; the format and mode cells are left as they are.
            For Each lvi As ListViewItem In lvLogoInfo.Items
                Dim index As Integer = Integer.Parse(lvi.Text) - 1
                li = LgCtrl.GetLogoInfo(index)
                With lvi
                    .SubItems(colTitle.Index).Text = li.Title
                    .SubItems(colPosX.Index).Text = li.Position.X.ToString
                    .SubItems(colPosY.Index).Text = li.Position.Y.ToString
                    .SubItems(colKeyLevel.Index).Text = li.KeyLevel.ToString
                End With
            Next
        Catch ex As Exception
            My.Common.LogWriteExc(ex)
        End Try
        NetAccess = False
    End Sub

    Private Sub mnuLogoClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoClear.Click
        Dim dresult = WarningDialog(My.Resources.Resources.LogoClear, Common.DeleteTitle)
        If dresult = Windows.Forms.DialogResult.Yes Then
            Try
                ' The Delete call without an index is followed by emptying the list and marking
                ' all 256 slots, 0 to 255, free with the bar full.
                LgCtrl.Delete()
                lvLogoInfo.Items.Clear()
                FreeIndex.Clear()
                For i = 0 To 255
                    FreeIndex.Add(i)
                Next
                prgFreeSpace.Value = prgFreeSpace.Maximum
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                ' The message is shown and the exception is rethrown to the caller.
                Throw
            End Try
            MenuCheck()
        End If
    End Sub

    Private Function GetCurrentIP(ByVal lvi As ListViewItem) As Net.IPAddress
        ' A missing row gives IPAddress.None, the value Address holds when no unit is chosen, so
        ' callers compare instead of failing.
        If Not lvi Is Nothing Then
            Return Net.IPAddress.Parse(lvi.SubItems(colAddress.Index).Text)
        Else
            Return Net.IPAddress.None
        End If
    End Function

    Private Sub lvDevice_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvDevice.ColumnClick
        ' Same toggle rules as the slot list, kept in this handler's own static state.
        Static st As SortOrder = Windows.Forms.SortOrder.None
        Static OldColumn As Integer = -1

        If OldColumn = e.Column OrElse OldColumn = -1 Then
            If st <> Windows.Forms.SortOrder.Ascending Then
                st = Windows.Forms.SortOrder.Ascending
            Else
                st = Windows.Forms.SortOrder.Descending
            End If
        End If
        Dim sortmode As ListViewItemComparer.CompareMode = lvDevice.Columns.Item(e.Column).Tag
        Dim comparer As New ListViewItemComparer(e.Column, st, sortmode)

        lvDevice.Sorting = st
        lvDevice.ListViewItemSorter = comparer
        OldColumn = e.Column
    End Sub

    Private Sub mnuItemDevice_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuItemDevice.Opening
        ' Deleting and getting info need a focused, selected row and no exchange in progress;
        ' adding a unit needs only the latter.
        Dim selected As Boolean = (lvDevice.FocusedItem IsNot Nothing AndAlso (Not lvDevice.FocusedItem.Index < 0)) AndAlso (0 < lvDevice.SelectedItems.Count) AndAlso Not NetAccess
        mnuDevAdd.Enabled = Not NetAccess
        mnuDevDel.Enabled = selected
        mnuGetDevInfo.Enabled = selected
    End Sub

    Private Sub mnuItemLogo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuItemLogo.Opening
        ' Every logo command is also blocked while a scan runs, while the connection label is red,
        ' or while NetAccess is set.
        Dim selected = Not bgwGetLogoInfo.IsBusy AndAlso lblConnect.BackColor <> Drawing.Color.Red
        mnuLogoEdit.Enabled = (lvLogoInfo.FocusedItem IsNot Nothing) AndAlso (0 < lvLogoInfo.SelectedItems.Count)
        mnuLogoDel.Enabled = 0 < lvLogoInfo.SelectedItems.Count
        ' Add needs a connected address, a free slot and sectors left on the bar.
        mnuLogoAdd.Enabled = (Address IsNot Nothing) AndAlso FreeIndex.Count > 0 AndAlso Not prgFreeSpace.Value = 0
        mnuLogoClear.Enabled = lvLogoInfo.Items.Count <> 0
        ' Slot control is offered exactly when Clear is, that is, when the list has rows.
        mnuLogoCtrl.Enabled = mnuLogoClear.Enabled
        For Each mnu In mnuItemLogo.Items.OfType(Of ToolStripMenuItem)()
            mnu.Enabled = selected AndAlso mnu.Enabled AndAlso Not NetAccess
        Next
    End Sub

    Private Sub timNetCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timNetCheck.Tick
        Dim lbl = lblConnect

        ' With no chosen unit, the disconnected label is shown without pinging.
        If Address Is Nothing OrElse Address.Equals(Net.IPAddress.None) Then
            lbl.Text = Common.Disconnect
            lbl.BackColor = Drawing.Color.Red
            lbl.ForeColor = Drawing.Color.White
            Exit Sub
        End If
        Using Ping As New Net.NetworkInformation.Ping
            ' The ping is synchronous on the window's thread. The timer is stopped meanwhile and
            ' restarted in Finally, so ticks do not pile up.
            timNetCheck.Enabled = False
            Try
                If Ping.Send(Address.ToString).Status = Net.NetworkInformation.IPStatus.Success Then
                    ' After a good ping, the label turns to connected only when no exchange is
                    ' running and LgCtrl reports a connection; otherwise the label keeps its
                    ' previous state.
                    If Not NetAccess AndAlso LgCtrl.IsConnected Then
                        ' GetState is queried before the label is set, so if it throws, the Catch
                        ' shows disconnected instead.
                        LgCtrl.GetState()
                        lbl.Text = Common.Connect
                        lbl.BackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
                        lbl.ForeColor = Drawing.Color.FromKnownColor(KnownColor.ControlText)
                    End If
                Else
                    lbl.Text = Common.Disconnect
                    lbl.BackColor = Drawing.Color.Red
                    lbl.ForeColor = Drawing.Color.White
                End If
            Catch ex As Exception
                My.Common.LogWriteExc(ex)
                lbl.Text = Common.Disconnect
                lbl.BackColor = Drawing.Color.Red
                lbl.ForeColor = Drawing.Color.White
            Finally
                timNetCheck.Enabled = True
            End Try
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Writes the "address@name" form that Load reads back; Distinct drops rows with the same
        ' address and name.
        My.Settings.Units = (From lvi As ListViewItem In lvDevice.Items _
                             Let s = lvi.SubItems(colAddress.Index).Text + "@" + lvi.Text _
                             Select s).Distinct.ToArray
        My.Settings.Save()
        My.Application.Log.WriteEntry("Finish")
    End Sub

    Private Sub SetTitle(ByVal str As String)
        ' The scan calls this from the worker thread, so the call is moved to the window's thread.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf SetTitle), str)
        Else
            ' Nothing or empty gives the bare title; otherwise the unit name is added in brackets.
            If String.IsNullOrEmpty(str) Then
                Me.Text = "ZENNETIX GUI"
            Else
                Me.Text = "ZENNETIX GUI - [" + str + "]"
            End If
        End If
    End Sub

    Private Sub mnuPortSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPortSetting.Click
        Using Dlg As New PortSettingsDialog
            Dlg.ShowDialog()
        End Using
    End Sub

    Private Sub mnuBKColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBKColor.Click
        Using Dlg As New BackColorDialog
            Dlg.ShowDialog()
        End Using
    End Sub

    Private Function GetUnitName() As String
        Dim name As String = String.Empty
        ' From the worker, the call runs again on the window's thread, and Invoke returns its
        ' result.
        If Me.InvokeRequired Then
            name = CStr(Me.Invoke(New Func(Of String)(AddressOf GetUnitName)))
        Else
            Dim n = LgCtrl.GetUnitName()
            ' The unit's own name replaces the focused row's text, which FormClosing then saves. A
            ' focused row must exist.
            lvDevice.FocusedItem.Text = n
            lvDevice.AutoResizeColumns(Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
            name = n
        End If
        Return name
    End Function

    Private Sub LgCtrl_ThrewException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs) Handles LgCtrl.ThrewException
        If InvokeRequired Then
            ' Raised on the upload's pool thread; the error box belongs to the window's thread.
            Invoke(New Action(Of Object, System.Threading.ThreadExceptionEventArgs)(AddressOf LgCtrl_ThrewException), sender, e)
            Exit Sub
        End If
        ' Events without an exception are ignored.
        If e.Exception IsNot Nothing Then
            ErrorDialog(e.Exception.Message, Common.ErrorTitle)
            My.Common.LogWriteExc(e.Exception)
        End If
    End Sub

    Private Sub ResetState()
        ' Undoes the wait cursor, NetAccess and the disabled device list that the upload and edit
        ' paths set before talking to the unit.
        Me.UseWaitCursor = False
        NetAccess = False
        lvDevice.Enabled = True
    End Sub

End Class
