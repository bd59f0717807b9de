' Builds and reads the bitmap (non-PNG) images of an icon. The first constructor draws a source
' picture into a square image at 32, 8 or 4 bits per pixel. It fills the colour bits (m_XOR), the
' one-bit transparency mask (m_AND) and, for paletted depths, the palette in m_Colors. The second
' constructor unpacks those three from an existing DIB entry. Both constructors then wrap the data
' in a one-entry icon stream in memory and load it through Icon to get the preview bitmap m_BMP,
' while m_OriginalImageData and m_OriginalDirectory keep the bytes and directory entry used for
' saving.
Imports System.IO

Public Class BitmapImage
    Inherits IconImage

    ''' <summary>
    ''' Palette in index order, empty at 32 bits per pixel. GetNearColorIndex searches it, so it
    ''' must be filled before any colour is mapped.
    ''' </summary>
    Friend m_Colors As Color()

    ''' <summary>
    ''' Colour bits, stored as bottom-up rows of PadBytes each; pixels treated as transparent keep
    ''' zero bytes here.
    ''' </summary>
    Protected m_XOR As Byte()
    ''' <summary>
    ''' Transparency mask: one bit per pixel, most significant bit first, rows padded to 32 bits; a
    ''' set bit marks a transparent pixel.
    ''' </summary>
    Protected m_AND As Byte()

    ''' <summary>
    ''' Builds a Width x Width image, so Height is always set equal to Width. A Nothing BaseImage
    ''' leaves both work bitmaps blank, giving a fully transparent image.
    ''' </summary>
    Public Sub New(ByVal Width As Integer, ByVal BitsPerPixel As Integer, ByVal BaseImage As Bitmap, ByVal GifBackColor As Color)
        MyBase.Width = Width
        MyBase.Height = Width

        Me.BitsPerPixel = BitsPerPixel
        Me.IsPNG = False

        Dim pf As System.Drawing.Imaging.PixelFormat

        ' Only 32, 8 and 4 pick a format here; the format is used only to obtain a palette for 8
        ' and 4 bits.
        Select Case BitsPerPixel
            Case 32
                pf = Drawing.Imaging.PixelFormat.Format32bppArgb
            Case 8
                pf = Drawing.Imaging.PixelFormat.Format8bppIndexed
            Case 4
                pf = Drawing.Imaging.PixelFormat.Format4bppIndexed
        End Select

        Dim ColorIndizes As Dictionary(Of Color, Byte) = Nothing

        If BitsPerPixel <= 8 Then
            ' A new indexed bitmap carries a default palette for its depth, and that palette
            ' becomes the icon's palette.
            Using PaletteBitmap As New Bitmap(16, 16, pf)
                ReDim m_Colors(PaletteBitmap.Palette.Entries.Length - 1)
                For i As Integer = 0 To PaletteBitmap.Palette.Entries.Length - 1
                    m_Colors(i) = PaletteBitmap.Palette.Entries(i)
                Next
            End Using

            'Create Colzu
            ColorIndizes = New Dictionary(Of Color, Byte)
            ' cnt is the palette position; a colour listed twice keeps its first index, so lookups
            ' never return a later duplicate.
            Dim cnt As Integer = 0
            For Each c As Color In m_Colors
                If Not ColorIndizes.ContainsKey(c) Then
                    ColorIndizes.Add(c, CByte(cnt))
                End If

                cnt += 1
            Next
        Else
            ReDim m_Colors(-1) 'Empty Color Array
        End If

        ' img keeps transparency and supplies the alpha tests and the 32-bit data. img2 is drawn
        ' over GifBackColor and supplies the palette colours, so semi-transparent edges blend into
        ' that colour. DIB rows are stored bottom-up, so both are drawn upside down (the three
        ' points are where the picture's top-left, top-right and bottom-left corners land); flipping
        ' afterwards with RotateFlip is ignored by Mono's libgdiplus once a Graphics was made.
        Dim UpsideDown() As Point = {New Point(0, Width), New Point(Width, Width), New Point(0, 0)}
        Using img As New Bitmap(Width, Width, Drawing.Imaging.PixelFormat.Format32bppArgb)
            'Basis Zeichnen
            If BaseImage IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(img)
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                    g.DrawImage(BaseImage, UpsideDown, New Rectangle(0, 0, BaseImage.Width, BaseImage.Height), GraphicsUnit.Pixel)
                End Using
            End If

            ' inData holds the transparent drawing; the 24, 8 and 4 bit cases read only its alpha
            ' bytes (offset 3 of each B,G,R,A pixel).
            Dim bmpData As System.Drawing.Imaging.BitmapData = img.LockBits(New Rectangle(0, 0, Width, Width), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim scan0 As IntPtr = bmpData.Scan0
            Dim inData As Byte() = Nothing
            Dim outData As Byte() = Nothing
            ' 32bppArgb rows have no padding, so the image is Width*Width*4 bytes; 16 pixels give
            ' 1024.
            Dim size As Integer = Width * Width * 4

            ReDim inData(size - 1)
            System.Runtime.InteropServices.Marshal.Copy(scan0, inData, 0, size)

            Using img2 As New Bitmap(Width, Width, Drawing.Imaging.PixelFormat.Format32bppArgb)
                'Basis Zeichnen
                If BaseImage IsNot Nothing Then
                    Using g As Graphics = Graphics.FromImage(img2)
                        g.Clear(GifBackColor)
                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                        g.DrawImage(BaseImage, UpsideDown, New Rectangle(0, 0, BaseImage.Width, BaseImage.Height), GraphicsUnit.Pixel)
                    End Using
                End If

                ' outData supplies the B,G,R bytes of each visible pixel for the 24, 8 and 4 bit
                ' cases.
                Dim outBmpData As System.Drawing.Imaging.BitmapData = img2.LockBits(New Rectangle(0, 0, Width, Width), Drawing.Imaging.ImageLockMode.ReadOnly, Drawing.Imaging.PixelFormat.Format32bppArgb)
                Dim outScan0 As IntPtr = outBmpData.Scan0

                ReDim outData(size - 1)
                System.Runtime.InteropServices.Marshal.Copy(outScan0, outData, 0, size)

                img2.UnlockBits(outBmpData)
            End Using


            ' Bytes per XOR row, rounded up to a multiple of four. For Width 48: 32 bits gives
            ' 192, 8 bits gives 48, 4 bits gives 24. Width 20 at 4 bits rounds up to 24 pixels,
            ' which is 12 bytes.
            Dim PadBytes As Integer
            Select Case BitsPerPixel
                Case 32
                    PadBytes = Me.Width * 4
                Case 24
                    PadBytes = (((Me.Width * 3) + 3) And &HFFFFFFFC)
                Case 8
                    PadBytes = ((Me.Width + 3) And &HFFFFFFFC)
                Case 4
                    PadBytes = (((Me.Width + 7) And &HFFFFFFF8) \ 2)
            End Select

            ReDim m_XOR(PadBytes * Me.Width - 1)
            ' Mask rows are rounded up to 32 pixels: Width 48 gives 64 bits, which is 8 bytes;
            ' Width 16 gives 4 bytes.
            Dim padAnd As Integer = (((Me.Width + 31) And &HFFFFFFE0) \ 8)
            ReDim m_AND(padAnd * Me.Width - 1)

            Dim rowBase As Integer = Me.Width * 4
            Select Case BitsPerPixel
                Case 32
                    ' At 32 bits the upside-down drawing already has the XOR layout, so it is
                    ' copied straight from the locked bits, alpha included.
                    Runtime.InteropServices.Marshal.Copy(scan0, m_XOR, 0, m_XOR.Length)

                    Dim Line As Integer
                    Dim AndLine As Integer
                    For y As Integer = 0 To bmpData.Height - 1
                        Line = rowBase * y
                        AndLine = padAnd * y

                        For x As Integer = 0 To bmpData.Width - 1
                            ' Only pixels with alpha 0 get a mask bit; any alpha above 0 leaves
                            ' the pixel unmasked.
                            If m_XOR(Line + 3) = 0 Then
                                ' Pixel x falls in byte x\8 of the mask row, at bit 7-(x mod 8).
                                ' For example, x=10 sets bit &H20 of byte 1.
                                Dim bAnd As Integer = (x >> 3) + AndLine
                                m_AND(bAnd) = m_AND(bAnd) Or CByte((&H80 >> (x And 7)))
                            End If
                            Line += 4
                        Next
                    Next

                Case 24
                    For y As Integer = 0 To bmpData.Height - 1
                        Dim Line As Integer = PadBytes * y
                        Dim inIndex As Integer = rowBase * y
                        Dim AndLine As Integer = padAnd * y

                        For x As Integer = 0 To Width - 1
                            ' Alpha below 128 counts as transparent: the mask bit is set and the
                            ' colour bytes stay zero. Otherwise the blended colour from outData is
                            ' stored as B,G,R.
                            If inData(inIndex + 3) < 128 Then
                                Dim bAnd As Integer = (x >> 3) + AndLine
                                m_AND(bAnd) = m_AND(bAnd) Or CByte((&H80 >> (x And 7)))
                            Else
                                m_XOR(Line) = outData(inIndex)
                                m_XOR(Line + 1) = outData(inIndex + 1)
                                m_XOR(Line + 2) = outData(inIndex + 2)
                            End If

                            Line += 3
                            inIndex += 4
                        Next
                    Next
                Case 8
                    For y As Integer = 0 To bmpData.Height - 1
                        Dim Line As Integer = PadBytes * y
                        Dim inIndex As Integer = rowBase * y
                        Dim AndLine As Integer = padAnd * y

                        For x As Integer = 0 To Width - 1
                            If inData(inIndex + 3) < 128 Then
                                Dim bAnd As Integer = (x >> 3) + AndLine
                                m_AND(bAnd) = m_AND(bAnd) Or CByte((&H80 >> (x And 7)))
                            Else
                                ' Pixel bytes are ordered B,G,R,A, so they are passed to FromArgb
                                ' in reverse as red, green, blue.
                                m_XOR(Line) = GetNearColorIndex(Color.FromArgb(outData(inIndex + 2), outData(inIndex + 1), outData(inIndex)), ColorIndizes)
                            End If

                            Line += 1
                            inIndex += 4
                        Next
                    Next
                Case 4
                    For y As Integer = 0 To bmpData.Height - 1
                        ' Line stays at the row start in this case, because the byte is found from
                        ' x instead.
                        Dim Line As Integer = PadBytes * y
                        Dim inIndex As Integer = rowBase * y
                        Dim AndLine As Integer = padAnd * y

                        For x As Integer = 0 To Me.Width - 1
                            If inData(inIndex + 3) < 128 Then
                                Dim bAnd As Integer = (x >> 3) + AndLine
                                m_AND(bAnd) = m_AND(bAnd) Or CByte((&H80 >> (x And 7)))
                            Else
                                ' Two pixels share a byte: even x fills the high nibble and odd x
                                ' the low one. For example, x=5 writes the low nibble of byte 2.
                                ' Or-ing is enough because m_XOR starts zeroed and each nibble is
                                ' written once.
                                Dim b As Integer = (x >> 1) + Line
                                If (x And 1) = 0 Then
                                    m_XOR(b) = m_XOR(b) Or CByte((GetNearColorIndex(Color.FromArgb(outData(inIndex + 2), outData(inIndex + 1), outData(inIndex)), ColorIndizes) << 4))
                                Else
                                    m_XOR(b) = m_XOR(b) Or GetNearColorIndex(Color.FromArgb(outData(inIndex + 2), outData(inIndex + 1), outData(inIndex)), ColorIndizes)
                                End If
                            End If
                            inIndex += 4
                        Next
                    Next
            End Select
            img.UnlockBits(bmpData)
        End Using

        'm_XOR wurden in Farbpalette umgerechnet

        Dim s As New System.IO.MemoryStream
        Dim bw As BinaryWriter = New BinaryWriter(s)

        'Header
        IconHeader.Write(bw, 1)

        ' The entry places the data at byte 22 (the 6-byte header plus one 16-byte entry). The
        ' data span the 40-byte info header, 4 bytes per palette entry, and both masks.
        Dim Entry As New IconDirectory(Width, Height, m_Colors.Length, 40 + (4 * m_Colors.Length + m_XOR.Length + m_AND.Length), 22, BitsPerPixel)
        Entry.Write(bw)

        ' Height is doubled because an icon's DIB height counts the XOR rows and the mask rows
        ' together.
        Dim bmih As New BitmapInfoHeader(Width, Width * 2, m_Colors.Length, BitsPerPixel, m_XOR.Length)
        bmih.Write(bw)

        ' Palette entries are written as B,G,R followed by a zero byte.
        For i As Integer = 0 To m_Colors.Length - 1
            bw.Write(m_Colors(i).B)
            bw.Write(m_Colors(i).G)
            bw.Write(m_Colors(i).R)
            bw.Write(CByte(0))
        Next

        s.Write(m_XOR, 0, m_XOR.Length)
        s.Write(m_AND, 0, m_AND.Length)
        s.Position = 0

        ' Decoding through Icon applies the mask, and ToBitmap gives the preview m_BMP.
        Dim icon As New Icon(s, Width, Height)

        s.Dispose()

        m_BMP = icon.ToBitmap
        icon.Dispose()

        'Bytearray erzeugen
        s = New System.IO.MemoryStream

        bw = New BinaryWriter(s)

        ' The stored data repeat only the DIB part, without the icon header and entry, because
        ' SaveImages writes its own header and entries.
        bmih.Write(bw)

        For i As Integer = 0 To m_Colors.Length - 1
            bw.Write(m_Colors(i).B)
            bw.Write(m_Colors(i).G)
            bw.Write(m_Colors(i).R)
            bw.Write(CByte(0))
        Next

        s.Write(m_XOR, 0, m_XOR.Length)
        s.Write(m_AND, 0, m_AND.Length)

        m_OriginalImageData = s.ToArray()

        'Header erzeugen
        Dim ColorCount As Integer = 0
        ' The directory colour count is 16 for 4 bits and stays 0 for every other depth.
        If BitsPerPixel = 4 Then
            ColorCount = 16
        End If

        m_OriginalDirectory = New IconDirectory(m_BMP.Width, m_BMP.Height, ColorCount, m_OriginalImageData.Length, 0, BitsPerPixel)
    End Sub

    ''' <summary>
    ''' Returns the palette index closest to SCol by squared RGB distance and caches the answer in
    ''' ColorIndizes, so each distinct colour is searched only once. For example, SCol (250,0,0)
    ''' against an entry (255,0,0) gives 25. On a tie the earlier entry wins, because the test is
    ''' strict.
    ''' </summary>
    Private Function GetNearColorIndex(ByVal SCol As Color, ByVal ColorIndizes As Dictionary(Of Color, Byte)) As Byte
        If ColorIndizes.ContainsKey(SCol) Then
            Return ColorIndizes(SCol)
        End If

        Dim NearestColor As Color = Nothing
        Dim MinDistance As Integer = Integer.MaxValue
        For Each Col As Color In m_Colors
            Dim rD As Integer = CInt(Col.R) - SCol.R
            Dim gD As Integer = CInt(Col.G) - SCol.G
            Dim bD As Integer = CInt(Col.B) - SCol.B

            Dim Distance As Integer = rD * rD + gD * gD + bD * bD
            If Distance < MinDistance Then
                NearestColor = Col
                MinDistance = Distance

                ' An exact match can still reach this loop, because the dictionary compares whole
                ' Color values including alpha, while the distance uses only R, G and B.
                If 0 = Distance Then
                    Dim res As Byte = ColorIndizes(NearestColor)
                    ColorIndizes.Add(SCol, res)
                    Return res
                End If
            End If
        Next

        Dim result As Byte = ColorIndizes(NearestColor)
        ColorIndizes.Add(SCol, result)

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds an image from an existing entry. ImageData is the raw DIB (40-byte info header,
    ''' palette, XOR rows, mask rows) and is kept unchanged for saving.
    ''' </summary>
    Public Sub New(ByVal Directory As IconDirectory, ByVal ImageData As Byte())
        m_OriginalDirectory = Directory
        m_OriginalImageData = ImageData

        Dim bmpHd As New BitmapInfoHeader(ImageData)
        Width = bmpHd.biWidth
        ' biHeight counts the XOR rows and the mask rows together, so it is halved.
        Height = bmpHd.biHeight \ 2
        BitsPerPixel = bmpHd.biBitCount
        IsPNG = False

        Dim offset As Integer

        ' biClrUsed is widened to Long so the check cannot overflow; the palette it claims must
        ' fit after the 40-byte header.
        If CLng(bmpHd.biClrUsed) < 0 OrElse 40L + 4L * CLng(bmpHd.biClrUsed) > ImageData.Length Then
            Throw New InvalidDataException()
        End If

        ' Paletted depths always get a full palette of 2^bits slots (16 for 4 bits); higher depths
        ' get only the colours the header lists.
        If BitsPerPixel <= 8 Then
            ReDim m_Colors((1 << BitsPerPixel) - 1)
        ElseIf bmpHd.biClrUsed > 0 Then
            ReDim m_Colors(CInt(bmpHd.biClrUsed - 1L))
        Else
            ReDim m_Colors(-1)
        End If


        ' Number of entries actually read: biClrUsed when it is given, otherwise the full palette
        ' for paletted depths, else none. A 4-bit header that claims 20 colours is rejected below,
        ' because only 16 slots exist.
        Dim ClUsed As Integer = 0
        If bmpHd.biClrUsed > 0 Then
            ClUsed = CInt(bmpHd.biClrUsed)
        Else
            If BitsPerPixel <= 8 Then
                ClUsed = 1 << BitsPerPixel
            End If
        End If

        offset = 40 'Bitmapheaderinfo

        If ClUsed > m_Colors.Length OrElse offset + 4L * ClUsed > ImageData.Length Then
            Throw New InvalidDataException()
        End If

        For i As Integer = 0 To ClUsed - 1
            ' Palette bytes are ordered B,G,R, then a reserved byte.
            m_Colors(i) = Color.FromArgb(ImageData(offset + 2), ImageData(offset + 1), ImageData(offset))
            offset += 4
        Next

        ' XOR row length in bytes, rounded up to 32 bits. Width 48 at 4 bits is 192 bits, which is
        ' 24 bytes; Width 20 at 4 bits is 80 bits, rounded up to 96, which is 12 bytes.
        Dim PadBytes As Integer = ((Width * BitsPerPixel + 31) And &HFFFFFFE0) >> 3
        ' Long arithmetic keeps the size test from overflowing; the rows must fit in what remains
        ' after the palette.
        If Height < 0 OrElse PadBytes < 0 OrElse CLng(PadBytes) * Height > ImageData.Length - offset Then
            Throw New InvalidDataException()
        End If
        ReDim m_XOR(PadBytes * Height - 1)
        Array.Copy(ImageData, offset, m_XOR, 0, m_XOR.Length)

        offset += m_XOR.Length
        ' Mask rows hold one bit per pixel and are also padded to 32 bits.
        PadBytes = ((Width + 31) And &HFFFFFFE0) >> 3
        If PadBytes < 0 OrElse CLng(PadBytes) * Height > ImageData.Length - offset Then
            Throw New InvalidDataException()
        End If
        ReDim m_AND(PadBytes * Height - 1)
        Array.Copy(ImageData, offset, m_AND, 0, m_AND.Length)

        'Header erzeugen
        Dim s As New System.IO.MemoryStream
        Dim bw As BinaryWriter = New BinaryWriter(s)

        'Header
        IconHeader.Write(bw, 1)

        ' Wraps the unchanged DIB in a one-entry icon stream, with the data at byte 22, only so it
        ' can be decoded into m_BMP.
        Dim Entry As New IconDirectory(Width, Height, CInt(bmpHd.biClrUsed), ImageData.Length, 22, BitsPerPixel)
        Entry.Write(bw)

        bw.Write(ImageData)
        s.Position = 0

        Dim icon As New Icon(s, Width, Height)

        s.Dispose()

        m_BMP = icon.ToBitmap()
        icon.Dispose()
    End Sub
End Class
