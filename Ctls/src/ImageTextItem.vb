''' <summary>
''' List entry holding an optional image and a text. Each time a PaintItem is requested, it draws
''' the image into a new 48×48 ARGB bitmap, which stays transparent when there is no image. That
''' copy goes, with the text and selection state, to a new ImageTextPaintItem, which later disposes
''' the copy rather than the source image.
''' </summary>
Public Class ImageTextItem
    Inherits PaintableItem

    Private m_Image As System.Drawing.Image = Nothing
    Private m_Text As String

    Public Sub New(ByVal Image As System.Drawing.Image, ByVal Text As String)
        m_Image = Image
        m_Text = Text
    End Sub

    Public ReadOnly Property Image() As System.Drawing.Image
        Get
            Return m_Image
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property
    Public Overrides Function CreatePaintItem(ByVal Selected As Boolean) As PaintItem
        Return New ImageTextPaintItem(Create48PixelImage, m_Text, Selected)
    End Function

    Private Function Create48PixelImage() As System.Drawing.Image
        Dim B As New Bitmap(48, 48, Imaging.PixelFormat.Format32bppArgb)
        Dim G As Graphics = Graphics.FromImage(B)
        If m_Image IsNot Nothing Then
            G.DrawImage(m_Image, New System.Drawing.Rectangle(0, 0, 48, 48))
        End If
        G.Dispose()
        Return B
    End Function
End Class
