''' <summary>
''' The 40-byte header in front of the pixel data of a bitmap icon entry. The field order must match
''' both Write and the reading constructor.
''' </summary>
Public Class BitmapInfoHeader
    Public biSize As UInt32 = 40 'dim length as 4 bytes

    'The bitmap width in pixels can be read from the biWidth member of the
    'BITMAPINFOHEADER structure and must be a signed four-byte integer (long). 
    'Many software developers do not take this into account and simply omit the sign from this value, 
    'which should normally have no effect (incorrectly decoded BMP files may be encountered in Windows Help bitmap (*.shg) 
    'files due to the inexistence of the help bitmap file format).
    'The bitmap height in pixels can be read from the biHeight member of the BITMAPINFOHEADER structure. 
    'Normally, positive values are interpreted as a request for a bottom-up bitmap (see warning below), 
    'and negative values are interpreted as a request for a top-down bitmap (decoders may start in the 
    'top left corner and go downwards, as explained on this page). However, OS/2 (2.x) bottom-up bitmaps are forced, 
    'meaning negative values are compressed into an error code signaling an invalid parameter. 
    'Some online resources - for instance the MSDN article CreateDIBitmap Function - provide an option to read the 
    'height as a positive (unsigned) value, calling it "safer for compatibility with OS/2". 	

    Public biWidth As Int32 'The number of columns of pixels, and should be greater than zero.
    Public biHeight As Int32 'The number of rows of pixels, and should be greater than zero.

    Public biPlanes As UInt16 = 1 'The number of color planes, and must be set to 1.

    Public biBitCount As UInt16
    'Finally, but most importantly, the biBitCount member of the BITMAPINFOHEADER 
    'specifies the color depth of the bitmap, in bits per pixel (bpp), which also determines the structure 
    'and size of the palette, typically labeled BITMAPINFO->bmiColors. The number of bits per pixel may be 
    'any of the values listed in the table below:
    ' 	Color depth
    'Remarks
    ' 	Monochrome
    'As defined by MSDN, the two colors in this mode need not be respectively black and white, 
    'and the palette must not define the indexes 0 and 1 to black and white either. On the other hand, 
    'many implementations use white and black exclusively for indexes 0 and 1, respectively, either by commanding 
    'the color assignment of GDI's GetStockObject API function using the parameters WHITE_BRUSH and BLACK_BRUSH, 
    'or by setting the palette entries directly.
    ' 	4-bit rows; 16-color palette
    'In non-compressed BMPs, each row of pixel data in the bitmap image must be padded to the 
    'smallest multiple of 4 bytes able to contain it. Thus, row lengths in bytes form a series of numbers 
    'increasing in steps of 4: 0, 4, 8, 12, 16, 20, et cetera. For 4-bit images, the length in indexes, 
    'or pixels, of a row needs to be rounded up to the next multiple of 8 to obtain the length in bytes 
    '(two pixels per byte). For example, for a BMP with 4 bits per pixel and width of ten pixels, a padding 
    'of two pixels is required, which occupies one-fourth of the size of the shortest possible row of pixels 
    '(from 8 to 12). For 32-bit images no padding is required as the alignment requirements happen to be 
    'naturally satisfied (e.g. a width of 3 pixels is 3 * 32 / 8 = 12 bytes). Also, on uneven widths, the 
    'last byte in every row contains filler (unused) bits.
    ' 	8-bit rows; 256-color palette
    ' 	16-bit rows
    ' 	24-bit rows
    ' 	32-bit rows (MS Paint strips the alpha channel on loading and saving, 
    ' but other software such as pixel editors might not)

    Public biCompression As UInt32
    'The numeric labels in BMP files are elaborated from various sources, including official MSDN definitions and 
    'theoretical assumptions. Of these, two notes seem worth mentioning:
    'The BI_RLE4 and BI_RLE8 compressions are exclusive to four and eight bits images, respectively, whereas the 
    'other compression schemes are applicable to the other bit depths.
    'The BI_BITFIELDS compression supposedly followed the same principle, but adapted to the 16 and 32 bit depths, 
    'and it is thus assumed to be applicable only to 16-bit (16-bit BMPs still being very rare) and 32-bit images 
    '(BMPs are often 32-bit nowadays, as supported by Microsoft Paint). The 16-bit images may also be compressed 
    'with BI_RGB (just like their 32-bit counterparts), despite being different (15bpp instead of 16bpp).

    Public biSizeImage As UInt32
    'biSizeImage may be set to zero for uncompressed (BI_RGB) bitmaps.

    Public biXPelsPerMeter As Int32
    Public biYPelsPerMeter As Int32

    Public biClrUsed As UInt32
    Public biClrImportant As UInt32

    ''' <summary>
    ''' Reads fixed little-endian offsets, so Bytes must hold at least 40 bytes. biSize is taken
    ''' from the data, and any header fields beyond 40 bytes are ignored.
    ''' </summary>
    Public Sub New(ByVal Bytes As Byte())
        biSize = BitConverter.ToUInt32(Bytes, 0)
        biWidth = BitConverter.ToInt32(Bytes, 4)
        biHeight = BitConverter.ToInt32(Bytes, 8)
        biPlanes = BitConverter.ToUInt16(Bytes, 12)
        biBitCount = BitConverter.ToUInt16(Bytes, 14)
        biCompression = BitConverter.ToUInt32(Bytes, 16)
        biSizeImage = BitConverter.ToUInt32(Bytes, 20)
        biXPelsPerMeter = BitConverter.ToInt32(Bytes, 24)
        biYPelsPerMeter = BitConverter.ToInt32(Bytes, 28)
        biClrUsed = BitConverter.ToUInt32(Bytes, 32)
        biClrImportant = BitConverter.ToUInt32(Bytes, 36)
    End Sub

    ''' <summary>
    ''' Leaves biSize 40, planes 1, compression 0 (BI_RGB) and the resolutions 0. In icon entries
    ''' biHeight normally covers colour and mask rows together, twice the image height. Here it is
    ''' stored exactly as given.
    ''' </summary>
    Public Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal ColorCount As Integer, ByVal BitCount As Integer, ByVal SizeImage As Integer)
        Me.biWidth = Width
        Me.biHeight = Height
        ' A colour count of 0 means the full palette for the bit count.
        Me.biClrUsed = ColorCount
        Me.biBitCount = BitCount
        Me.biSizeImage = SizeImage
    End Sub

    ''' <summary>
    ''' BinaryWriter writes little-endian in the same order as the read offsets. The sizes
    ''' 4+4+4+2+2+4+4+4+4+4+4 add up to 40 bytes.
    ''' </summary>
    Public Sub Write(ByVal writer As System.IO.BinaryWriter)
        writer.Write(biSize)
        writer.Write(biWidth)
        writer.Write(biHeight)
        writer.Write(biPlanes)
        writer.Write(biBitCount)
        writer.Write(biCompression)
        writer.Write(biSizeImage)
        writer.Write(biXPelsPerMeter)
        writer.Write(biYPelsPerMeter)
        writer.Write(biClrUsed)
        writer.Write(biClrImportant)
    End Sub

End Class
