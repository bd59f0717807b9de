' Paints a glass-style scroll bar button and fades its colour on mouse and visibility changes.
' Update lays the button out from GetButtonRectangle, then GetAllBrushes derives every colour from
' m_ActiveColor and ends, through GetRectangleDependentBrushes, in the subclass's GetSymbol, so
' Update must run before the first OnPaint. Each colour change starts a fresh ColorTimer whose
' ticks set m_ActiveColor, rebuild the brushes and invalidate the area.
Imports System.Drawing.Drawing2D

Partial Public MustInherit Class GlassButtonPainter
    Inherits ScrollBarAreaPainter
    Private Enum Corners
        LeftTop
        RightTop
        LeftBottom
        RightBottom
    End Enum



    ''' <summary>
    ''' GetSymbol runs at the end of every brush rebuild, after m_ButtonRect and m_SymbolWhite are
    ''' current; PaintSymbol draws last in OnPaint.
    ''' </summary>
    Public MustOverride Sub GetSymbol()
    Public MustOverride Function GetButtonRectangle() As Rectangle
    Public MustOverride Sub PaintSymbol(ByVal e As PaintEventArgs)

    Private WithEvents m_Colors As ScrollBarColorCollection
    Friend m_ActiveColor As Color
    Private m_ActiveBrush As SolidBrush
    ''' <summary>
    ''' Either 255 or 0; the resting alpha used at construction, by SetInVisible and on
    ''' colour-collection changes.
    ''' </summary>
    Private m_StartAlpha As Integer = 255
    Private m_ButtonDarkColor As Color
    Friend m_SymbolWhite As Color

    ''' <summary>
    ''' Replaced on every ChangeColors call; being WithEvents, assigning it moves the Color_Changed
    ''' handler to the new timer, so only the latest fade drives the colour.
    ''' </summary>
    Private WithEvents m_ColTimer As ColorTimer

    Private m_WhiteBrush As SolidBrush
    Private m_HighlightBrush As SolidBrush
    Private m_GrayBrush As SolidBrush
    Private m_ButtonBorderPen As Pen

    Friend m_ButtonRect As Rectangle
    Private m_ButtonPath As GraphicsPath
    Private m_GrayPath As GraphicsPath

    Private m_RectLT As Rectangle
    Private m_RectRT As Rectangle
    Private m_RectLB As Rectangle
    Private m_RectRB As Rectangle
    Private m_RectL As Rectangle
    Private m_RectR As Rectangle
    Private m_RectB As Rectangle
    Private m_RectT As Rectangle
    Private m_ColorRect As Rectangle
    Private m_HighlightRect As Rectangle

    Private m_BrushLT As PathGradientBrush
    Private m_BrushRT As PathGradientBrush
    Private m_BrushLB As PathGradientBrush
    Private m_BrushRB As PathGradientBrush

    Private m_BrushL As LinearGradientBrush
    Private m_BrushR As LinearGradientBrush
    Private m_BrushB As LinearGradientBrush
    Private m_BrushT As LinearGradientBrush

    ''' <summary>
    ''' The solid brushes and pen start white and are recoloured in place by GetAllBrushes; the
    ''' first ColorTimer is never started and only gives ChangeColors something to stop.
    ''' </summary>
    Public Sub New(ByVal Colors As ScrollBarColorCollection, ByVal IsVisibleAtStart As Boolean)
        MyBase.New()
        m_Colors = Colors
        If Not IsVisibleAtStart Then
            m_StartAlpha = 0
        End If
        m_ActiveColor = Color.FromArgb(m_StartAlpha, m_Colors.ForeColor)

        m_WhiteBrush = New SolidBrush(Color.White)
        m_GrayBrush = New SolidBrush(Color.White)
        m_ActiveBrush = New SolidBrush(Color.White)
        m_HighlightBrush = New SolidBrush(Color.White)
        m_ButtonBorderPen = New Pen(Color.White)

        m_ColTimer = New ColorTimer(New GradientCollection(Color.White, Color.White), 0)
    End Sub

    ''' <summary>
    ''' The new fade starts from the present m_ActiveColor, so a fade interrupted midway continues
    ''' from the colour on screen instead of jumping.
    ''' </summary>
    Private Sub ChangeColors(ByVal EndColor As Color, ByVal MilliSeconds As Integer)
        m_ColTimer.StopTimer()

        m_ColTimer = New ColorTimer(New GradientCollection(m_ActiveColor, EndColor), MilliSeconds)
        m_ColTimer.StartTimer()
    End Sub

    Public Overrides ReadOnly Property PaintRectangle() As System.Drawing.Rectangle
        Get
            Return Area.Rectangle
        End Get
    End Property

    ''' <summary>
    ''' Press and hover fade over 100 ms in 5 ms ticks; leave and release over 200 ms in 10 ms
    ''' ticks.
    ''' </summary>
    Public Overrides Sub OnMouseDown()
        ChangeColors(m_Colors.SelectionColor, 100)
    End Sub

    Public Overrides Sub OnMouseEnter()
        ChangeColors(m_Colors.HooverColor, 100)
    End Sub

    Public Overrides Sub OnMouseLeave()
        ChangeColors(m_Colors.ForeColor, 200)
    End Sub

    Public Overrides Sub OnMouseUp()
        ChangeColors(m_Colors.HooverColor, 200)
    End Sub

    Public Sub SetVisible()
        ChangeColors(Color.FromArgb(255, m_Colors.ForeColor), 400)
    End Sub

    ''' <summary>
    ''' For a visible-at-start button the resting alpha is 255, so this fades back only to opaque
    ''' ForeColor.
    ''' </summary>
    Public Sub SetInVisible()
        ChangeColors(Color.FromArgb(m_StartAlpha, m_Colors.ForeColor), 1000)
    End Sub

    ''' <summary>
    ''' Later fills cover earlier ones, so the white body and gray lower half show only where the
    ''' layers above are translucent or leave gaps; antialiasing is limited to the rounded paths.
    ''' </summary>
    Public Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Gr As Graphics = e.Graphics

        Gr.SmoothingMode = SmoothingMode.AntiAlias
        Gr.FillPath(m_WhiteBrush, m_ButtonPath)
        Gr.FillPath(m_GrayBrush, m_GrayPath)
        Gr.SmoothingMode = SmoothingMode.None

        Gr.FillRectangle(m_BrushLT, m_RectLT)
        Gr.FillRectangle(m_BrushRT, m_RectRT)
        Gr.FillRectangle(m_BrushLB, m_RectLB)
        Gr.FillRectangle(m_BrushRB, m_RectRB)

        Gr.FillRectangle(m_BrushL, m_RectL)
        Gr.FillRectangle(m_BrushR, m_RectR)
        Gr.FillRectangle(m_BrushB, m_RectB)
        Gr.FillRectangle(m_BrushT, m_RectT)

        Gr.FillRectangle(m_ActiveBrush, m_ColorRect)
        Gr.FillRectangle(m_HighlightBrush, m_HighlightRect)

        Gr.SmoothingMode = SmoothingMode.AntiAlias
        Gr.DrawPath(m_ButtonBorderPen, m_ButtonPath)
        Gr.SmoothingMode = SmoothingMode.Default

        PaintSymbol(e)
    End Sub

    ''' <summary>
    ''' Call after the area's rectangle changes and before painting.
    ''' </summary>
    Public Overrides Sub Update()
        OnRectangleChanged()
    End Sub

    ''' <summary>
    ''' Lays out the button inside GetButtonRectangle: a ring of corner and edge gradients
    ''' EdgeWidth pixels wide inside the border, the colour rectangle within it, and the highlight
    ''' over the colour rectangle's upper half. The gray path is the lower half of the button.
    ''' </summary>
    Private Sub OnRectangleChanged()
        Const EdgeWidth As Integer = 3
        m_ButtonRect = GetButtonRectangle()
        Dim R As Rectangle = m_ButtonRect
        m_ButtonPath = SharedFunctions.GetRoundPath(R.X, R.Y, R.Width, R.Height, 2)
        ' Integer division gives the odd pixel to the lower half: with a height of 17, the gray
        ' path starts 8 pixels down and is 9 high.
        m_GrayPath = SharedFunctions.GetRoundPath(R.X, R.Y + R.Height \ 2, R.Width, R.Height - R.Height \ 2, 2)

        ' For a 17 by 17 button at (0,0): inner size 10, Left and Top 1, Right and Bottom 14, so
        ' the ring spans 1 to 17 and m_ColorRect is (4,4,10,10). Below 7 pixels the inner size
        ' clamps to 0 and the corners abut.
        Dim InnerWidth As Integer = Math.Max(R.Width - 1 - 2 * EdgeWidth, 0)
        Dim InnerHeight As Integer = Math.Max(R.Height - 1 - 2 * EdgeWidth, 0)
        Dim Left As Integer = R.X + 1
        Dim Top As Integer = R.Y + 1
        Dim Right As Integer = Left + EdgeWidth + InnerWidth
        Dim Bottom As Integer = Top + EdgeWidth + InnerHeight

        m_RectLT = New Rectangle(Left, Top, EdgeWidth, EdgeWidth)
        m_RectRT = New Rectangle(Right, Top, EdgeWidth, EdgeWidth)
        m_RectLB = New Rectangle(Left, Bottom, EdgeWidth, EdgeWidth)
        m_RectRB = New Rectangle(Right, Bottom, EdgeWidth, EdgeWidth)
        m_RectT = New Rectangle(Left + EdgeWidth, Top, InnerWidth, EdgeWidth)
        m_RectB = New Rectangle(Left + EdgeWidth, Bottom, InnerWidth, EdgeWidth)
        m_RectL = New Rectangle(Left, Top + EdgeWidth, EdgeWidth, InnerHeight)
        m_RectR = New Rectangle(Right, Top + EdgeWidth, EdgeWidth, InnerHeight)
        m_ColorRect = New Rectangle(Left + EdgeWidth, Top + EdgeWidth, InnerWidth, InnerHeight)
        m_HighlightRect = New Rectangle(m_ColorRect.X, m_ColorRect.Y, m_ColorRect.Width, m_ColorRect.Height \ 2)

        GetAllBrushes()
    End Sub

    ''' <summary>
    ''' Moves white a quarter of the way toward the active colour, scaled by its alpha, and returns
    ''' it opaque. With the active colour (0,0,255) at alpha 255, red and green step by 63.75,
    ''' giving 191, so the result is (191,191,255); at alpha 0 the result is pure white.
    ''' </summary>
    Private Function GetSymbolWhite() As Color
        Dim Alpha As Single = m_ActiveColor.A
        Dim StepR As Single = CSng(255 - m_ActiveColor.R) / 4
        Dim StepG As Single = CSng(255 - m_ActiveColor.G) / 4
        Dim StepB As Single = CSng(255 - m_ActiveColor.B) / 4

        Dim R As Integer = Math.Min(255 - Math.Round((Alpha * StepR) / 255), 255)
        Dim G As Integer = Math.Min(255 - Math.Round((Alpha * StepG) / 255), 255)
        Dim B As Integer = Math.Min(255 - Math.Round((Alpha * StepB) / 255), 255)
        Return Color.FromArgb(R, G, B)
    End Function

    ''' <summary>
    ''' Runs at layout, on each fade tick and on colour-collection changes. Every tone takes the
    ''' active alpha, so the whole button fades together.
    ''' </summary>
    Private Sub GetAllBrushes()
        'Deklaration der Pinsel, die immer gleich bleiben
        '------------------------------------------------
        m_ActiveBrush.Color = m_ActiveColor
        m_SymbolWhite = GetSymbolWhite()

        Dim Alpha As Integer = m_ActiveColor.A
        ' Alpha 255 gives a highlight alpha of 100; alpha 128 gives 50.
        m_HighlightBrush.Color = Color.FromArgb(Math.Round(Alpha * 100 / 255), Color.White)
        m_WhiteBrush.Color = Color.FromArgb(Alpha, Color.White)

        'Berechnen der Pinselfarben des Ausgangs-Zustandes (Button inaktiv)
        '-----------------------------------------------------------------
        Dim ButtonDarkHSLColor As HSLColor
        Dim ActiveHSLColor As New HSLColor(m_ActiveColor)
        Dim ButtonHSLColor As HSLColor

        ButtonHSLColor = New HSLColor(ActiveHSLColor)
        ButtonHSLColor.Lightness -= 0.35
        ' FromArgb replaces the HSL result's alpha, so only m_ActiveColor's alpha decides the
        ' border's transparency.
        m_ButtonBorderPen.Color = Color.FromArgb(Alpha, ButtonHSLColor.ToRGB)

        ButtonDarkHSLColor = New HSLColor(ActiveHSLColor)
        ButtonDarkHSLColor.Lightness -= 0.1
        m_ButtonDarkColor = Color.FromArgb(Alpha, ButtonDarkHSLColor.ToRGB)

        m_GrayBrush.Color = Color.FromArgb(Alpha, Color.FromArgb(221, 221, 221))

        GetRectangleDependentBrushes()
    End Sub

    ''' <summary>
    ''' Top and left strips run from white to the active colour, right and bottom from it to the
    ''' dark tone. They are rebuilt on every call because they depend on the current ring
    ''' rectangles.
    ''' </summary>
    Private Sub GetRectangleDependentBrushes()
        Dim ActiveWhiteColor As Color = Color.FromArgb(m_ActiveColor.A, Color.White)
        m_BrushL = GetLinearBrush(m_RectL, ActiveWhiteColor, m_ActiveColor, LinearGradientMode.Horizontal)
        m_BrushR = GetLinearBrush(m_RectR, m_ActiveColor, m_ButtonDarkColor, LinearGradientMode.Horizontal)
        m_BrushT = GetLinearBrush(m_RectT, ActiveWhiteColor, m_ActiveColor, LinearGradientMode.Vertical)
        m_BrushB = GetLinearBrush(m_RectB, m_ActiveColor, m_ButtonDarkColor, LinearGradientMode.Vertical)

        m_BrushLT = GetCornerBrush(m_RectLT, Corners.LeftTop, ActiveWhiteColor, m_ButtonDarkColor, m_ActiveColor)
        m_BrushRT = GetCornerBrush(m_RectRT, Corners.RightTop, ActiveWhiteColor, m_ButtonDarkColor, m_ActiveColor)
        m_BrushLB = GetCornerBrush(m_RectLB, Corners.LeftBottom, ActiveWhiteColor, m_ButtonDarkColor, m_ActiveColor)
        m_BrushRB = GetCornerBrush(m_RectRB, Corners.RightBottom, ActiveWhiteColor, m_ButtonDarkColor, m_ActiveColor)

        GetSymbol()
    End Sub

    ''' <summary>
    ''' The centre colour sits on the square's corner facing the button interior. A rectangle path
    ''' lists its points top-left, top-right, bottom-right, bottom-left, so for LeftTop the three
    ''' outer corners are white and the inner one is the button colour, joining the white top and
    ''' left strips.
    ''' </summary>
    Private Function GetCornerBrush(ByVal Rect As Rectangle, _
                                    ByVal Corner As Corners, _
                                    ByVal WhiteCol As Color, _
                                    ByVal DarkCol As Color, _
                                    ByVal ButtonCol As Color) As PathGradientBrush
        Dim GrownRect As RectangleF
        Dim ClPath As GraphicsPath
        Dim Brush As PathGradientBrush
        Dim Colors() As Color

        ' Grows one pixel up and left only; the right and bottom stay on Rect's edges, so Left + 1
        ' and Top + 1 below equal Rect.X and Rect.Y.
        GrownRect = New RectangleF(Rect.X - 1, Rect.Y - 1, Rect.Width + 1, Rect.Height + 1)
        ClPath = New GraphicsPath
        ClPath.AddRectangle(GrownRect)
        ClPath.CloseAllFigures()

        Brush = New PathGradientBrush(ClPath)
        ClPath.Dispose()

        ReDim Colors(0 To 3) 'Gradient mit 4 Farben
        Brush.CenterColor = ButtonCol
        Select Case Corner
            Case Corners.LeftTop
                Colors(0) = WhiteCol
                Colors(1) = WhiteCol
                Colors(2) = ButtonCol
                Colors(3) = WhiteCol
                Brush.CenterPoint = New PointF(GrownRect.Right, GrownRect.Bottom)

            Case Corners.RightTop
                Colors(0) = WhiteCol
                Colors(1) = WhiteCol
                Colors(2) = DarkCol
                Colors(3) = ButtonCol
                Brush.CenterPoint = New PointF(GrownRect.Left + 1, GrownRect.Bottom)

            Case Corners.RightBottom
                Colors(0) = ButtonCol
                Colors(1) = DarkCol
                Colors(2) = DarkCol
                Colors(3) = DarkCol
                Brush.CenterPoint = New PointF(GrownRect.Left + 1, GrownRect.Top + 1)

            Case Corners.LeftBottom
                Colors(0) = WhiteCol
                Colors(1) = ButtonCol
                Colors(2) = DarkCol
                Colors(3) = WhiteCol
                Brush.CenterPoint = New PointF(GrownRect.Right, GrownRect.Top + 1)
        End Select
        Brush.SurroundColors = Colors

        Return Brush
    End Function

    ''' <summary>
    ''' Grown one pixel on every side; a LinearGradientBrush repeats outside its rectangle, so the
    ''' strip stays inside one gradient span, and a zero-length strip still gets a 2-pixel brush
    ''' rectangle.
    ''' </summary>
    Private Function GetLinearBrush(ByVal Rect As Rectangle, _
                                     ByVal Color1 As Color, _
                                     ByVal Color2 As Color, _
                                     ByVal Mode As LinearGradientMode)
        Dim NewRect As New Rectangle(Rect.X - 1, Rect.Y - 1, Rect.Width + 2, Rect.Height + 2)
        Return New LinearGradientBrush(NewRect, Color1, Color2, Mode)
    End Function

    ''' <summary>
    ''' Rebuilds colours and brushes but not the layout, so it relies on Update having run.
    ''' </summary>
    Private Sub m_ColTimer_Color_Changed() Handles m_ColTimer.Color_Changed
        m_ActiveColor = m_ColTimer.ActiveColor
        GetAllBrushes()
        Area.Invalidate(Area.Rectangle)
    End Sub

    ''' <summary>
    ''' Jumps to ForeColor at the resting alpha without a fade or repaint; a fade still running
    ''' overwrites m_ActiveColor on its next tick.
    ''' </summary>
    Private Sub m_Colors_Changed() Handles m_Colors.Changed
        m_ActiveColor = Color.FromArgb(m_StartAlpha, m_Colors.ForeColor)
        GetAllBrushes()
    End Sub

End Class
