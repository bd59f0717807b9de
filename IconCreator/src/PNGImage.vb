' Builds an icon entry stored as PNG, either by rendering a source bitmap to a square of the given
' width and depth or by loading existing PNG bytes. For 32 bits the source is simply scaled. For 8
' and 4 bits it is scaled twice, once over transparency and once over the background color. The
' two results are merged pixel by pixel, mapped to the indexed bitmap's palette through
' ColorIndexer and written straight into the bitmap memory. The finished bitmap is then saved as
' PNG, and those bytes plus a matching IconDirectory become the original data.
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public Class PNGImage
    Inherits IconImage

    Public Sub New(ByVal Width As Integer, ByVal BitsPerPixel As Integer, ByVal BaseImage As Bitmap, ByVal GifBackColor As Color)
        MyBase.Width = Width
        ' Height is set from Width, so built entries are always square.
        MyBase.Height = Width
        MyBase.BitsPerPixel = BitsPerPixel
        MyBase.IsPNG = True
        MakeBitmap(BaseImage, GifBackColor)
        'Just need to convert it into an Array...

        Dim OS As System.IO.MemoryStream = New IO.MemoryStream
        MyBase.m_BMP.Save(OS, Imaging.ImageFormat.Png)
        m_OriginalImageData = OS.ToArray
        Dim ColorCount As Integer = 0
        ' Only the 4-bit case reports 16 colors; every other depth leaves the count at 0.
        If BitsPerPixel = 4 Then ColorCount = 16
        m_OriginalDirectory = New IconDirectory(m_BMP.Width, m_BMP.Height, ColorCount, m_OriginalImageData.Length, 0, BitsPerPixel)
    End Sub

    Private Sub MakeBitmap(ByVal BaseImage As System.Drawing.Bitmap, ByVal GifBackColor As System.Drawing.Color)
        'Make Bitmap
        If BitsPerPixel = 32 Then
            m_BMP = New Bitmap(Width, Width, PixelFormat.Format32bppArgb)
            Using G As Graphics = Graphics.FromImage(m_BMP)
                G.InterpolationMode = InterpolationMode.HighQualityBilinear
                G.DrawImage(BaseImage, New Rectangle(0, 0, Width, Width), 0, 0, BaseImage.Width, BaseImage.Height, GraphicsUnit.Pixel)
            End Using
        Else
            'Alpha Channel extrahieren, oder so...
            Using iImage As Bitmap = New Bitmap(Width, Width, PixelFormat.Format32bppArgb)
                Using iGr As Graphics = Graphics.FromImage(iImage)
                    iGr.InterpolationMode = InterpolationMode.HighQualityBilinear
                    iGr.DrawImage(BaseImage, New Rectangle(0, 0, Width, Width), 0, 0, BaseImage.Width, BaseImage.Height, GraphicsUnit.Pixel)
                End Using
                ' A 32bppArgb row is Width*4 bytes, already a multiple of 4, so Width*Width*4
                ' covers the whole buffer with no padding.
                Dim bmData1 As BitmapData = iImage.LockBits(New Rectangle(0, 0, Width, Width), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Dim scan0 As IntPtr = bmData1.Scan0
                Dim bytesTotal As Integer = Width * Width * 4
                Dim alphaChannelData As Byte() = New Byte(bytesTotal - 1) {}
                Marshal.Copy(scan0, alphaChannelData, 0, bytesTotal)
                iImage.UnlockBits(bmData1)

                Using iImage2 As Bitmap = New Bitmap(Width, Width, PixelFormat.Format32bppArgb)

                    Using iGr As Graphics = Graphics.FromImage(iImage2)
                        iGr.Clear(GifBackColor)
                        iGr.InterpolationMode = InterpolationMode.HighQualityBilinear
                        iGr.DrawImage(BaseImage, New Rectangle(0, 0, Width, Width), 0, 0, BaseImage.Width, BaseImage.Height, GraphicsUnit.Pixel)
                    End Using
                    Dim bmData2 As BitmapData = iImage2.LockBits(New Rectangle(0, 0, Width, Width), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                    scan0 = bmData2.Scan0
                    Dim noAlpha As Byte() = New Byte(bytesTotal - 1) {}
                    Marshal.Copy(scan0, noAlpha, 0, bytesTotal)
                    iImage2.UnlockBits(bmData2)

                    Dim Farben As Color() = New Color(Width * Width - 1) {}
                    For i As Integer = 0 To Width * Width - 1
                        Dim Pos As Integer = i * 4
                        ' Format32bppArgb stores each pixel in memory as blue, green, red, alpha,
                        ' so Pos+3 is alpha and Pos is blue.
                        Dim bmColor As Color = Color.FromArgb( _
                            alphaChannelData(Pos + 3), _
                            alphaChannelData(Pos + 2), _
                            alphaChannelData(Pos + 1), _
                            alphaChannelData(Pos))
                        ' Opaque pixels keep their color and pixels below alpha 128 become
                        ' transparent. Half-transparent pixels take their color from the copy
                        ' drawn over GifBackColor, so their edges blend into that background
                        ' rather than keeping their raw color.
                        Select Case bmColor.A
                            Case 255
                                Farben(i) = bmColor
                            Case Is < 128
                                Farben(i) = Color.Transparent
                            Case Else
                                Farben(i) = Color.FromArgb( _
                                           noAlpha(Pos + 3), _
                                           noAlpha(Pos + 2), _
                                           noAlpha(Pos + 1), _
                                           noAlpha(Pos))

                        End Select
                    Next
                    'Wenn es soweit kommt ist die Breite eine gerade Zahl ohne Teist auf 4
                    Dim LineBreite As Integer
                    If BitsPerPixel = 8 Then
                        m_BMP = New Bitmap(Width, Width, PixelFormat.Format8bppIndexed)
                        ' Rows of an 8-bit bitmap are padded to a multiple of 4 bytes; e.g. width
                        ' 10 gives 12 bytes per row.
                        LineBreite = (Width + 3) And Not 3
                    Else
                        m_BMP = New Bitmap(Width, Width, PixelFormat.Format4bppIndexed)
                        ' Two pixels share a byte and rows are padded to 4 bytes, so the pixel
                        ' count rounds up to a multiple of 8 and is then halved; e.g. width 10
                        ' rounds to 16 pixels, which is 8 bytes.
                        LineBreite = (Width + 7) And Not 7
                        LineBreite \= 2
                    End If
                    ' Matching against the new bitmap's own default palette lets the indices be
                    ' written to it unchanged.
                    With New ColorIndexer(Farben, m_BMP.Palette.Entries)
                        Dim InColorData As Byte() = .Indizes
                        Dim OutColorData As Byte() = New Byte(LineBreite * Width - 1) {}
                        Dim LineCount As Integer = Width
                        Select Case BitsPerPixel
                            Case 8
                                For LCy As Integer = 0 To LineCount - 1
                                    Dim OPos As Integer = LineBreite * LCy
                                    Dim IPos As Integer = Width * LCy
                                    For LCx As Integer = 0 To Width - 1
                                        OutColorData(OPos) = InColorData(IPos)
                                        OPos += 1
                                        IPos += 1
                                    Next
                                Next
                            Case 4
                                For LCy As Integer = 0 To LineCount - 1
                                    Dim OPos As Integer = LineBreite * LCy
                                    Dim IPos As Integer = Width * LCy
                                    For LCx As Integer = 0 To Width - 1
                                        ' Even columns go in the high nibble and odd columns in
                                        ' the low nibble of a zero-filled byte; e.g. indices 3 and
                                        ' 10 make 0x3A.
                                        Dim BytePos As Integer = (LCx >> 1) + OPos
                                        If (LCx And 1) = 0 Then
                                            OutColorData(BytePos) = OutColorData(BytePos) Or (InColorData(IPos) << 4)
                                        Else
                                            OutColorData(BytePos) = OutColorData(BytePos) Or (InColorData(IPos))
                                        End If
                                        IPos += 1
                                    Next
                                Next
                        End Select
                        Dim Rc As New Rectangle(0, 0, Width, LineCount)
                        Dim Bmpdata As BitmapData = m_BMP.LockBits(Rc, ImageLockMode.ReadWrite, m_BMP.PixelFormat)
                        Dim Dst As IntPtr = Bmpdata.Scan0
                        ' Copying the whole buffer at once relies on the bitmap's stride being
                        ' equal to LineBreite.
                        Marshal.Copy(OutColorData, 0, Dst, OutColorData.Length)
                        m_BMP.UnlockBits(Bmpdata)
                        If .TransparentColorIndex > -1 Then
                            ' Palette returns a copy, so the changed entry only takes effect once
                            ' the palette is assigned back.
                            Dim Palette As ColorPalette = m_BMP.Palette
                            ' The slot that ColorIndexer freed becomes fully transparent, which is
                            ' how transparent pixels survive in the indexed image.
                            Palette.Entries(.TransparentColorIndex) = Color.FromArgb(0, 0, 0, 0)
                            m_BMP.Palette = Palette
                        End If
                    End With
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Loads an existing PNG entry; the bit depth comes from the directory entry rather than from
    ''' the decoded bitmap.
    ''' </summary>
    Public Sub New(ByVal Directory As IconDirectory, ByVal ImageData As Byte())
        m_OriginalDirectory = Directory
        m_OriginalImageData = ImageData
        Dim St As New System.IO.MemoryStream(ImageData)
        m_BMP = New Bitmap(St)
        Width = m_BMP.Width
        Height = m_BMP.Height
        BitsPerPixel = m_OriginalDirectory.BitCount
        IsPNG = True
        'BPP brauchen wir nicht
    End Sub

End Class
