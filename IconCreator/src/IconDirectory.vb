''' <summary>
''' Holds one 16-byte icon directory entry: size, color count, planes, bit depth, data length and
''' data offset. It is filled either from a reader or from image values. Write emits the fields in
''' the same order and widths that the reading constructor decodes.
''' </summary>
Public Class IconDirectory
    Private m_Width As Byte
    Private m_Height As Byte
    Private m_ColorCount As Byte
    Private m_Reserved As Byte = 0
    Private m_Planes As UInt16 = 1
    Private m_BitCount As UInt16
    Public Property BitCount() As UInt16
        Get
            Return m_BitCount
        End Get
        Set(ByVal value As UInt16)
            m_BitCount = value
        End Set
    End Property

    Private m_BytesInRes As UInt32
    Public Property BytesInRes() As UInt32
        Get
            Return m_BytesInRes
        End Get
        Set(ByVal value As UInt32)
            m_BytesInRes = value
        End Set
    End Property
    Private m_ImageOffset As UInt32
    Public Property ImageOffset() As UInt32
        Get
            Return m_ImageOffset
        End Get
        Set(ByVal value As UInt32)
            m_ImageOffset = value
        End Set
    End Property

    Public Sub New(ByVal Reader As System.IO.BinaryReader)
        Dim Bytes As Byte() = New Byte(15) {}
        ' Reads exactly the 16 bytes of one entry: width, height, color count and reserved as
        ' single bytes, then two UInt16 and two UInt32 values.
        Reader.Read(Bytes, 0, 16)
        m_Width = Bytes(0)
        m_Height = Bytes(1)
        m_ColorCount = Bytes(2)
        m_Reserved = Bytes(3)
        m_Planes = BitConverter.ToUInt16(Bytes, 4)
        m_BitCount = BitConverter.ToUInt16(Bytes, 6)
        m_BytesInRes = BitConverter.ToUInt32(Bytes, 8)
        m_ImageOffset = BitConverter.ToUInt32(Bytes, 12)
    End Sub

    Public Sub New(ByVal ImageWidth As Integer, ByVal ImageHeight As Integer, ByVal ColorCount As Integer, ByVal BitmapdataSize As Integer, ByVal BitmapDataPosition As Integer, ByVal Bitcount As Integer)
        ' A width or height of 256 or more leaves the byte at 0, which the ICO format reads as
        ' 256. A color count of 256 or more likewise stays 0.
        If ImageWidth < 256 Then m_Width = CByte(ImageWidth)
        If ImageHeight < 256 Then m_Height = CByte(ImageHeight)
        If ColorCount < 256 Then m_ColorCount = CByte(ColorCount)
        m_BitCount = CUShort(Bitcount)
        m_BytesInRes = CUInt(BitmapdataSize)
        m_ImageOffset = CUInt(BitmapDataPosition)
    End Sub

    Public Sub Write(ByVal Writer As System.IO.BinaryWriter)
        Writer.Write(m_Width)
        Writer.Write(m_Height)
        Writer.Write(m_ColorCount)
        Writer.Write(m_Reserved)
        Writer.Write(m_Planes)
        Writer.Write(m_BitCount)
        Writer.Write(m_BytesInRes)
        Writer.Write(m_ImageOffset)
    End Sub

End Class
