Imports System.IO
Imports System.Drawing.Imaging

''' <summary>
''' The image rules that need no unit: FillKeyImage's split and mix, and Targa's read and write.
''' </summary>
Public Class ImageRulesTests

    Private Shared Function Argb(ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim bmp As New Bitmap(w, h, PixelFormat.Format32bppArgb)
        For y = 0 To h - 1
            For x = 0 To w - 1
                bmp.SetPixel(x, y, Color.FromArgb((x * 40 + y) Mod 256, x * 10, y * 20, 200))
            Next
        Next
        Return bmp
    End Function

    <Fact>
    Public Sub FillKeyImageSplitsAlphaIntoAGreyKey()
        Using src = Argb(6, 4), img As New FillKeyImage(src), key = img.Key, fill = img.Fill, mixed = img.Mixed
            Dim a = src.GetPixel(3, 2)
            Assert.Equal(Color.FromArgb(255, a.A, a.A, a.A), key.GetPixel(3, 2))
            Assert.Equal(Color.FromArgb(a.R, a.G, a.B).ToArgb() And &HFFFFFF, fill.GetPixel(3, 2).ToArgb() And &HFFFFFF)
            Assert.Equal(a, mixed.GetPixel(3, 2))
        End Using
        ' An image without alpha has no key, and its mix is opaque.
        Using src As New Bitmap(4, 4, PixelFormat.Format24bppRgb), img As New FillKeyImage(src), mixed = img.Mixed
            Assert.Null(img.Key)
            Assert.Equal(255, mixed.GetPixel(1, 1).A)
        End Using
    End Sub

    <Fact>
    Public Sub FillKeyImageMixesAKeyOfAnotherSize()
        Using fill As New Bitmap(10, 5), key As New Bitmap(8, 6)
            Using g = Graphics.FromImage(fill)
                g.Clear(Color.FromArgb(255, 30, 60, 90))
            End Using
            Using g = Graphics.FromImage(key)
                g.Clear(Color.FromArgb(255, 90, 150, 210))
            End Using
            Using img As New FillKeyImage(fill, key), mixed = img.Mixed
                ' The larger width and height; the key's grey mean becomes alpha, none past the key.
                Assert.Equal(New Size(10, 6), mixed.Size)
                Assert.Equal(Color.FromArgb(150, 30, 60, 90), mixed.GetPixel(2, 2))
                Assert.Equal(0, mixed.GetPixel(9, 2).A)
                img.ReplaceKey(Nothing)
                Assert.Null(img.Key)
                Using opaque = img.Mixed
                    Assert.Equal(Color.FromArgb(255, 30, 60, 90), opaque.GetPixel(2, 2))
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TargaWrittenReadsBackTheSamePixels()
        Dim file = Path.GetTempFileName()
        Try
            Using src = Argb(7, 5)
                ' Row 1 is one colour, a run in the compressed file; in the other rows every pixel
                ' differs.
                For x = 0 To 6
                    src.SetPixel(x, 1, Color.FromArgb(90, 10, 20, 30))
                Next
                For Each compress In {False, True}
                    Using tga As New Targa(src)
                        tga.Save(file, compress)
                    End Using
                    Using back As New Targa(file)
                        Assert.Equal(src.Size, back.Image.Size)
                        For Each p In {New Point(0, 0), New Point(6, 4), New Point(3, 1)}
                            Assert.Equal(src.GetPixel(p.X, p.Y), back.Image.GetPixel(p.X, p.Y))
                        Next
                    End Using
                Next
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TargaSkipsTheIdFieldAndReads24BitRowsOfAnyWidth()
        ' 3x2, 24-bit raw, origin top left, behind a 4-byte image ID: rows of 9 bytes each.
        Dim data As New List(Of Byte)({4, 0, 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 3, 0, 2, 0, 24, &H20})
        data.AddRange(Text.Encoding.ASCII.GetBytes("LOGO"))
        data.AddRange({255, 0, 0, 0, 255, 0, 0, 0, 255})
        data.AddRange({0, 0, 0, 255, 255, 255, 0, 255, 255})
        Dim file = Path.GetTempFileName()
        Try
            IO.File.WriteAllBytes(file, data.ToArray())
            Using tga As New Targa(file)
                Assert.Equal(Color.Red.ToArgb(), tga.Image.GetPixel(2, 0).ToArgb())
                Assert.Equal(Color.Black.ToArgb(), tga.Image.GetPixel(0, 1).ToArgb())
                Assert.Equal(Color.Yellow.ToArgb(), tga.Image.GetPixel(2, 1).ToArgb())
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TargaReadsRleAndFlipsABottomUpImage()
        ' 3x2, 32-bit RLE, origin bottom left: a run of three blue, then two raw pixels and one red.
        Dim data As New List(Of Byte)({0, 0, 10, 0, 0, 0, 0, 0, 0, 0, 0, 0, 3, 0, 2, 0, 32, 8})
        data.AddRange({&H82, 255, 0, 0, 255})
        data.AddRange({1, 0, 255, 0, 255, 0, 0, 0, 0})
        data.AddRange({0, 0, 0, 255, 255})
        Dim file = Path.GetTempFileName()
        Try
            IO.File.WriteAllBytes(file, data.ToArray())
            Using tga As New Targa(file)
                Assert.Equal(New Size(3, 2), tga.Image.Size)
                ' The first row in the file is the bottom row of the picture.
                Assert.Equal(Color.Blue.ToArgb(), tga.Image.GetPixel(2, 1).ToArgb())
                Assert.Equal(Color.Lime.ToArgb(), tga.Image.GetPixel(0, 0).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), tga.Image.GetPixel(2, 0).ToArgb())
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
