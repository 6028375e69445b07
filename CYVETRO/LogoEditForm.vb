' Lets the user load a fill image and, if wanted, a separate key image, then place the resulting
' logo on a scaled preview of the display and save it in several formats. Two FillKeyImage pairs
' are kept side by side. imgMixed comes from the loaded files, and imgSelf pairs imgMixed's fill
' with a key made by turning black pixels black and all other pixels white. UpdateSize sizes the
' preview panel to the format's aspect and then calls ChangePreview, which redraws the preview
' from the selected channel and key mode, scaled by the key level. Position is held in display
' pixels in nudPosX and nudPosY and turned into panel pixels by SetPreviewPos, while dragging the
' preview turns panel pixels back into display pixels. Load takes a snapshot of the combo
' selections that LogoChanged compares against, and init stops format changes made during setup
' from discarding the images.
Imports System.Globalization
Imports System.IO
Imports FenveLia.Products.ZENNETIX
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public NotInheritable Class LogoEditForm
  ''' <summary>
  ''' Full display size for the current format, set by UpdateSize. A width of zero means nothing is
  ''' sized yet, and ChangePreview then draws nothing.
  ''' </summary>
  Private _DispSize As Size
  ''' <summary>
  ''' imgPreview is the bitmap shown in picPreview and is disposed and rebuilt on each redraw.
  ''' imgKey is a separately loaded key, kept so that a fill loaded later can take it as its key.
  ''' </summary>
  Private imgPreview, imgKey As Bitmap
  ''' <summary>
  ''' True from a mouse press on the preview until release, while the drag in picPreview_MouseMove
  ''' is active.
  ''' </summary>
  Private MouseMode As Boolean
  ''' <summary>
  ''' Grab point inside the preview box. It is reset when the drag hits an edge, so the box does not
  ''' lag the pointer afterwards.
  ''' </summary>
  Private MousePos As Point
  ''' <summary>
  ''' Set once a fill or key file is read, and makes LogoChanged report a change even if no combo
  ''' moved.
  ''' </summary>
  Private ReadFile As Boolean = False
  ''' <summary>
  ''' Combo indices taken at Load; LogoChanged compares the current selections against them.
  ''' </summary>
  Private ChgKeyMode, ChgFmt, ChgSize As Integer
  ''' <summary>
  ''' Stays false until Load finishes, so format and SD-correction events raised during setup do not
  ''' clear the images.
  ''' </summary>
  Private init As Boolean
  ''' <summary>
  ''' imgMixed is the fill and key from the files, and imgSelf is the same fill with a key derived
  ''' from its black pixels.
  ''' </summary>
  Private imgMixed, imgSelf As FillKeyImage

  ''' <summary>
  ''' Sets each output R, G and B to the average of the input R, G and B and keeps alpha, which
  ''' turns a colored key gray. For example, a pixel (90, 30, 0) becomes 40 in each channel.
  ''' </summary>
  Private ReadOnly matrix As New ColorMatrix(New Single()() _
  {
    New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0},
    New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0},
    New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0},
    New Single() {0, 0, 0, 1, 0},
    New Single() {0, 0, 0, 0, 1}
  })

  ''' <summary>
  ''' Items are 1-based numbers padded to 10 characters, and the getter returns them 0-based, so "
  ''' 5" gives 4. With nothing selected the getter returns 0. The setter takes the same 0-based
  ''' number.
  ''' </summary>
  Friend Property Index() As Integer
    Get
      If cmbIndex.SelectedIndex >= 0 Then
        Return Integer.Parse(cmbIndex.SelectedItem.ToString) - 1
      Else
        Return 0
      End If
    End Get
    Set(value As Integer)
      ' When the list is empty, the requested number becomes its only entry, so the box then
      ' offers just that one index.
      If cmbIndex.Items.Count = 0 Then
        cmbIndex.Items.Add((value + 1).ToString.PadLeft(10))
        cmbIndex.SelectedIndex = 0
      Else
        value += 1
        Dim sel As Integer = cmbIndex.FindStringExact(value.ToString.PadLeft(10))
        If sel >= 0 Then
          cmbIndex.SelectedIndex = sel
        Else
          ' A number not in the list falls back to the first entry.
          cmbIndex.SelectedIndex = 0
        End If
      End If
    End Set
  End Property

  Friend Property Title() As String
    Get
      Return txtTitle.Text
    End Get
    Set(value As String)
      txtTitle.Text = value
    End Set
  End Property

  Friend Property Format() As Integer
    Get
      Return cmbFormat.SelectedIndex
    End Get
    Set(value As Integer)
      With cmbFormat
        ' Out-of-range values such as -1 select the first format.
        If (value >= 0) AndAlso (value < .Items.Count) Then
          .SelectedIndex = value
        Else
          .SelectedIndex = 0
        End If
      End With
    End Set
  End Property

  Friend Property Position() As Point
    Get
      ' Values are display pixels, not panel pixels. SetPreviewPos does the scaling for the
      ' preview.
      Dim Point As New Point(Convert.ToInt32(nudPosX.Value), _
                             Convert.ToInt32(nudPosY.Value)
        )
      Return Point
    End Get
    Set(value As Point)
      ' X is clamped to the maximum and then its lowest bit is cleared, so it is always even. For
      ' example, 721 becomes 720. Y is only clamped.
      nudPosX.Value = Convert.ToInt32(Math.Min(value.X, nudPosX.Maximum)) And &HFFFE
      nudPosY.Value = Math.Min(value.Y, nudPosY.Maximum)
    End Set
  End Property

  Friend Property Mode() As Integer
    Get
      Return cmbSize.SelectedIndex
    End Get
    Set(value As Integer)
      With cmbSize
        ' Same fallback as Format: an index outside the list selects the first size.
        If (value >= 0) And (value < .Items.Count) Then
          .SelectedIndex = value
        Else
          .SelectedIndex = 0
        End If
      End With
    End Set
  End Property
  Friend ReadOnly Property DispSize() As Size
    Get
      ' Always the full-mode size of the format. cmbSize changes only the preview box, not this
      ' value.
      Return _DispSize
    End Get
  End Property

  Friend Property MixMode() As Integer
    Get
      Return cmbKeyMode.SelectedIndex
    End Get
    Set(value As Integer)
      With cmbKeyMode
        If (value >= 0) And (value < .Items.Count) Then
          .SelectedIndex = value
        Else
          .SelectedIndex = 0
        End If
      End With
    End Set
  End Property

  ''' <summary>
  ''' sel is 1-based, so key mode 0 returns imgMixed.Mixed, 1 returns imgSelf.Mixed and 2 returns
  ''' imgSelf.Fill; only that one is made. The result is cropped to the region of the current
  ''' format and size, so an 800-wide image becomes 720 wide in a 720-wide region. Clone copies the
  ''' pixels, so the returned bitmap stays valid after the source is disposed.
  ''' </summary>
  Friend Property LogoImage() As Bitmap
    Get
      Dim fmt As Integer = cmbFormat.SelectedIndex
      Dim sel As Integer = cmbKeyMode.SelectedIndex + 1
      Using ResizeImage As Bitmap = If(sel = 1, imgMixed.Mixed, _
                                        If(sel = 2, imgSelf.Mixed, _
                                                    imgSelf.Fill))
        Dim region As Size
        Dim size As Size
        ' The region depends on both format and size mode, so a smaller mode crops the returned
        ' logo to a smaller area.
        region = LGConst.ImageSize(My.Common.ToFormat(fmt), My.Common.ToMode(Me.Mode))
        size.Width = Math.Min(ResizeImage.Width, region.Width)
        size.Height = Math.Min(ResizeImage.Height, region.Height)
        Return ResizeImage.Clone(New Rectangle(0, 0, size.Width, size.Height), _
                                                PixelFormat.Format32bppArgb)

      End Using
    End Get
    Set(value As Bitmap)
      ' A Nothing image is ignored and the current pairs stay in place.
      If (value Is Nothing) Then Exit Property
      If imgMixed IsNot Nothing Then imgMixed.Dispose()
      ' Both pairs are rebuilt: imgMixed from the given bitmap, and imgSelf from imgMixed's fill
      ' plus a key where black pixels are black and every other pixel is white.
      imgMixed = New FillKeyImage(value)
      If imgSelf IsNot Nothing Then imgSelf.Dispose()

      Using NewImage As Bitmap = imgMixed.Fill, _
            SelfKey As Bitmap = CreateSelfKey(NewImage, Color.Black)
        imgSelf = New FillKeyImage(NewImage, _
                                   SelfKey _
                                   )
      End Using
      ' With an image present, loading a key and saving fill or key become possible.
      btnLoadKey.Enabled = True
      btnSaveFill.Enabled = True
      btnSaveKey.Enabled = True
    End Set
  End Property

  Friend ReadOnly Property LogoChanged() As Boolean
    Get
      ' True as soon as a file has been read, or when any of key mode, format or size differs from
      ' the Load snapshot.
      If Not ReadFile AndAlso _
         (cmbKeyMode.SelectedIndex = ChgKeyMode) AndAlso _
         (cmbFormat.SelectedIndex = ChgFmt) AndAlso _
         (cmbSize.SelectedIndex = ChgSize) _
         Then
        Return False
      End If
      Return True
    End Get
  End Property

  Friend Property KeyLevel() As Integer
    Get
      ' ChangePreview divides this value by 100, so 100 leaves the preview unscaled and 50 halves
      ' it.
      Return Me.trkKeyLevel.Value
    End Get
    Set(value As Integer)
      Me.trkKeyLevel.Value = value
    End Set
  End Property

  Private Sub btnLoadFill_Click(sender As System.Object, _
                                e As System.EventArgs _
                                ) _
              Handles btnLoadFill.Click
    With dlgOpen
      .Filter = My.Resources.LoadFillFilter
      ' The dialog reopens on the filter chosen last time, and the choice is stored back after OK.
      .FilterIndex = My.Settings.LastFillLoad
      If .ShowDialog() = Windows.Forms.DialogResult.OK Then
        My.Settings.LastFillLoad = .FilterIndex
        Dim ImageFill As Bitmap
        Try
          ' Files ending in .tga, in any letter case, are read by Targa. Everything else goes to
          ' the Bitmap constructor.
          If Path.GetExtension(.FileName).ToLower = ".tga" Then
            Dim tgas As New Targa(.FileName)
            ImageFill = tgas.Image
          Else
            ImageFill = New Bitmap(.FileName)
          End If
        Catch ex As Exception
          ' Any read failure shows a message and returns before the existing pairs are touched.
          MessageBox.Show(My.Resources.NotImage, _
                          My.Resources.ReadError, _
                          MessageBoxButtons.OK)
          Return
        End Try
        Dim LoadedImage As FillKeyImage
        ' SD correction applies only to formats 0 and 1, the 4:3 ones. Fill and key are split,
        ' each widened by StretchImage, and then joined again.
        If chkCorrSD.Checked AndAlso (cmbFormat.SelectedIndex < 2) Then
          Using MixedImage As New FillKeyImage(ImageFill), _
                Fill As Bitmap = MixedImage.Fill, Key As Bitmap = MixedImage.Key, _
                StretchedFill As Bitmap = StretchImage(Fill), StretchedKey As Bitmap = StretchImage(Key)
            LoadedImage = New FillKeyImage(StretchedFill, _
                                          StretchedKey _
                                       )
            ' ImageFill is swapped for the mixed result of the stretched pair, so the Dispose call
            ' that follows frees that result and not the original, which is already gone.
            ImageFill.Dispose()
            ImageFill = LoadedImage.Mixed
          End Using
        Else
          LoadedImage = New FillKeyImage(ImageFill)
        End If
        ' LoadedImage holds copies of its own, so ImageFill is let go.
        ImageFill.Dispose()
        ' On the first load the new pair becomes imgMixed. If the file had no key of its own, a
        ' key loaded earlier through btnLoadKey is used.
        If imgMixed Is Nothing Then
          imgMixed = LoadedImage
          If imgMixed.Key Is Nothing Then
            imgMixed.ReplaceKey(imgKey)
          End If
          imgSelf = New FillKeyImage(LoadedImage.Fill, _
                                     CreateSelfKey(LoadedImage.Fill, Color.Black))
        Else
          ' On later loads a keyless image replaces only the fill and keeps the current key, while
          ' a keyed image replaces the whole pair.
          If (LoadedImage.Key Is Nothing) Then
            imgMixed.ReplaceFill(LoadedImage.Fill)
          Else
            imgMixed.Dispose()
            imgMixed = LoadedImage
          End If
          imgSelf.Dispose()
        End If
        ' The self-key pair is rebuilt from the new fill, so it always follows the latest loaded
        ' fill.
        Using self As Bitmap = LoadedImage.Fill
          imgSelf = New FillKeyImage(self, _
                                     CreateSelfKey(self, Color.Black))
        End Using
        ' The loaded pair is disposed only when it was not adopted as imgMixed.
        If LoadedImage IsNot imgMixed Then LoadedImage.Dispose()
        ' Resizes the panel for the current format and redraws the preview.
        UpdateSize()
        Me.btnPicture.Enabled = True
        Me.btnSaveFill.Enabled = False
        Me.btnSaveKey.Enabled = False
        Me.cmbKeyMode.Enabled = True
        Me.ReadFile = True
        ChangePreview()
      End If
    End With
  End Sub

  Private Sub cmbFormat_SelectedIndexChanged(sender As System.Object, _
                                             e As System.EventArgs) _
              Handles cmbFormat.SelectedIndexChanged
    ' SD correction is offered only for formats 0 and 1.
    Me.chkCorrSD.Enabled = (Me.cmbFormat.SelectedIndex < 2)
    ' Once setup is over, a format change discards the images, because their size and any
    ' stretching were chosen for the old format.
    If Not init Then Return
    ClearImage()
  End Sub

  Private Sub cmbSize_SelectedIndexChanged(sender As Object, _
                                           e As System.EventArgs) _
              Handles cmbSize.SelectedIndexChanged
    UpdateSize()
  End Sub

  ''' <summary>
  ''' Maps the preview box offset from panel pixels to display pixels. For example, Left 100 in a
  ''' 360 panel for a 720 display gives 200. The result is only used to clamp the numeric boxes.
  ''' </summary>
  Private Sub CalcPosition()
    If (Me.picPreview.Image Is Nothing) Then Return
    Dim Pos As New Point()
    Pos.X = CInt(_DispSize.Width * Me.picPreview.Left / Me.pnlPreview.Width)
    Pos.Y = CInt(_DispSize.Height * Me.picPreview.Top / Me.pnlPreview.Height)
    ' Only values beyond the maximum are changed; values in range are left as they are.
    If Me.nudPosX.Maximum < Pos.X Then Me.nudPosX.Value = Me.nudPosX.Maximum
    If Me.nudPosY.Maximum < Pos.Y Then Me.nudPosY.Value = Me.nudPosY.Maximum
    ChangePreview()
  End Sub

  Private Sub btnLoadKey_Click(sender As System.Object, _
                               e As System.EventArgs _
                               ) _
              Handles btnLoadKey.Click
    With dlgOpen
      .Filter = My.Resources.SaveKeyFilter
      .FilterIndex = My.Settings.LastKeyLoad
      If .ShowDialog() = Windows.Forms.DialogResult.OK Then
        My.Settings.LastKeyLoad = .FilterIndex
        ' The old key is freed first. If the new file cannot be read, imgKey stays Nothing.
        If imgKey IsNot Nothing Then
          imgKey.Dispose()
        End If

        Try
          imgKey = New Bitmap(.FileName)
        Catch ex As Exception
          MessageBox.Show(My.Resources.NotImage, _
                          My.Resources.ReadError, _
                          MessageBoxButtons.OK)
          imgKey = Nothing
          Return
        End Try
        ' The key is widened the same way as the fill, so the two stay the same width under SD
        ' correction.
        If chkCorrSD.Checked AndAlso (cmbFormat.SelectedIndex < 2) Then
          Dim Stretched As Bitmap = StretchImage(imgKey)
          imgKey.Dispose()
          imgKey = Stretched
        End If
        ' Without a fill, the key only waits in imgKey until btnLoadFill picks it up.
        If (imgMixed IsNot Nothing) Then
          imgMixed.ReplaceKey(imgKey)
        End If
        ChangePreview()
        btnSaveFill.Enabled = False
        btnSaveKey.Enabled = False
        Me.ReadFile = True
      End If
    End With
  End Sub

  Private Sub ChangePreviewMode(sender As System.Object, _
                                e As System.EventArgs _
                                ) Handles cmbKeyMode.SelectedIndexChanged, _
                                          rbFill.CheckedChanged, _
                                          rbKey.CheckedChanged, _
                                          rbMix.CheckedChanged
    ' Loading a key makes sense only in key mode 0, the mode that uses the loaded key.
    Me.btnLoadKey.Enabled = (cmbKeyMode.SelectedIndex = 0)
    ChangePreview()
  End Sub

  ''' <summary>
  ''' Builds a bitmap the size of the current region. The radio buttons choose fill, key or mixed,
  ''' and the key mode chooses between imgMixed and imgSelf. The bitmap is drawn through a
  ''' ColorMatrix set from the key level, and the result replaces imgPreview.
  ''' </summary>
  Private Sub ChangePreview()
    Dim Bmp As Bitmap = Nothing
    ' Key mode is made 1-based here, to match the order in LogoImage.
    Dim KeyMode As Integer = cmbKeyMode.SelectedIndex + 1

    ' Nothing is drawn before UpdateSize has set a display size, or while the form is hidden.
    If _DispSize.Width = 0 Then Return
    If Not Me.Visible Then Return

    ' With no size selected the index is -1, and this makes ToMode receive 0.
    Dim PreviewBmpSize As Integer = cmbSize.SelectedIndex + 1
    If (PreviewBmpSize <= 0) Then
      PreviewBmpSize = 1
    End If
    Dim Region As Size = LGConst.ImageSize(My.Common.ToFormat(cmbFormat.SelectedIndex), _
                                           My.Common.ToMode(PreviewBmpSize - 1) _
                                           )
    ' Identity by default, so the fill view is drawn without change.
    Dim ColorMat As New ColorMatrix()

    ' The first checked radio button wins. When neither fill nor key is checked, the mixed view is
    ' drawn.
    Select Case True
      Case Me.rbFill.Checked
        If Me.imgMixed IsNot Nothing Then
          Select Case KeyMode
            Case 1
              Bmp = imgMixed.Fill
            ' Key modes 2 and 3 both show the self pair's fill.
            Case 2, 3
              Bmp = imgSelf.Fill
          End Select
        End If

      Case Me.rbKey.Checked
        Dim Key As Bitmap = Nothing
        Select Case KeyMode
          Case 1
            If (Me.imgMixed IsNot Nothing) Then
              Key = imgMixed.Key
              ' A keyless image is fully opaque, so its fill is cleared to white and shown as the
              ' key.
              If Key Is Nothing Then
                Key = imgMixed.Fill
                Using g As Graphics = Graphics.FromImage(Key)
                  g.Clear(Color.White)
                End Using
              End If
            ElseIf (imgKey IsNot Nothing) Then
              Key = New Bitmap(imgKey.Width, _
                               imgKey.Height, _
                               PixelFormat.Format24bppRgb _
                            )
              Using g As Graphics = Graphics.FromImage(Key), _
                    attr As New ImageAttributes()
                attr.SetColorMatrix(matrix)
                g.DrawImage(imgKey, _
                            New Rectangle(0, 0, imgKey.Width, imgKey.Height), _
                            0, 0, imgKey.Width, imgKey.Height, _
                            GraphicsUnit.Pixel, _
                            attr)
              End Using
            End If
          ' Key mode 3 gives no key at all, so the preview ends up hidden.
          Case 2
            If (Me.imgSelf IsNot Nothing) Then
              Key = imgSelf.Key
            End If
        End Select
        If Key IsNot Nothing Then
          ' The key is drawn at its own size onto a black canvas of the region size, so any area
          ' the key does not cover shows black.
          Bmp = New Bitmap(Region.Width, Region.Height)
          Using g As Graphics = Graphics.FromImage(Bmp)
            g.Clear(Color.Black)
            g.DrawImage(Key, _
                        New Rectangle(0, 0, Key.Width, Key.Height), _
                        0, 0, Key.Width, Key.Height, _
                        GraphicsUnit.Pixel _
                        )
          End Using
          Key.Dispose()
        End If
        ' Scales R, G and B by the key level. For example, level 50 turns white 255 into about
        ' 128.
        Dim Level As Single = CSng(Me.trkKeyLevel.Value) / 100
        For i As Integer = 0 To 2
          ColorMat(i, i) = Level
        Next
      Case Else
        Select Case KeyMode
          Case 1
            If Me.imgMixed IsNot Nothing Then Bmp = imgMixed.Mixed
          Case 2
            If Me.imgSelf IsNot Nothing Then Bmp = imgSelf.Mixed
          Case 3
            If Me.imgSelf IsNot Nothing Then Bmp = imgSelf.Fill
        End Select
        ' In the mixed view the level scales alpha instead, so level 50 halves the logo's opacity.
        ColorMat.Matrix33 = CSng(Me.trkKeyLevel.Value) / 100
    End Select
    ' With nothing to show, the preview box is hidden rather than left with an old image.
    If Bmp Is Nothing Then
      Me.picPreview.Visible = False
      Return
    End If
    Me.picPreview.Visible = True
    If imgPreview IsNot Nothing Then
      imgPreview.Dispose()
      imgPreview = Nothing
    End If
    If Bmp IsNot Nothing Then
      ' The source is drawn one to one from its top-left corner, so it is cropped to the region or
      ' padded with transparent pixels.
      imgPreview = New Bitmap(Region.Width, Region.Height)
      Using g As Graphics = Graphics.FromImage(imgPreview), _
            at As New ImageAttributes()
        at.SetColorMatrix(ColorMat)
        g.DrawImage(Bmp, _
                    New Rectangle(0, 0, Region.Width, Region.Height), _
                    0, 0, Region.Width, Region.Height, _
                    GraphicsUnit.Pixel, _
                    at _
                    )
      End Using
      Bmp.Dispose()
    End If
    Me.picPreview.Image = imgPreview

    GC.Collect()
  End Sub

  Private Sub LogoEditForm_FormClosed(sender As Object, _
                                      e As System.Windows.Forms.FormClosedEventArgs _
                                      ) Handles Me.FormClosed
    ' The SD-correction choice is kept in settings as the default for the next new logo.
    My.Settings.SDPixelRate = Me.chkCorrSD.Checked
  End Sub

  Private Sub LogoEditForm_Shown(sender As System.Object, _
                                 e As System.EventArgs _
                                 ) _
              Handles Me.Shown
    ' Sizing runs again here, because the panel size depends on the form's final size.
    UpdateSize()
    Me.btnPicture.Enabled = False
    Me.picPreview.Visible = False
    If Me.picPreview.Image IsNot Nothing Then
      ChangePreview()
      Me.btnPicture.Enabled = True
    Else
      ' With no image, the save controls are hidden.
      Me.tblSaveFile.Visible = False
      Me.btnSaveFill.Visible = False
      Me.btnSaveKey.Visible = False
      Me.lblSaveFile.Visible = False
    End If
    CalcPosition()
  End Sub

  Private Sub UpdateSize()
    Dim PreviewBmpSize As Integer = cmbSize.SelectedIndex + 1
    If (PreviewBmpSize <= 0) Then
      PreviewBmpSize = 1
    End If
    ' The display size is always the full mode of the format. The size combo only divides the
    ' preview box further down.
    Me._DispSize = FenveLia.Products.ZENNETIX.LGConst.ImageSize(My.Common.ToFormat(Me.cmbFormat.SelectedIndex), _
                                                          FenveLia.Products.ZENNETIX.Mode.Full)
    ' X stops at width minus 2, so the even X values kept elsewhere stay below the width. For
    ' example, width 720 gives a maximum of 718.
    Me.nudPosX.Maximum = Math.Max(Me._DispSize.Width - 2, 0)
    Me.nudPosY.Maximum = Math.Max(Me._DispSize.Height - 1, 0)
    Dim PointerRegion As Size
    ' Space kept for the other controls around the panel, subtracted together with the window
    ' border.
    Dim Dif As New Size(132, 112)
    PointerRegion = Me.Size - Dif - Common.BorderSize
    Dim AspectSize As Integer
    ' Formats 0 and 1 get a 4:3 panel and the others 16:9. AspectSize is the largest unit that
    ' fits. For example, room of 500 by 330 gives min(125, 110) = 110 and a panel of 440 by 330.
    If cmbFormat.SelectedIndex < 2 Then
      AspectSize = CInt(Math.Min(PointerRegion.Width / 4, PointerRegion.Height / 3))
      pnlPreview.Width = AspectSize * 4
      pnlPreview.Height = AspectSize * 3
    Else
      AspectSize = CInt(Math.Min(PointerRegion.Width / 16, PointerRegion.Height / 9))
      pnlPreview.Width = AspectSize * 16
      pnlPreview.Height = AspectSize * 9
    End If

    ' The preview box is the panel divided by size index + 1. For example, index 1 gives half the
    ' panel width and height.
    picPreview.Width = CInt(pnlPreview.ClientSize.Width / PreviewBmpSize)
    picPreview.Height = CInt(pnlPreview.ClientSize.Height / PreviewBmpSize)
    SetPreviewPos(Convert.ToInt32(nudPosX.Value), Convert.ToInt32(nudPosY.Value))
    ChangePreview()
  End Sub

  Private Sub LogoEditForm_SizeChanged(sender As Object, e As System.EventArgs) _
          Handles Me.SizeChanged
    UpdateSize()
  End Sub

  ''' <summary>
  ''' Turns a display-pixel position into a panel offset. For example, X 200 on a 720-wide display
  ''' in a 360-wide panel gives Left 100.
  ''' </summary>
  Private Sub SetPreviewPos(X As Integer, Y As Integer)
    With picPreview
      ' Keeps the divisions below from dividing by zero before a size exists, by setting the
      ' stored size to 1 by 1.
      If Me._DispSize.Width = 0 Then
        Me._DispSize.Width = 1
        Me._DispSize.Height = 1
      End If
      .Left = CInt((X * pnlPreview.ClientSize.Width) / Me._DispSize.Width)
      .Top = CInt((Y * pnlPreview.ClientSize.Height) / Me._DispSize.Height)
    End With
  End Sub

  Private Sub nudPos_ValueChanged(sender As System.Object, _
                                  e As System.EventArgs _
                                  ) Handles nudPosY.ValueChanged, _
                                            nudPosX.ValueChanged
    ' Keeps the preview box in step with typed or spun position values.
    SetPreviewPos(Convert.ToInt32(nudPosX.Value), _
                  Convert.ToInt32(nudPosY.Value) _
                  )
  End Sub

  Private Sub picPreview_MouseDown(sender As System.Object, _
                                   e As System.Windows.Forms.MouseEventArgs _
                                   ) Handles picPreview.MouseDown
    ' A second press during a drag is ignored, so the original grab point stays in place.
    If MouseMode Then Return
    MouseMode = True
    MousePos.X = e.X
    MousePos.Y = e.Y
  End Sub

  Private Sub picPreview_MouseUp(sender As System.Object, _
                                 e As System.Windows.Forms.MouseEventArgs _
                                 ) Handles picPreview.MouseUp, _
                                           pnlPreview.MouseUp
    ' The panel also ends the drag, so releasing outside the preview box still stops it.
    If MouseMode Then
      MouseMode = False
    End If
  End Sub

  Private Sub picPreview_MouseMove(sender As System.Object, _
                                   e As System.Windows.Forms.MouseEventArgs _
                                   ) Handles picPreview.MouseMove, _
                                             pnlPreview.MouseMove
    With picPreview
      Dim point As Point = e.Location ' クリックされた位置
      ' Pointer movement since the grab, in pixels of the control that raised the event.
      Dim dif As Point = point - New Size(MousePos)

      If MouseMode Then
        Dim NewPos As Point
        ' Past the left edge, X sticks at 0 and the grab point is reset, so the box does not jump
        ' when the pointer comes back.
        If (.Left + dif.X) < 0 Then
          NewPos.X = 0
          MousePos.X = e.X
        Else
          ' Past the right limit, X sticks at the maximum, with the same grab-point reset.
          If (.Right + dif.X) > (pnlPreview.ClientSize.Width + .Width) Then
            NewPos.X = Convert.ToInt32(nudPosX.Maximum)
            MousePos.X = e.X
          Else
            ' Converts the panel offset to display pixels. For example, Left 100 in a 360-wide
            ' panel for a 720-wide display gives 200.
            NewPos.X = CInt(((.Left + dif.X) * DispSize.Width) / pnlPreview.Width)
          End If
        End If
        ' The same clamping as X, applied to the top and bottom edges.
        If (.Top + dif.Y) < 0 Then
          NewPos.Y = 0
          MousePos.Y = e.Y
        Else
          If (.Bottom + dif.Y) > (pnlPreview.ClientSize.Height + .Height) Then
            NewPos.Y = Convert.ToInt32(nudPosY.Maximum)
            MousePos.Y = e.Y
          Else
            NewPos.Y = CInt(((.Top + dif.Y) * DispSize.Height) / pnlPreview.Height)
          End If
        End If

        ' Clamped again, because the scaled values can still go past the maximum.
        NewPos.X = Convert.ToInt32(Math.Min(Me.nudPosX.Maximum, NewPos.X))
        NewPos.Y = Convert.ToInt32(Math.Min(Me.nudPosY.Maximum, NewPos.Y))
        ' X is made even as in the Position setter. For example, 301 becomes 300. Setting the
        ' value also moves the box through nudPos_ValueChanged.
        nudPosX.Value = NewPos.X And &HFFFE
        nudPosY.Value = NewPos.Y
        SetPreviewPos(NewPos.X, NewPos.Y)
      End If
    End With
  End Sub

  Private Sub nudPosX_KeyUp(sender As Object, _
                            e As System.Windows.Forms.KeyEventArgs _
                            ) Handles nudPosX.KeyUp
    ' A typed value is clamped to the range at once.
    Me.nudPosX.Value = My.Common.Clip(Convert.ToInt32(Me.nudPosX.Value), 0, Convert.ToInt32(Me.nudPosX.Maximum))
    Select Case e.KeyCode
      ' Digit, editing and navigation keys keep the value as typed, so typing is not disturbed
      ' between keystrokes.
      Case Keys.D0 To Keys.D9, _
           Keys.NumPad0 To Keys.NumPad9, _
           Keys.Left, _
           Keys.Right, _
           Keys.End, _
           Keys.Delete, _
           Keys.Back, _
           Keys.ShiftKey, _
           Keys.Menu, _
           Keys.ControlKey, _
           Keys.Home

      Case Else
        ' Any other key, such as the up and down spin keys, rounds an odd X down. For example, 7
        ' becomes 6.
        Me.nudPosX.Value -= Me.nudPosX.Value Mod 2
    End Select
    Me.SetPreviewPos(Convert.ToInt32(nudPosX.Value), _
                     Convert.ToInt32(nudPosY.Value) _
                     )
  End Sub

  Private Sub nudPosY_KeyUp(sender As Object, _
                            e As System.Windows.Forms.KeyEventArgs _
                            ) Handles nudPosY.KeyUp
    ' Y is only clamped. Odd values are allowed.
    Me.nudPosY.Value = My.Common.Clip(Convert.ToInt32(Me.nudPosY.Value), 0, Convert.ToInt32(Me.nudPosY.Maximum))
    Me.SetPreviewPos(Convert.ToInt32(nudPosX.Value), _
                     Convert.ToInt32(nudPosY.Value) _
                     )
  End Sub

  Private Sub btnSaveKey_Click(sender As System.Object, _
                               e As System.EventArgs _
                               ) _
              Handles btnSaveKey.Click
    With dlgSave
      .Filter = My.Resources.SaveKeyFilter
      .FilterIndex = My.Settings.LastKeySave
      ' The default file name is the title with characters that file names cannot hold replaced,
      ' plus "_key".
      .FileName = CorrectPath(txtTitle.Text) & "_key"
      If .ShowDialog() = Windows.Forms.DialogResult.OK Then
        My.Settings.LastKeySave = .FilterIndex
        ' An image without a key of its own is opaque: its key is saved white, as the key preview
        ' shows it.
        Dim SaveImage As Bitmap = imgMixed.Key
        If SaveImage Is Nothing Then
          SaveImage = imgMixed.Fill
          Using g As Graphics = Graphics.FromImage(SaveImage)
            g.Clear(Color.White)
          End Using
        End If
        Using SaveImage
          SaveImage.Save(.FileName, _
                         Imaging.ImageFormat.Bmp
                         )
        End Using
      End If
    End With
  End Sub

  Private Sub trkKeyLevel_ValueChanged(sender As System.Object, _
                                       e As System.EventArgs _
                                       ) Handles trkKeyLevel.ValueChanged
    ' Mirrors the trackbar into the numeric box, whose handler redraws the preview.
    Me.nudKeyLevel.Value = trkKeyLevel.Value
  End Sub

  Private Sub btnSaveFill_Click(sender As System.Object, _
                                e As System.EventArgs _
                                ) _
              Handles btnSaveFill.Click
    With dlgSave
      .Filter = My.Resources.SaveFillFilter
      .FilterIndex = My.Settings.LastFillSave
      .FileName = CorrectPath(txtTitle.Text)
      If .ShowDialog() = Windows.Forms.DialogResult.OK Then
        Dim FileName As String = .FileName
        My.Settings.LastFillSave = .FilterIndex
        ' The choice follows the filter list: 1 saves the self pair's fill as BMP, 2 saves the
        ' mixed image through Targa, 3 saves it as PNG, and any other index saves the self pair's
        ' mixed image as BMP.
        Select Case .FilterIndex
          Case 1
            Using SaveImage As Bitmap = imgSelf.Fill
              SaveImage.Save(FileName, _
                             Imaging.ImageFormat.Bmp
                             )
            End Using
          Case 2
            Using SaveImage As Bitmap = imgMixed.Mixed, _
                  tga As New Targa(SaveImage)
              tga.Save(FileName, _
                       False
                       )
            End Using
          Case 3
            Using SaveImage As Bitmap = imgMixed.Mixed
              SaveImage.Save(FileName, _
                             Imaging.ImageFormat.Png
                             )
            End Using
          Case Else
            Using SaveImage As Bitmap = imgSelf.Mixed
              SaveImage.Save(FileName, _
                             Imaging.ImageFormat.Bmp
                             )
            End Using
        End Select
      End If
    End With
  End Sub

  Private Sub nudKeyLevel_ValueChanged(sender As System.Object, _
                                       e As System.EventArgs _
                                       ) Handles nudKeyLevel.ValueChanged
    ' Keeps the trackbar in step with the numeric box, then redraws.
    trkKeyLevel.Value = Convert.ToInt32(nudKeyLevel.Value)
    ChangePreview()
  End Sub

  ''' <summary>
  ''' Widens an image by a per-format ratio and leaves the height alone. For example, format 0 turns
  ''' 720 pixels into 800, format 1 turns 720 into 675, and other formats give a same-size copy.
  ''' Nothing is returned as Nothing.
  ''' </summary>
  Private Function StretchImage(image As Bitmap) As Bitmap
    Dim rect As RectangleF
    Dim ratio As Single = 1.0F
    If image Is Nothing Then Return image
    Select Case Format
      Case 0
        ratio = 200 / 180
      Case 1
        ratio = 135 / 144

      Case Else
    End Select
    rect = New RectangleF(0, _
                          0, _
                          image.Width * ratio, _
                          image.Height)
    Dim Result As New Bitmap(CInt(rect.Width), _
                             CInt(rect.Height), _
                             PixelFormat.Format32bppArgb _
                             )

    Using g As Graphics = Graphics.FromImage(Result)
      g.InterpolationMode = InterpolationMode.High
      g.DrawImage(image, rect)
    End Using
    Return Result
  End Function

  Private Function MixFillKey(fill As Bitmap, key As Bitmap, Optional leave As Boolean = False) As Bitmap
    ' A missing fill gives Nothing, and a missing key gives an unchanged copy of the fill.
    If fill Is Nothing Then Return Nothing
    If key Is Nothing Then Return New Bitmap(fill)
    If leave Then Return MixFillKeyLeave(fill, key)

    Dim fillData As Imaging.BitmapData
    Dim addr As Integer
    Dim fillbuf, keybuf As Byte()

    ' fill,key サイズ分の矩形を作成する
    ' フィルの大きさは logo_fill_XXX.bmpによる
    Dim Rect As New Rectangle( _
                                0, _
                                0, _
                                fill.Width, _
                                fill.Height)

    ReDim fillbuf(Rect.Width * Rect.Height * 4 - 1)

    ReDim keybuf(Rect.Width * Rect.Height * 4 - 1)

    ' The key is drawn at its own size onto a white canvas of the fill's size, so any part the key
    ' does not cover becomes fully opaque.
    Using tmp As New Bitmap( _
                       Rect.Width, _
                       Rect.Height, _
                       Imaging.PixelFormat.Format32bppRgb _
                           )

      Using g As Graphics = Graphics.FromImage(tmp)
        g.FillRectangle(Brushes.White, g.ClipBounds)
        If (key IsNot Nothing) Then g.DrawImage(key, _
                                         New Rectangle(0, _
                                                       0, _
                                                       key.Width, _
                                                       key.Height _
                                                       ), _
                                         New Rectangle(0, _
                                                       0, _
                                                       key.Width, _
                                                       key.Height), _
                                         GraphicsUnit.Pixel)
      End Using

      ' In this 32-bit layout each pixel is stored as bytes B, G, R, X, so keybuf(addr) is the
      ' key's blue byte.
      fillData = tmp.LockBits(Rect, _
                               Imaging.ImageLockMode.ReadOnly, _
                               Imaging.PixelFormat.Format32bppRgb _
                               )

      System.Runtime.InteropServices.Marshal.Copy(fillData.Scan0, _
                                                  keybuf, _
                                                  0, _
                                                  keybuf.Length _
                                                  )
      tmp.UnlockBits(fillData)
    End Using

    Dim Result As New Bitmap(Rect.Width, Rect.Height, PixelFormat.Format32bppArgb)
    Using g2 As Graphics = Graphics.FromImage(Result)
      ' The fill is copied into an ARGB bitmap so that its alpha byte can be written.
      g2.DrawImage(fill, Rect, Rect, GraphicsUnit.Pixel)
    End Using

    fillData = Result.LockBits(Rect, _
                               Imaging.ImageLockMode.ReadWrite, _
                               Imaging.PixelFormat.Format32bppArgb)

    ' ロックされたビットイメージ データを現在の Image オブジェクトのバッファーにコピーする。
    System.Runtime.InteropServices.Marshal.Copy(fillData.Scan0, _
                                                fillbuf, _
                                                0, _
                                                fillbuf.Length)

    ' キーデータをアルファに書き込む
    For addr = 0 To fillbuf.Length - 1 Step 4
      ' Each pixel's alpha byte, at offset 3, takes the key's blue byte. For example, key gray 128
      ' gives alpha 128.
      fillbuf(addr + 3) = keybuf(addr)
    Next addr

    System.Runtime.InteropServices.Marshal.Copy(fillbuf, _
                                                0, _
                                                fillData.Scan0, _
                                                fillbuf.Length _
                                                )
    Result.UnlockBits(fillData)

    GC.Collect()
    Return Result
  End Function

  ''' <summary>
  ''' Same as MixFillKey, except that only the area shared by fill and key gets the key's alpha. The
  ''' rest of the fill keeps its own alpha.
  ''' </summary>
  Private Function MixFillKeyLeave(fill As Bitmap, key As Bitmap) As Bitmap
    Dim Result As Bitmap
    Dim fillData As Imaging.BitmapData
    Dim buf, keybuf As Byte()
    Dim x, y As Integer
    Dim i, k As Integer
    Dim w, h As Integer
    ' The shared area. For example, a 100-wide fill and an 80-wide key give w = 80.
    w = Math.Min(fill.Width, key.Width)
    h = Math.Min(fill.Height, key.Height)
    Result = CType(fill.Clone(), Bitmap)
    Dim bounds As New Rectangle(0, 0, Result.Width, Result.Height)

    'fillbuf=result
    ReDim buf(Result.Width * Result.Height * 4 - 1)
    fillData = Result.LockBits(bounds, _
                                ImageLockMode.ReadOnly, _
                                PixelFormat.Format32bppArgb)

    System.Runtime.InteropServices.Marshal.Copy(fillData.Scan0, _
                                                buf, _
                                                0, _
                                                buf.Length)

    Result.UnlockBits(fillData)

    ReDim keybuf(key.Width * key.Height * 4 - 1)
    fillData = key.LockBits( _
                            New Rectangle(0, _
                                          0, _
                                          key.Width, _
                                          key.Height), _
                            ImageLockMode.ReadOnly, _
                            PixelFormat.Format32bppRgb _
                            )
    System.Runtime.InteropServices.Marshal.Copy(fillData.Scan0, _
                                                keybuf, _
                                                0, _
                                                keybuf.Length)

    key.UnlockBits(fillData)

    For y = 0 To h - 1
      ' Rows are stepped separately because the widths differ. Row y starts at y*400 in the fill
      ' buffer and at y*320 in the key buffer in that example.
      i = y * bounds.Width * 4
      k = y * key.Width * 4
      For x = 0 To w * 4 - 1 Step 4
        buf(i + x + 3) = keybuf(k + x)
      Next x
    Next
    fillData = Result.LockBits(bounds, _
                               ImageLockMode.WriteOnly, _
                               PixelFormat.Format32bppArgb)

    ' ロックされたビットイメージ データを現在の Image オブジェクトのバッファーにコピーする。
    System.Runtime.InteropServices.Marshal.Copy(buf, _
                                                0, _
                                                fillData.Scan0, _
                                                buf.Length)

    Result.UnlockBits(fillData)

    Return Result
  End Function

  Private Sub LogoEditForm_Load(sender As System.Object, _
                                        e As System.EventArgs _
                        ) Handles Me.Load
    ' Copies the mode names into the size combo, up to whichever list is shorter.
    For i As Integer = 0 To Math.Min(Common.ModeStrings.Length, _
                                     Me.cmbSize.Items.Count _
                                     ) - 1
      Me.cmbSize.Items(i) = Common.ModeStrings(i)
    Next
    ' An image handed in before Load (edit mode); Mono raises Load before the form is visible, so
    ' the preview is not drawn yet.
    If imgMixed Is Nothing Then
      ' A new logo takes the SD-correction default from settings. A logo handed in starts with it
      ' off.
      Me.chkCorrSD.Checked = My.Settings.SDPixelRate
    Else
      Me.chkCorrSD.Checked = False
    End If
    ' Snapshot taken for LogoChanged.
    ChgKeyMode = Me.cmbKeyMode.SelectedIndex
    ChgFmt = Me.cmbFormat.SelectedIndex
    ChgSize = Me.cmbSize.SelectedIndex
    If imgMixed IsNot Nothing Then
      ' An image handed in gets its preview drawn and its picture button enabled.
      ChangePreview()
      Me.btnPicture.Enabled = True
    Else
      Me.tblSaveFile.Visible = False
      Me.btnSaveFill.Visible = False
      Me.btnSaveKey.Visible = False
      Me.lblSaveFile.Visible = False
    End If
    ' Panel background color from settings.
    pnlPreview.BackColor = My.Settings.BackColor
    ' From here on, format and SD-correction changes discard the images.
    init = True
  End Sub

  ''' <summary>
  ''' The only place shown that turns on the format, size and index combos.
  ''' </summary>
  Public Sub EnableFormat()
    cmbFormat.Enabled = True
    cmbSize.Enabled = True
    cmbIndex.Enabled = True
  End Sub

  Friend Sub SetFreeIndex(FreeIndex As List(Of Integer))
    cmbIndex.Items.Clear()
    ' Each free index is shown 1-based and padded to 10 characters, the form the Index property
    ' parses. For example, free index 4 appears as "         5". Repeats are dropped.
    cmbIndex.Items.AddRange((From IndexItem In FreeIndex.OfType(Of Integer)() _
                            Select (IndexItem + 1).ToString(CultureInfo.InvariantCulture).PadLeft(10) _
                            Order By Index + 1).Distinct().ToArray() _
                            )
  End Sub
  ' ********************************************************************************
  ' プロシージャ名：CreateSelfKey
  '   機能：キー優先時のインナークリップダミー用キーを作成する
  '   引数：Original -> 元画像
  '       ：KeyColor -> キー色
  '   戻値：セルフキー画像
  ' ********************************************************************************
  Private Function CreateSelfKey(Original As Bitmap, _
                                 KeyColor As Color _
                                 ) As Bitmap
    'チェックインデックス
    Dim Index As Integer
    '画像データロック
    Dim BmpData As Imaging.BitmapData
    '画像範囲
    Dim Rect As New Rectangle(0, 0, Original.Width, Original.Height)
    'セルフキーを初期化
    Dim Result As New Bitmap(Rect.Width, Rect.Height, PixelFormat.Format32bppRgb)
    'イメージデータ(32bit)
    Dim ImageData(Rect.Width * Rect.Height - 1) As Integer
    'オリジナルデータロック
    BmpData = Original.LockBits(Rect, Imaging.ImageLockMode.ReadOnly, PixelFormat.Format32bppRgb)
    'オリジナルデータを読み込み
    Runtime.InteropServices.Marshal.Copy(BmpData.Scan0, ImageData, 0, ImageData.Length)
    'オリジナルデータ解放
    Original.UnlockBits(BmpData)
    'キー色のデータを回収する
    For Index = 0 To ImageData.Length - 1
      ' Alpha is forced to FF so that only RGB is compared. Pixels matching the key color become
      ' black and all others white. With black as the key color, both 0x00000000 and 0xFF000000
      ' match.
      If (ImageData(Index) Or &HFF000000) = KeyColor.ToArgb Then
        ImageData(Index) = Color.Black.ToArgb
      Else
        ImageData(Index) = Color.White.ToArgb
      End If
    Next
    'セルフキーデータへ係数を書き戻す
    BmpData = Result.LockBits(Rect, Imaging.ImageLockMode.WriteOnly, PixelFormat.Format32bppRgb)
    '係数を出力
    Runtime.InteropServices.Marshal.Copy(ImageData, 0, BmpData.Scan0, ImageData.Length)
    'ロック解放
    Result.UnlockBits(BmpData)
    'ガベージコレクション
    GC.Collect()
    'セルフキー返却
    Return Result
  End Function

  ''' <summary>
  ''' Builds a gray copy in which each pixel's three color bytes are weighted 76, 150 and 29 in
  ''' memory order and shifted right by 8. For example, (100, 100, 100) gives 100*255 &gt;&gt; 8 =
  ''' 99.
  ''' </summary>
  Private Function CreateSelfKey(original As Bitmap) As Bitmap
    '結果オブジェクト生成
    Dim result As Bitmap = New Bitmap(original.Width, original.Height, Imaging.PixelFormat.Format32bppRgb)
    'オリジナルからコピー
    Dim picdatas(result.Width * result.Height * 4 - 1) As Byte
    Dim BmpData As Imaging.BitmapData
    BmpData = original.LockBits(New Rectangle(0, 0, result.Width, result.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppRgb)
    Runtime.InteropServices.Marshal.Copy(BmpData.Scan0, picdatas, 0, picdatas.Length)
    original.UnlockBits(BmpData)
    'グレースケールにする
    Dim i As Integer
    Dim gray As Byte
    For i = 0 To picdatas.Length - 1 Step 4
      gray = CType((CInt(picdatas(i)) * 76 + CInt(picdatas(i + 1)) * 150 + CInt(picdatas(i + 2)) * 29) >> 8, Byte)
      picdatas(i) = gray
      picdatas(i + 1) = gray
      picdatas(i + 2) = gray
    Next
    BmpData = result.LockBits(New Rectangle(0, 0, result.Width, result.Height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppRgb)
    Runtime.InteropServices.Marshal.Copy(picdatas, 0, BmpData.Scan0, picdatas.Length)
    result.UnlockBits(BmpData)
    '結果オブジェクトを返す
    Return result
  End Function

  'ファイル名やタイトルに使えない文字が入力されるのを防ぐ
  Private Sub txtTitle_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
    ' Letters, digits and control keys pass. Other characters pass only if their ASCII byte is 32
    ' through 63, which covers space, digits and marks such as "-", "." and "?". Characters such
    ' as "@" and "_" are blocked.
    If Char.IsLetterOrDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
      Dim s As Byte() = System.Text.Encoding.ASCII.GetBytes(e.KeyChar)
      If s.Length <> 1 Then
        e.Handled = True
      ElseIf s(0) < 32 OrElse s(0) > 63 Then
        e.Handled = True
      End If
    End If
  End Sub

  Private Sub chkCorrSD_CheckedChanged(sender As System.Object, _
                                       e As System.EventArgs _
                                       ) Handles chkCorrSD.CheckedChanged
    ' Once setup is over, toggling SD correction discards the images, because stretching happens
    ' only when a file is read.
    If Not init Then Return
    ClearImage()
  End Sub

  ''' <summary>
  ''' Disposes all four images and resets the buttons. UpdateSize then redraws, and with no image
  ''' ChangePreview hides the preview box.
  ''' </summary>
  Private Sub ClearImage()
    If imgMixed IsNot Nothing Then
      imgMixed.Dispose()
      imgMixed = Nothing
    End If
    If imgSelf IsNot Nothing Then
      imgSelf.Dispose()
      imgSelf = Nothing
    End If
    If imgKey IsNot Nothing Then
      imgKey.Dispose()
      imgKey = Nothing
    End If
    If imgPreview IsNot Nothing Then
      imgPreview.Dispose()
      imgPreview = Nothing
    End If
    Me.picPreview.Image = Nothing
    Me.btnPicture.Enabled = False
    Me.btnSaveFill.Enabled = False
    Me.btnSaveKey.Enabled = False
    UpdateSize()
    Refresh()
  End Sub

  ''' <summary>
  ''' Every character that file names cannot hold becomes a space, and the ends are trimmed. For
  ''' example, "A/B " becomes "A B".
  ''' </summary>
  Private Shared Function CorrectPath(fileName As String) As String
    Dim fixedName As String = fileName
    For Each character As Char In IO.Path.GetInvalidFileNameChars()
      fixedName = fixedName.Replace(character, " "c)
    Next
    Return fixedName.Trim()
  End Function

  Private Sub nudPosX_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles nudPosX.Validating
    ' Leaving the box rounds an odd X down. For example, 7 becomes 6.
    nudPosX.Value -= Convert.ToInt32(nudPosX.Value) And 1
  End Sub

  Private Sub nudKeyLevel_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles nudKeyLevel.KeyUp
    Dim Level As Integer = Convert.ToInt32(nudKeyLevel.Value)
    ' Values outside 0 to 100 are ignored so the trackbar is never set out of its range.
    If Not (0 <= Level AndAlso Level <= 100) Then Return
    trkKeyLevel.Value = Level
    ChangePreview()
  End Sub
End Class
