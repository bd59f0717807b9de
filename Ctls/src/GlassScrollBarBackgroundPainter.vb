' Paints the scroll bar track: it clears to the active back colour, draws a lighter line on the
' left or top edge, fills two gradients across the bar that meet in the back colour at its middle,
' and draws a slightly darker line at the bottom or right end. CreateOwnBrushes derives these
' shades by shifting HSL lightness (+0.03, −0.05, −0.02) and must precede GetRectangleBrushes,
' which builds brushes sized from Area.Rectangle. Those brushes are first built by Update, a mouse
' enter or leave, or a colour-collection change. Mouse enter lightens the base with
' ControlPaint.Light, mouse leave restores it, and both re-raise as events.
Partial Public Class GlassScrollBarBackgroundPainter
    Inherits ScrollBarAreaPainter

    Private m_ActiveBackColor As Color
    Private m_LeftGradientStartColor As Color
    Private m_RightGradientEndColor As Color
    Private m_LeftPen As Pen
    Private m_BottomPen As Pen

    Private m_LeftgradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private m_RightgradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private m_LeftRect As Rectangle
    Private m_RightRect As Rectangle
    Private WithEvents m_Colors As ScrollBarColorCollection

    Public Event MouseEnter()
    Public Event MouseLeave()

    Public Sub New(ByVal Colors As ScrollBarColorCollection)
        MyBase.New()
        m_Colors = Colors
        CreateOwnBrushes(m_Colors.BackColor)
    End Sub

    Public Overrides ReadOnly Property PaintRectangle() As System.Drawing.Rectangle
        Get
            Return Area.Rectangle
        End Get
    End Property

    Public Overrides Sub OnMouseDown()

    End Sub

    Public Overrides Sub OnMouseEnter()
        CreateOwnBrushes(ControlPaint.Light(m_Colors.BackColor))
        GetRectangleBrushes()
        RaiseEvent MouseEnter()
    End Sub

    Public Overrides Sub OnMouseLeave()
        CreateOwnBrushes(m_Colors.BackColor)
        GetRectangleBrushes()
        RaiseEvent MouseLeave()
    End Sub

    Public Overrides Sub OnMouseUp()

    End Sub

    Public Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Gr As Graphics = e.Graphics

        Gr.Clear(m_ActiveBackColor)
        Dim Rect As Rectangle = Area.Rectangle

        If Area.Orientation = Orientation.Vertical Then
            Gr.DrawLine(m_LeftPen, 0, 0, 0, Rect.Height)
            Gr.FillRectangle(m_LeftgradientBrush, m_LeftRect)
            Gr.FillRectangle(m_RightgradientBrush, m_RightRect)
            Gr.DrawLine(m_BottomPen, 1, Rect.Height - 1, Rect.Width - 1, Rect.Height - 1)
        Else
            Gr.DrawLine(m_LeftPen, 0, 0, Rect.Width, 0)
            Gr.FillRectangle(m_LeftgradientBrush, m_LeftRect)
            Gr.FillRectangle(m_RightgradientBrush, m_RightRect)
            Gr.DrawLine(m_BottomPen, Rect.Width - 1, 1, Rect.Width - 1, Rect.Height - 1)
        End If
    End Sub

    Public Overrides Sub Update()
        GetRectangleBrushes()
    End Sub

    ''' <summary>
    ''' Splits the track across the bar into two halves, in the area's own coordinates: the left
    ''' (top) half fades from m_LeftGradientStartColor to the back colour, the right (bottom) half
    ''' from the back colour to m_RightGradientEndColor. The brushes are at least 1 pixel deep.
    ''' </summary>
    Private Sub GetRectangleBrushes()
        Dim Rect As Rectangle = Area.Rectangle
        If Area.Orientation = Orientation.Vertical Then
            Dim Half As Integer = Rect.Width \ 2
            m_LeftRect = New Rectangle(1, 0, Half, Rect.Height)
            m_RightRect = New Rectangle(1 + Half, 0, Math.Max(Rect.Width - 1 - Half, 0), Rect.Height)
            m_LeftgradientBrush = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Math.Max(Half + 1, 2), 1), m_LeftGradientStartColor, m_ActiveBackColor, Drawing2D.LinearGradientMode.Horizontal)
            m_RightgradientBrush = New Drawing2D.LinearGradientBrush(New Rectangle(Half, 0, Math.Max(m_RightRect.Width + 1, 2), 1), m_ActiveBackColor, m_RightGradientEndColor, Drawing2D.LinearGradientMode.Horizontal)
        Else
            Dim Half As Integer = Rect.Height \ 2
            m_LeftRect = New Rectangle(0, 1, Rect.Width, Half)
            m_RightRect = New Rectangle(0, 1 + Half, Rect.Width, Math.Max(Rect.Height - 1 - Half, 0))
            m_LeftgradientBrush = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 1, Math.Max(Half + 1, 2)), m_LeftGradientStartColor, m_ActiveBackColor, Drawing2D.LinearGradientMode.Vertical)
            m_RightgradientBrush = New Drawing2D.LinearGradientBrush(New Rectangle(0, Half, 1, Math.Max(m_RightRect.Height + 1, 2)), m_ActiveBackColor, m_RightGradientEndColor, Drawing2D.LinearGradientMode.Vertical)
        End If
    End Sub

    Private Sub m_Colors_Changed() Handles m_Colors.Changed
        CreateOwnBrushes(m_Colors.BackColor)
        GetRectangleBrushes()
    End Sub

    Private Sub CreateOwnBrushes(ByVal BaseColor As Color)
        m_ActiveBackColor = BaseColor

        Dim LightColor As Color
        Dim ScrollBarHSLColor As New HSLColor(BaseColor)
        Dim ActiveHSLColor As HSLColor

        ActiveHSLColor = New HSLColor(ScrollBarHSLColor)
        ActiveHSLColor.Lightness += 0.03
        LightColor = ActiveHSLColor.ToRGB()

        ActiveHSLColor = New HSLColor(ScrollBarHSLColor)
        ActiveHSLColor.Lightness -= 0.05
        m_LeftGradientStartColor = ActiveHSLColor.ToRGB()

        ActiveHSLColor = New HSLColor(ScrollBarHSLColor)
        ActiveHSLColor.Lightness -= 0.02
        m_RightGradientEndColor = ActiveHSLColor.ToRGB()

        If m_LeftPen IsNot Nothing Then m_LeftPen.Dispose()
        If m_BottomPen IsNot Nothing Then m_BottomPen.Dispose()
        m_LeftPen = New Pen(LightColor)
        m_BottomPen = New Pen(m_RightGradientEndColor)
    End Sub
End Class
