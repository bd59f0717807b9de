' Builds a 16×16 ARGB color swatch and keeps it in m_Bitmap. A color with any opacity fills the
' whole square, while a fully transparent color shows a gray checker over transparent pixels. Both
' get a border from the given pen. Setting Color builds a new bitmap, while setting BorderPen only
' draws over the existing one.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class GifBackColorColorBitmapCreator

#Region "Fields"

  Private m_Color As Color
  Private m_BorderPen As Pen
  Private m_Bitmap As Bitmap

#End Region

#Region "Constructor"

  Public Sub New(ByVal Col As Color, ByVal BorderPen As Pen)
    MyBase.New
    m_Color = Col
    m_BorderPen = BorderPen
    CreateBitmap()
  End Sub

#End Region

#Region "Properties"

  Public ReadOnly Property Bitmap() As Bitmap
    Get
      Return m_Bitmap
    End Get
  End Property

  Public WriteOnly Property Color() As Color
    Set(ByVal value As Color)
      m_Color = value
      m_Bitmap = Nothing
      ' Callers that read Bitmap earlier keep the previous object, so only later reads see the new
      ' swatch.
      CreateBitmap()
    End Set
  End Property

  Public WriteOnly Property BorderPen() As Pen
    Set(ByVal value As Pen)
      m_BorderPen = value
      RefreshBorder()
    End Set
  End Property

#End Region

#Region "Methods"

  Private Sub CreateBitmap()
    m_Bitmap = New Bitmap(16, 16, PixelFormat.Format32bppArgb)

    Using g As Graphics = Graphics.FromImage(m_Bitmap)
      g.PageUnit = GraphicsUnit.Pixel
      g.SmoothingMode = SmoothingMode.None

      If m_Color.A = 0 Then
        Dim b As SolidBrush = New SolidBrush(System.Drawing.Color.Gray)
        ' Each 8-pixel step fills two diagonal 4-pixel squares, for example (0,0) and (4,4). The
        ' passes at 16 fall outside the bitmap.
        For x As Integer = 0 To 16 Step 8
          For y As Integer = 0 To 16 Step 8
            g.FillRectangle(b, New Rectangle(x, y, 4, 4))
            g.FillRectangle(b, New Rectangle(x + 4, y + 4, 4, 4))
          Next
        Next
        b.Dispose()
      Else
        g.Clear(m_Color)
      End If

      g.DrawRectangle(m_BorderPen, New Rectangle(0, 0, 15, 15))
    End Using
  End Sub


  Private Sub RefreshBorder()
    Using g As Graphics = Graphics.FromImage(m_Bitmap)
      g.PageUnit = GraphicsUnit.Pixel
      g.SmoothingMode = SmoothingMode.None
      g.DrawRectangle(m_BorderPen, New Rectangle(0, 0, 15, 15))
    End Using
  End Sub

#End Region

End Class
