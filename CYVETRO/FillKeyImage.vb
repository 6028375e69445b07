Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

''' <summary>
''' Holds a fill and an optional key as separate bitmaps plus their ARGB mix. Fill, Key and Mixed
''' return new copies on each call, and the caller must dispose them.
''' </summary>
Public NotInheritable Class FillKeyImage
    Implements IDisposable


    Private imgFill, imgKey As Bitmap
    Private imgFillOrg, imgKeyOrg As Bitmap
    Private imgMixed As Bitmap

    ''' <summary>
    ''' Sets R, G and B each to the mean of the three and leaves alpha as it is. For example, (90,
    ''' 150, 210) becomes (150, 150, 150), so the key comes out grey.
    ''' </summary>
    Private ReadOnly cm As ColorMatrix = New ColorMatrix(New Single()() _
  {New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0}, _
   New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0}, _
   New Single() {1 / 3.0F, 1 / 3.0F, 1 / 3.0F, 0, 0}, _
   New Single() {0, 0, 0, 1, 0}, _
   New Single() {0, 0, 0, 0, 1}})

    ''' <summary>
    '''     Create FillKeyImage Form one image 
    ''' </summary>
    ''' <param name="image">combined image of fill and key.</param>
    Sub New(ByVal image As Bitmap)
        ' The mixed image here is the input converted to 32bpp ARGB; the fill and key are then
        ' split from it.
        imgMixed = image.Clone(New Rectangle(0, 0, image.Width, image.Height), Imaging.PixelFormat.Format32bppArgb)
        SeparateImage(image)
    End Sub

    ''' <summary>
    '''     Create FillKeyImage for two images 
    ''' </summary>
    ''' <param name="fill">fill image</param>
    ''' <param name="key">
    ''' key image.<br></br>
    ''' it is converted to monochrome(luminance) image.
    ''' if set to nothing, no key is used.
    ''' </param>
    Sub New(ByVal fill As Bitmap, ByVal key As Bitmap)
        ' The fill is kept as 24bpp, so any alpha in the given bitmap is dropped and only the key
        ' sets transparency.
        imgFillOrg = fill.Clone(New Rectangle(0, 0, fill.Width, fill.Height), Imaging.PixelFormat.Format24bppRgb)

        If key IsNot Nothing Then
            ' Each channel of the key ends up as the grey mean, so MixingImage can read any one
            ' channel as the alpha.
            imgKeyOrg = New Bitmap(key.Width, key.Height, Imaging.PixelFormat.Format32bppRgb)

            Using g As Graphics = Graphics.FromImage(imgKeyOrg)
                Using ia As New ImageAttributes()
                    ia.SetColorMatrix(cm)
                    g.DrawImage(key, New Rectangle(0, 0, key.Width, key.Height), 0, 0, key.Width, key.Height, GraphicsUnit.Pixel, ia)
                End Using
            End Using

        End If

        MixingImage(imgFillOrg, imgKeyOrg)

    End Sub

    ''' <summary>
    '''     get Fill image
    ''' </summary>
    ''' <value>fill image</value>
    Public ReadOnly Property Fill() As Bitmap
        Get
            Return imgFill.Clone()
        End Get
    End Property

    ''' <summary>
    '''     get Key image
    ''' </summary>
    ''' <value>key image</value>
    Public ReadOnly Property Key() As Bitmap
        Get
            ' Nothing when no key is held, for example after an image without alpha or after
            ' ReplaceKey(Nothing).
            Return If(imgKeyOrg Is Nothing, Nothing, imgKey.Clone())
        End Get
    End Property

    ''' <summary>
    '''     get Mixed image
    ''' </summary>
    ''' <value>mixed image</value>
    ''' <remarks>
    '''     Mixed image is ARGB form from Fill and Key.
    ''' </remarks>
    Public ReadOnly Property Mixed() As Bitmap
        Get
            Return imgMixed.Clone()
        End Get
    End Property

    ''' <summary>
    '''     create mixed image
    ''' </summary>
    ''' <param name="fill">fill image</param>
    ''' <param name="key">key image.</param>
    Private Sub MixingImage(ByVal fill As Bitmap, ByVal key As Bitmap)

        If key IsNot Nothing Then
            ' The output takes the larger width and larger height, and uncovered areas stay black.
            ' A 100x50 fill with an 80x60 key gives 100x60, and parts with no key get alpha 0.
            Dim w As Integer = Math.Max(fill.Width, key.Width)
            Dim h As Integer = Math.Max(fill.Height, key.Height)
            Dim bounds As New Rectangle(0, 0, w, h)
            imgFill = New Bitmap(w, h, Imaging.PixelFormat.Format32bppRgb)
            imgKey = New Bitmap(w, h, Imaging.PixelFormat.Format32bppRgb)
            imgMixed = New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(imgFill)
                g.Clear(Color.Black)
            End Using
            Using g As Graphics = Graphics.FromImage(imgKey)
                g.Clear(Color.Black)
            End Using
            CopyImage(fill, imgFill)
            CopyImage(key, imgKey)

            ' One Integer per pixel. Rows are packed with no padding because a 32bpp row is always
            ' w*4 bytes.
            Dim dataFill(w * h - 1) As Integer '32bpp pixels
            Dim dataKey(w * h - 1) As Integer

            Dim bmpData As BitmapData = imgFill.LockBits(bounds, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppRgb)
            Try
                Marshal.Copy(bmpData.Scan0, dataFill, 0, dataFill.Length)
            Finally
                imgFill.UnlockBits(bmpData)
            End Try

            bmpData = imgKey.LockBits(bounds, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppRgb)
            Try
                Marshal.Copy(bmpData.Scan0, dataKey, 0, dataKey.Length)
            Finally
                imgKey.UnlockBits(bmpData)
            End Try

            For i As Integer = 0 To dataFill.Length - 1
                ' Keeps the fill's B, G and R bytes and puts the key's low (blue) byte, its grey
                ' level, into alpha. For example, fill &H00336699 with key grey &H80 gives
                ' &H80336699.
                dataFill(i) = (dataFill(i) And ((255 << 16) Or (255 << 8) Or 255)) Or ((dataKey(i) And 255) << 24)
            Next

            bmpData = imgMixed.LockBits(bounds, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
            Try
                Marshal.Copy(dataFill, 0, bmpData.Scan0, dataFill.Length)
            Finally
                imgMixed.UnlockBits(bmpData)
            End Try
        Else
            ' With no key, the 24bpp fill becomes fully opaque in the mixed image.
            imgFill = fill.Clone(New Rectangle(0, 0, fill.Width, fill.Height), Imaging.PixelFormat.Format32bppRgb)
            imgMixed = fill.Clone(New Rectangle(0, 0, fill.Width, fill.Height), Imaging.PixelFormat.Format32bppArgb)

        End If
    End Sub

    ''' <summary>
    '''     Separate image to fill and key.
    ''' </summary>
    ''' <param name="image">
    '''     image should be 32bppArgb
    '''     (It may convert image to monochrome 
    '''     it perhaps used w/o Alpha channel image )
    ''' </param>
    Private Sub SeparateImage(ByVal image As Bitmap)
        ' The fill is the colour part with alpha dropped. A key is made only from ARGB or PARGB
        ' input; otherwise imgKeyOrg and imgKey stay Nothing.
        Dim Rect As New Rectangle(0, 0, image.Width, image.Height)
        imgFillOrg = image.Clone(Rect, Imaging.PixelFormat.Format24bppRgb)
        imgFill = CType(imgFillOrg.Clone(), Bitmap)

        If (image.PixelFormat = Imaging.PixelFormat.Format32bppArgb) OrElse _
           (image.PixelFormat = Imaging.PixelFormat.Format32bppPArgb) Then
            ' B, G, R, A bytes per pixel, with rows packed at width*4 bytes.
            Dim arrBGRA(Rect.Width * Rect.Height * 4 - 1) As Byte '4bpp /pixel
            imgKeyOrg = New Bitmap(Rect.Width, Rect.Height, Imaging.PixelFormat.Format24bppRgb)

            Dim bmpData As BitmapData = image.LockBits(Rect, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            Try
                Marshal.Copy(bmpData.Scan0, arrBGRA, 0, arrBGRA.Length)
            Finally
                image.UnlockBits(bmpData)
            End Try

            For i As Integer = 0 To arrBGRA.Length - 1 Step 4
                ' Copies alpha into B, G and R so the key is a grey picture of the alpha, e.g.
                ' alpha 200 gives (200, 200, 200); the alpha byte is then set opaque.
                arrBGRA(i + 0) = arrBGRA(i + 3)
                arrBGRA(i + 1) = arrBGRA(i + 3)
                arrBGRA(i + 2) = arrBGRA(i + 3)
                arrBGRA(i + 3) = 255
            Next

            ' imgKeyOrg is 24bpp but is locked as 32bppRgb, so GDI+ converts the 4-byte pixels
            ' when unlocking.
            bmpData = imgKeyOrg.LockBits(Rect, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppRgb)
            Try
                Marshal.Copy(arrBGRA, 0, bmpData.Scan0, arrBGRA.Length)
            Finally
                imgKeyOrg.UnlockBits(bmpData)
            End Try

            imgKey = CType(imgKeyOrg.Clone(), Bitmap)
        End If

    End Sub

    ''' <summary>
    ''' Copy an image to another image according min(w), min(h)
    ''' </summary>
    ''' <param name="src">source image</param>
    ''' <param name="dest">destination image</param>
    Private Shared Sub CopyImage(ByVal src As Bitmap, ByVal dest As Bitmap)
        ' Copies the top-left overlap of src into dest. Dest pixels outside the overlap are
        ' written as zero (black), not kept.
        Dim minW As Integer = Math.Min(src.Width, dest.Width)
        Dim minH As Integer = Math.Min(src.Height, dest.Height)

        Dim arrSrcBGRA(src.Width * src.Height * 4 - 1) As Byte '4bpp /pixel
        Dim arrDestBGRA(dest.Width * dest.Height * 4 - 1) As Byte

        Dim bmpData As BitmapData = src.LockBits(New Rectangle(0, 0, src.Width, src.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppRgb)
        Try
            Marshal.Copy(bmpData.Scan0, arrSrcBGRA, 0, arrSrcBGRA.Length)
        Finally
            src.UnlockBits(bmpData)
        End Try

        For y As Integer = 0 To minH - 1
            ' Each buffer is packed at its own width*4 bytes per row; for example, row 2 of a
            ' 100-wide source starts at byte 800.
            Buffer.BlockCopy(arrSrcBGRA, y * src.Width * 4, _
                             arrDestBGRA, y * dest.Width * 4, _
                             minW * 4)
        Next

        bmpData = dest.LockBits(New Rectangle(0, 0, dest.Width, dest.Height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppRgb)
        Try
            Marshal.Copy(arrDestBGRA, 0, bmpData.Scan0, arrDestBGRA.Length)
        Finally
            dest.UnlockBits(bmpData)
        End Try
    End Sub

    ''' <summary>
    '''     replace fill image.
    ''' </summary>
    ''' <param name="fillImage">fill image</param>
    Public Sub ReplaceFill(ByVal fillImage As Bitmap)
        ' The key source imgKeyOrg is kept, so the new fill is remixed with the current key. The
        ' derived bitmaps are disposed first because MixingImage replaces them.
        imgFillOrg.Dispose()
        imgFill.Dispose()
        If imgKey IsNot Nothing Then
            imgKey.Dispose()
            imgKey = Nothing
        End If
        imgMixed.Dispose()

        imgFillOrg = fillImage.Clone(New Rectangle(0, 0, fillImage.Width, fillImage.Height), Imaging.PixelFormat.Format24bppRgb)
        MixingImage(imgFillOrg, imgKeyOrg)
    End Sub

    ''' <summary>
    '''     replace key image.
    ''' </summary>
    ''' <param name="keyImage">key image</param>
    ''' <remarks>
    '''     key image is converted to monochrome(luminance) image.
    '''     if set to nothing, no key is used.
    ''' </remarks>
    Public Sub ReplaceKey(ByVal keyImage As Image)
        ' The fill source imgFillOrg is kept and fill, key and mixed are rebuilt from it. Passing
        ' Nothing removes the key, so the mix becomes the opaque fill.
        imgFill.Dispose()
        imgMixed.Dispose()
        If imgKeyOrg IsNot Nothing Then
            imgKeyOrg.Dispose()
            imgKeyOrg = Nothing
        End If
        If imgKey IsNot Nothing Then
            imgKey.Dispose()
            imgKey = Nothing
        End If

        If keyImage IsNot Nothing Then

            ' The new key goes through the same grey matrix as in the constructor.
            imgKeyOrg = New Bitmap(keyImage.Width, keyImage.Height, Imaging.PixelFormat.Format24bppRgb)

            Using g As Graphics = Graphics.FromImage(imgKeyOrg)
                Using ia As New ImageAttributes()
                    ia.SetColorMatrix(cm)
                    g.DrawImage(keyImage, New Rectangle(0, 0, keyImage.Width, keyImage.Height), 0, 0, keyImage.Width, keyImage.Height, GraphicsUnit.Pixel, ia)
                End Using
            End Using

        End If


        MixingImage(imgFillOrg, imgKeyOrg)
    End Sub

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Both constructors always set imgFillOrg, imgFill and imgMixed; only the key bitmaps may be
    ''' Nothing.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                imgFillOrg.Dispose()
                imgFillOrg = Nothing
                imgFill.Dispose()
                imgFill = Nothing
                If imgKeyOrg IsNot Nothing Then
                    imgKeyOrg.Dispose()
                    imgKeyOrg = Nothing
                End If
                If imgKey IsNot Nothing Then
                    imgKey.Dispose()
                    imgKey = Nothing
                End If
                imgMixed.Dispose()
                imgMixed = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    '''     release unmanaged recource. 
    ''' </summary>
    ''' <remarks>
    '''     This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
