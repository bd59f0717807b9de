' Defines the abstract icon entry, which adds to an IconImageFormat the directory entry, the
' encoded image bytes and the rendered Bitmap. Create builds a PNGImage or BitmapImage from a
' format and a source bitmap. It passes only the width, plus the configured background color.
' CreatePaintItem turns an entry into a list item that shows a 48 by 48 thumbnail and the text
' from GetText.
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Ctls

Public MustInherit Class IconImage
    Inherits IconImageFormat
    Protected m_OriginalDirectory As IconDirectory
    Public ReadOnly Property OriginalDirectory() As IconDirectory
        Get
            Return m_OriginalDirectory
        End Get
    End Property
    Protected m_OriginalImageData As Byte()
    Public ReadOnly Property OriginalImageData() As Byte()
        Get
            Return m_OriginalImageData
        End Get
    End Property


    Protected m_BMP As Bitmap
    ''' <summary>
    ''' Represents the Bitmap
    ''' </summary>
    ''' <remarks>Do not change this bitmap. Must be a readonly but the macros does not allow that...</remarks>
    Public ReadOnly Property Bitmap() As Bitmap
        Get
            Return m_BMP
        End Get
    End Property
    ''' <summary>
    ''' Path.GetTempFileName creates an empty file on disk each time this initializer runs for a new
    ''' instance.
    ''' </summary>
    Public Property TempName As String = System.IO.Path.GetTempFileName

    Public Shared Function Create(ByVal Format As IconImageFormat, ByVal BaseImage As Bitmap) As IconImage
        If Format.IsPNG Then
            Return New PNGImage(Format.Width, Format.BitsPerPixel, BaseImage, My.Settings.GifBackColor)
        Else
            Return New BitmapImage(Format.Width, Format.BitsPerPixel, BaseImage, My.Settings.GifBackColor)
        End If

    End Function

    Public Function CreatePaintItem(ByVal Selected As Boolean) As PaintItem
        CreatePaintItem = New ImageTextPaintItem(Get48Thumbnail(Bitmap), GetText, Selected)
    End Function


    Private Function Get48Thumbnail(ByVal Original As Image) As Bitmap
        Dim NewImage As New Bitmap(48, 48, PixelFormat.Format32bppArgb)
        Dim G As Graphics = Graphics.FromImage(NewImage)
        G.PixelOffsetMode = PixelOffsetMode.HighQuality
        Dim TargetRect As Rectangle
        ' Images that fit are drawn with nearest-neighbor so their pixels stay sharp; larger ones
        ' are shrunk with bicubic filtering.
        If Original.Width <= 48 AndAlso Original.Height <= 48 Then
            TargetRect = Rect.GetCenterRect(48, 48, Original.Width, Original.Height)
            G.InterpolationMode = InterpolationMode.NearestNeighbor
        Else
            TargetRect = Rect.GetMatchRect(48, 48, Original.Width, Original.Height)
            G.InterpolationMode = InterpolationMode.HighQualityBicubic 'Depends on GDI, but better than low quality
        End If

        G.DrawImage(Original, TargetRect)
        G.Dispose()
        Return NewImage
    End Function

    Public Function GetText() As String
        GetText = m_BMP.Width.ToString & " x " & m_BMP.Height.ToString & vbNewLine
        Select Case BitsPerPixel
            Case 1
                GetText &= "2 Farben"
            Case 4
                GetText &= "16 Farben"
            Case 8
                GetText &= "256 Farben"
            Case 16
                GetText &= "65536 Farben"
            Case 24
                GetText &= "1,6 Mio. Farben"
            ' Uses the same labels as IconImageFormat.ToString, but reads the size from the bitmap
            ' rather than from the Width and Height properties.
            Case 32, 64 '64 von Microsoft vorgesehen aber noch nie gesehen!
                GetText &= "XP Farben"
            Case Else
                GetText &= "Unbekannte Farben"
        End Select
        If IsPNG Then GetText &= " (PNG)"
    End Function

End Class
