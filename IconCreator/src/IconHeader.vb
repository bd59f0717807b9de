''' <summary>
''' Writes and reads the three little-endian 16-bit fields that open an icon file: reserved 0, type
''' 1, and the image count.
''' </summary>
Public Class IconHeader
    Public Shared Sub Write(ByVal Writer As System.IO.BinaryWriter, ByVal ImageCount As Integer)
        Writer.Write(CUShort(0)) ' Image_Reserved
        Writer.Write(CUShort(1)) ' Image_Type
        ' CUShort throws an OverflowException for counts below 0 or above 65535.
        Writer.Write(CUShort(ImageCount)) ' Image_Count
    End Sub
    Public Shared Function Read(ByVal Reader As System.IO.BinaryReader) As Integer
        If Reader.ReadUInt16 <> 0 Then Throw New Exception("Ungültige Icon-Datei")
        If Reader.ReadUInt16 <> 1 Then Throw New Exception("Ungültige Icon-Datei")
        ' Read returns this value unchecked, so a count of 0 is also accepted.
        Return Reader.ReadUInt16 ' Image_Count
    End Function
End Class
