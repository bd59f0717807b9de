' Paints one list entry with the image inset 4 pixels, a 51-pixel frame around it in the
' renderer's menu border pen, and the text to its right, vertically centered and cut with an
' ellipsis. Nothing is drawn when the clip misses the item. DisposeBitmap releases the image, so
' the item owns it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Public Class IconImagePaintItem
  Inherits Ctls.PaintItem

  Private m_Image As Image
  Private m_Text As String

  Public Sub New(ByVal Image As Image, ByVal Text As String, ByVal Selected As Boolean)
    MyBase.New(Selected)
    m_Image = Image
    m_Text = Text
  End Sub

  Public Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    MyBase.OnPaint(e)

    Dim Bounds As Rectangle = e.ClipRectangle
    If Bounds.IntersectsWith(Me.Rectangle) Then
      Dim g As Graphics = e.Graphics
      g.DrawImage(m_Image, New Point(Me.Rectangle.X + 4, Me.Rectangle.Y + 4))
      g.DrawRectangle(Control.Renderer.MenuItemBorderPen, Me.Rectangle.X + 2, Me.Rectangle.Y + 2, 51, 51)

      ' The first 64 pixels are the image column, so a 200-pixel-wide item gets 136 pixels of text
      ' starting at X+60. Items 64 pixels or narrower show no text.
      Dim TextWidth As Integer = Me.Rectangle.Width - 64
      If TextWidth > 0 Then
        Const TextFormatFlags As TextFormatFlags = System.Windows.Forms.TextFormatFlags.VerticalCenter Or _
                                                   System.Windows.Forms.TextFormatFlags.WordEllipsis
        TextRenderer.DrawText(e.Graphics, m_Text, Control.Font, New Rectangle(Me.Rectangle.X + 60, Me.Rectangle.Top + 2, TextWidth, Me.Rectangle.Height - 4), SystemColors.ControlText, TextFormatFlags)
      End If
    End If
  End Sub

  Public Overrides Sub DisposeBitmap()
    m_Image.Dispose()
  End Sub
End Class
