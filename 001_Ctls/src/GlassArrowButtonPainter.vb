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
