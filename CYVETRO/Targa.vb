Option Strict On

Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Reads and writes Truevision TGA images, holding the picture as a Bitmap that the instance owns
''' and disposes. Loading from a file reads the packed 18-byte header and skips the image ID. It
''' then reads raw or run-length pixels through DecodeRLE, copies them row by row into a 24- or
''' 32-bit bitmap and turns the bitmap to match the origin bits of the descriptor. Save goes the
''' other way: it always writes a 32-bit true-color image with a top-left origin, compressed by
''' EncodeRLE when asked, followed by the 26-byte version 2 footer. Header and footer pass through
''' unmanaged memory with Marshal, so their bytes follow the packed layout.
''' </summary>
Public Class Targa
    Implements IDisposable

    ''' <summary>
    ''' Pack:=1 keeps the fields back to back, so Marshal.SizeOf gives the 18 bytes of a TGA header
    ''' and each UInt16 falls at its file offset; ImageType takes one byte because the enum is
    ''' declared As Byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Private Structure TargaHeader
        Public ID As Byte
        Public ColorMapType As Byte
        Public ImageType As ImageType
        Public ColorPalletNo As UInt16
        Public ColorPalletUsed As UInt16
        Public ColorPalletBit As Byte
        Public X As UInt16
        Public Y As UInt16
        Public Width As UInt16
        Public Height As UInt16
        Public Pixels As Byte
        Public DescType As Byte
    End Structure
    ''' <summary>
    ''' Packed to 26 bytes: two 4-byte offsets, the 16-byte signature marshaled inline by
    ''' ByValArray, then the period and the terminating zero.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Private Structure TargaFooter
        Public ExtensionOffset As Integer
        Public Developer As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public Signature As Byte()
        Public ReservedChar As Byte
        Public ZeroTerm As Byte
    End Structure
    Private Enum ImageType As Byte
        NoImage = &H0
        ColorMap = &H1
        TureColor = &H2
        MonoColor = &H3
        ColorMapRLE = &H9
        TureColotRLE = &HA
        MonoColorRLE = &HB
    End Enum

    ''' <summary>
    ''' 表示ヘッダー
    ''' </summary>
    Private _header As TargaHeader
    ''' <summary>
    ''' TGA画像
    ''' </summary>
    Private _image As Bitmap
    ''' <summary>
    ''' オブジェクトが破棄された
    ''' </summary>
    ''' <remarks></remarks>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' RLE方式をデコードして、展開した画像を返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DecodeRLE(ByVal stream As Stream, ByVal width As Integer, ByVal height As Integer, ByVal pixels As Integer) As Byte()
        Dim temp As Byte()
        Dim i As Integer
        ' Expected length of the decoded data in bytes; for a 4x2 image of 4-byte pixels it is 32,
        ' and decoding stops once the list reaches it.
        Dim size As Integer = width * height * pixels

        Dim result As New List(Of Byte)
        Do
            ' Each packet starts with one byte: the high bit marks a run, and the low seven bits
            ' hold a count less one.
            i = stream.ReadByte
            If i = -1 Then Throw New ApplicationException
            If i > 127 Then
                temp = New Byte(pixels - 1) {}
                stream.Read(temp, 0, temp.Length)
                ' A run byte of 0x83 (131) gives 131 - 127 = 4 copies of the single pixel read
                ' above; the inner loop runs at least once, since the smallest run byte, 128,
                ' gives 1.
                i -= 127
                Do
                    result.AddRange(temp)
                    i -= 1
                Loop While i <> 0
            Else
                ' A raw byte i is followed by i + 1 literal pixels, so 0x02 with 3-byte pixels
                ' reads 9 bytes.
                temp = New Byte(((i + 1) * pixels) - 1) {}
                stream.Read(temp, 0, temp.Length)
                result.AddRange(temp)
            End If
        Loop While result.Count < size
        ' The last packet may overshoot the expected size; the surplus is dropped so the result is
        ' exactly width * height * pixels bytes.
        If result.Count > size Then result.RemoveRange(size, result.Count - size)
        Return result.ToArray
    End Function
    ''' <summary>
    ''' Encodes 32-bit pixels as RLE, row by row, in packets of at most 128 pixels: a run of equal
    ''' pixels becomes one run packet, the pixels between runs raw packets.
    ''' </summary>
    Private Shared Function EncodeRLE(ByVal data As Byte(), ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim result As New List(Of Byte)
        For y As Integer = 0 To height - 1
            Dim x As Integer = 0
            Do While x < width
                ' p indexes the pixel, each taking 4 bytes in data; packets never cross a row end,
                ' since x stops at width.
                Dim p As Integer = y * width + x
                Dim count As Integer = 1
                ' Pixels are compared as whole 32-bit values, so all four channels must match; 128
                ' is the most one packet byte can count.
                Do While x + count < width AndAlso count < 128 AndAlso BitConverter.ToInt32(data, (p + count) * 4) = BitConverter.ToInt32(data, p * 4)
                    count += 1
                Loop
                If count > 1 Then
                    ' Run header is 127 + count, so 2 to 128 equal pixels give 129 to 255; one
                    ' pixel value follows.
                    result.Add(CByte(127 + count))
                    result.AddRange(New ArraySegment(Of Byte)(data, p * 4, 4))
                Else
                    ' Raw pixels up to the next two equal ones.
                    Do While x + count < width AndAlso count < 128 AndAlso Not (x + count + 1 < width AndAlso BitConverter.ToInt32(data, (p + count) * 4) = BitConverter.ToInt32(data, (p + count + 1) * 4))
                        count += 1
                    Loop
                    ' Raw header is count - 1 (0 to 127), followed by the count pixels as they
                    ' stand.
                    result.Add(CByte(count - 1))
                    result.AddRange(New ArraySegment(Of Byte)(data, p * 4, count * 4))
                End If
                x += count
            Loop
        Next
        Return result.ToArray
    End Function
    Public Sub Save(ByVal filename As String, Optional ByVal compress As Boolean = False)
        Dim data() As Byte
        Dim header As TargaHeader
        header.ID = 0
        header.ColorMapType = 0
        ' Type 10 marks run-length true color and type 2 uncompressed; both are written at 32 bits
        ' per pixel.
        If compress Then
            header.ImageType = ImageType.TureColotRLE
        Else
            header.ImageType = ImageType.TureColor
        End If

        header.ColorPalletNo = 0
        header.ColorPalletUsed = 0
        header.ColorPalletBit = 0
        header.X = 0
        header.Y = 0
        header.Width = CType(_image.Width, UInt16)
        header.Height = CType(_image.Height, UInt16)
        header.Pixels = 32
        ' 0x28 sets the top-left origin bit (0x20), matching the top-down rows of a locked bitmap,
        ' and gives 8 alpha bits per pixel.
        header.DescType = &H28

        ReDim data(Marshal.SizeOf(header) - 1)

        ' StructureToPtr lays the header out packed in unmanaged memory; the buffer is freed even
        ' if marshaling throws.
        Dim p As IntPtr = Marshal.AllocHGlobal(data.Length)
        Try
            Marshal.StructureToPtr(header, p, True)
            Marshal.Copy(p, data, 0, data.Length)
        Finally
            Marshal.FreeHGlobal(p)
        End Try

        Using fs As FileStream = File.Create(filename)
            fs.Write(data, 0, data.Length)

            ' A 32-bit row has no padding, so the whole image is width * height * 4 bytes, copied
            ' from Scan0 in one call.
            ReDim data(_image.Width * _image.Height * 4 - 1)
            ' Locking as Format32bppArgb converts any source format; in memory each pixel's bytes
            ' are blue, green, red, alpha, the channel order TGA stores.
            Dim bitmapData As System.Drawing.Imaging.BitmapData = _image.LockBits(New Rectangle(0, 0, _image.Width, _image.Height), System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Marshal.Copy(bitmapData.Scan0, data, 0, data.Length)
            _image.UnlockBits(bitmapData)
            ' Compression works on the locked 32-bit buffer, so the 4-byte pixel size that
            ' EncodeRLE assumes holds.
            If compress Then data = EncodeRLE(data, _image.Width, _image.Height)
            fs.Write(data, 0, data.Length)

            Dim footer As TargaFooter
            footer.ExtensionOffset = 0
            footer.Developer = 0
            footer.Signature = New Byte(15) {}
            ' The signature fills all 16 bytes with no terminator; the period and zero after it
            ' complete the footer that marks a version 2 file.
            Array.Copy(Encoding.ASCII.GetBytes("TRUEVISION-XFILE"), footer.Signature, footer.Signature.Length)
            footer.ReservedChar = Encoding.ASCII.GetBytes(".")(0)
            footer.ZeroTerm = 0

            ReDim data(Marshal.SizeOf(footer) - 1)

            p = Marshal.AllocHGlobal(data.Length)
            Try
                Marshal.StructureToPtr(footer, p, True)
                Marshal.Copy(p, data, 0, data.Length)
            Finally
                Marshal.FreeHGlobal(p)
            End Try

            fs.Write(data, 0, data.Length)

            fs.Close()
        End Using
    End Sub
    ''' <summary>
    ''' BitmpaオブジェクトをTGAファイルに変換して返します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Image() As Bitmap
        Get
            ' The bitmap itself is returned, not a copy, so it is disposed along with this
            ' instance.
            Return _image
        End Get
    End Property

    ''' <summary>
    ''' 32bitBitmapを作成
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Width As UInt16, ByVal Height As UInt16)
        _header.ImageType = ImageType.TureColor
        _header.X = 0
        _header.Y = 0
        _header.Width = Width
        _header.Height = Height
    End Sub

    ''' <summary>
    ''' TGAファイルを読み込む
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal filename As String)
        Dim data() As Byte
        Dim p As IntPtr
        Dim headsize As Integer

        Using fs As FileStream = File.OpenRead(filename)

            ' This is 18 bytes for the packed header; a shorter file is rejected before anything
            ' is read.
            headsize = Marshal.SizeOf(_header)
            If headsize > fs.Length Then Throw New ArgumentException

            ReDim data(headsize - 1)
            fs.Read(data, 0, data.Length)
            p = Marshal.AllocHGlobal(headsize)
            Try
                Marshal.Copy(data, 0, p, headsize)
                _header = CType(Marshal.PtrToStructure(p, GetType(TargaHeader)), TargaHeader)
            Finally
                Marshal.FreeHGlobal(p)
            End Try
            ' The image ID field, ID bytes long, lies between the header and the pixels.
            fs.Seek(_header.ID, SeekOrigin.Current)

            'イメージファイルタイプ見る
            If _header.ImageType = ImageType.NoImage Then Throw New ArgumentException

            '画像ファイル用意
            Select Case _header.Pixels
                ' Pixels holds bits per pixel: only 24 (0x18) and 32 (0x20) are accepted, and the
                ' bitmap format matches so rows copy byte for byte.
                Case &H18   '24bitRGBカラー
                    _image = New Bitmap(_header.Width, _header.Height, Imaging.PixelFormat.Format24bppRgb)
                Case &H20   '32bitARGBカラー
                    _image = New Bitmap(_header.Width, _header.Height, Imaging.PixelFormat.Format32bppArgb)
                Case Else
                    Throw New NotSupportedException
            End Select

            Select Case _header.ImageType
                Case ImageType.TureColor
                    ' Uncompressed size is width * height * bits >> 3; for example, 100 x 50 at 24
                    ' bits gives 120000 >> 3 = 15000 bytes.
                    ReDim data((_image.Width * _image.Height * _header.Pixels >> 3) - 1)
                    fs.Read(data, 0, data.Length)
                Case ImageType.TureColotRLE
                    ' The RLE decoder counts in bytes per pixel, so the bit count is divided by 8.
                    data = DecodeRLE(fs, _image.Width, _image.Height, _header.Pixels >> 3)
            End Select

            If data.Length = 0 Then Throw New NotSupportedException
            fs.Close()
        End Using

        'データをビットマップにコピーする
        Dim ibd As System.Drawing.Imaging.BitmapData
        ibd = _image.LockBits(New Rectangle(0, 0, _image.Width, _image.Height), Imaging.ImageLockMode.WriteOnly, _image.PixelFormat)
        Try
            ' Rows are packed in the file, but each starts Stride bytes after the last in the bitmap,
            ' which pads a 24-bit row to a multiple of four bytes.
            Dim rowLength As Integer = (_image.Width * _header.Pixels) >> 3
            ' For a 10-pixel 24-bit row, 30 bytes are copied and the next row starts 32 bytes on.
            For y As Integer = 0 To _image.Height - 1
                Marshal.Copy(data, y * rowLength, IntPtr.Add(ibd.Scan0, y * ibd.Stride), rowLength)
            Next
        Finally
            _image.UnlockBits(ibd)
        End Try

        '回転
        Select Case _header.DescType And &H30
            ' Bits 4 and 5 of the descriptor give the origin corner: 0x00 bottom-left needs a
            ' vertical flip, 0x10 bottom-right a half turn, 0x30 top-right a horizontal flip, and
            ' 0x20 top-left already matches the bitmap.
            Case &H0
                _image.RotateFlip(RotateFlipType.RotateNoneFlipY)
            Case &H10
                _image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case &H30
                _image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End Select

    End Sub

    ''' <summary>
    ''' BitmapをTarga形式でキャプチャする
    ''' </summary>
    ''' <param name="Image"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Image As Bitmap)
        ' The clone belongs to this instance, so disposing the Targa leaves the caller's bitmap
        ' alone; _header is not filled here, since Save builds its own.
        _image = CType(Image.Clone, Bitmap)
    End Sub

    ''' <summary>
    ''' The bitmap is released only when disposing is True; disposedValue makes a second call do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' モードレス オブジェクトの状態を解放します
                _image.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' No finalizer is left to run once Dispose has freed the bitmap.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
