Imports System.Drawing.Drawing2D

Public Class GlassArrowButtonPainter
    Inherits GlassButtonPainter

    Private m_IsTopOrLeft As Boolean = False

    Private m_ArrowPath As GraphicsPath
    Private m_ArrowBrush As PathGradientBrush

    Private m_PathPen As Pen

    Public Sub New(ByVal Colors As ScrollBarColorCollection, ByVal IsVisibleAtStart As Boolean, ByVal IsTopOrLeftArrow As Boolean)
        MyBase.New(Colors, IsVisibleAtStart)
        Me.m_IsTopOrLeft = IsTopOrLeftArrow

        m_PathPen = New Pen(Color.FromArgb(100, Color.White), 2)
        m_PathPen.LineJoin = LineJoin.Round
    End Sub

    ''' <summary>
    ''' Width and height minus 1 keep the right and bottom edges inside the area, and the inflate
    ''' leaves a 1-pixel margin, e.g. 17×17 at (0,0) gives (1,1,14,14).
    ''' </summary>
    Public Overrides Function GetButtonRectangle() As System.Drawing.Rectangle
        Dim R As Rectangle = Area.Rectangle
        Dim Rect As Rectangle = New Rectangle(R.X, R.Y, R.Width - 1, R.Height - 1)
        Rect.Inflate(-1, -1)

        Return Rect
    End Function

    ''' <summary>
    ''' A triangle in the middle of the button, pointing up (left) on the top button and down
    ''' (right) on the bottom one. Its brush runs from the symbol white in the centre to the active
    ''' colour at the corners. At least 2 pixels wide, so the brush never gets an empty path.
    ''' </summary>
    Public Overrides Sub GetSymbol()
        Dim CX As Single = m_ButtonRect.X + m_ButtonRect.Width / 2.0F
        Dim CY As Single = m_ButtonRect.Y + m_ButtonRect.Height / 2.0F
        Dim Half As Single = Math.Max(Math.Min(m_ButtonRect.Width, m_ButtonRect.Height) / 4.0F, 2.0F)
        ' Tip first, then the two ends of the base.
        Dim Tip As Single = -Half / 2
        If Not m_IsTopOrLeft Then Tip = Half / 2
        Dim Points() As PointF
        If Area.Orientation = Orientation.Vertical Then
            Points = New PointF() {New PointF(CX, CY + Tip), New PointF(CX + Half, CY - Tip), New PointF(CX - Half, CY - Tip)}
        Else
            Points = New PointF() {New PointF(CX + Tip, CY), New PointF(CX - Tip, CY + Half), New PointF(CX - Tip, CY - Half)}
        End If
        m_ArrowPath = New GraphicsPath
        m_ArrowPath.AddPolygon(Points)
        m_ArrowBrush = New PathGradientBrush(m_ArrowPath)
        m_ArrowBrush.CenterColor = m_SymbolWhite
        m_ArrowBrush.SurroundColors = New Color() {m_ActiveColor}
    End Sub

    Public Overrides Sub PaintSymbol(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Gr As Graphics = e.Graphics

        Gr.SmoothingMode = SmoothingMode.AntiAlias
        Gr.DrawPath(m_PathPen, m_ArrowPath)
        Gr.SmoothingMode = SmoothingMode.None

        ' Opaque white goes under the gradient fill, so its transparent parts show white rather
        ' than the button.
        Gr.FillPath(Brushes.White, m_ArrowPath)
        Gr.FillPath(m_ArrowBrush, m_ArrowPath)

        Gr.SmoothingMode = SmoothingMode.Default
    End Sub
End Class
