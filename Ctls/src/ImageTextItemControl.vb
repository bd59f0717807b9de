''' <summary>
''' Pairs the list base control with a ListItemListe. The second class paints one image-and-text
''' row: the image inset 4 pixels, a frame around it in the renderer's menu item border pen, and
''' word-ellipsised, vertically centred text to its right. Only rows meeting the clip rectangle are
''' drawn, and DisposeBitmap releases the row's image when the list drops the row.
''' </summary>
Public Class ImageTextItemControl
    Inherits ListPaintControlBase

    Public Sub New()
        MyBase.New(New ListItemListe)
    End Sub
End Class

Public Class ImageTextPaintItem
    Inherits PaintItem

    Private m_Image As System.Drawing.Image
    Private m_Text As String

    Public Sub New(ByVal Image As System.Drawing.Image, ByVal Text As String, ByVal Selected As Boolean)
        MyBase.New(Selected)
        m_Image = Image
        m_Text = Text
    End Sub

    Public Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If e.ClipRectangle.IntersectsWith(Me.Rectangle) Then
            Dim G As Graphics = e.Graphics
            G.DrawImage(m_Image, New Point(Me.Rectangle.X + 4, Me.Rectangle.Y + 4))
            ' The frame spans offsets 2 to 53, which leaves a one-pixel gap around the 48-pixel
            ' image drawn at offsets 4 to 51.
            G.DrawRectangle(Me.Control.Renderer.MenuItemBorderPen, New System.Drawing.Rectangle(Me.Rectangle.X + 2, Me.Rectangle.Y + 2, 51, 51))
            ' Text starts 60 px into the row and gets the row width minus 64, which leaves a 4 px
            ' right margin.
            Dim TextWidth As Integer = Me.Rectangle.Width - 64
            If TextWidth > 0 Then
                Dim TextFlags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.WordEllipsis
                TextRenderer.DrawText(e.Graphics, m_Text, Me.Control.Font, New System.Drawing.Rectangle(Me.Rectangle.X + 60, Me.Rectangle.Top + 2, TextWidth, Me.Rectangle.Height - 4), System.Drawing.SystemColors.ControlText, TextFlags)
            End If
        End If
    End Sub

    Public Overrides Sub DisposeBitmap()
        m_Image.Dispose()
    End Sub

End Class
