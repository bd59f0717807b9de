''' <summary>
''' Paints a glass-style scroll bar by supplying one painter per scroll bar area, all sharing one
''' colour collection, plus fixed sizes: 18-pixel arrow buttons, a thumb at least 15 pixels long and
''' a minimum width of 17. The large-scroll areas use empty painters. Both arrow buttons are shown
''' when the mouse enters the background area and hidden when it leaves, driven by events from the
''' background painter. GlassScrollButtonPainter draws the thumb: GetSymbol computes geometry and
''' brushes from the button rectangle and the active colour, and PaintSymbol then fills a
''' translucent white layer and three grip line pairs across the middle.
''' </summary>
Public Class GlassScrollBarPainter
    Inherits ScrollBarPainter


    Private m_ScrollBarColors As ScrollBarColorCollection
    Private m_AreaButtonTopPainter As GlassArrowButtonPainter
    Private m_AreaButtonBottomPainter As GlassArrowButtonPainter
    Private m_AreaLargeScrollTopPainter As ScrollBarAreaPainter
    Private m_AreaLargeScrollBottomPainter As ScrollBarAreaPainter
    Private m_AreaButtonScrollPainter As ScrollBarAreaPainter
    ''' <summary>
    ''' WithEvents lets the MouseEnter and MouseLeave handlers below attach to this painter.
    ''' </summary>
    Private WithEvents m_AreaBackgroundPainter As GlassScrollBarBackgroundPainter

    Public Sub New()
        MyBase.New()

        m_ScrollBarColors = New ScrollBarColorCollection(Color.Blue, Color.WhiteSmoke, Color.Pink, Color.Red)

        m_AreaButtonTopPainter = New GlassArrowButtonPainter(m_ScrollBarColors, False, True)
        m_AreaButtonBottomPainter = New GlassArrowButtonPainter(m_ScrollBarColors, False, False)

        m_AreaLargeScrollTopPainter = New EmptyScrollBarAreaPainter()
        m_AreaLargeScrollBottomPainter = New EmptyScrollBarAreaPainter()

        m_AreaButtonScrollPainter = New GlassScrollButtonPainter(m_ScrollBarColors, True)

        m_AreaBackgroundPainter = New GlassScrollBarBackgroundPainter(m_ScrollBarColors)
    End Sub

    Public Overrides ReadOnly Property AreaBackgroundPainter As ScrollBarAreaPainter
        Get
            Return m_AreaBackgroundPainter
        End Get
    End Property

    Public Overrides ReadOnly Property AreaButtonBottomPainter As ScrollBarAreaPainter
        Get
            Return m_AreaButtonBottomPainter
        End Get
    End Property

    Public Overrides ReadOnly Property AreaButtonScrollPainter As ScrollBarAreaPainter
        Get
            Return m_AreaButtonScrollPainter
        End Get
    End Property

    Public Overrides ReadOnly Property AreaButtonTopPainter As ScrollBarAreaPainter
        Get
            Return m_AreaButtonTopPainter
        End Get
    End Property

    Public Overrides ReadOnly Property AreaLargeScrollBottomPainter As ScrollBarAreaPainter
        Get
            Return m_AreaLargeScrollBottomPainter
        End Get
    End Property

    Public Overrides ReadOnly Property AreaLargeScrollTopPainter As ScrollBarAreaPainter
        Get
            Return m_AreaLargeScrollTopPainter
        End Get
    End Property


    Public Overrides ReadOnly Property ButtonBottomLength As Integer
        Get
            Return 18
        End Get
    End Property


    Public Overrides ReadOnly Property ButtonTopLength As Integer
        Get
            Return 18
        End Get
    End Property

    Public Overrides ReadOnly Property MinButtonScrollLength As Integer
        Get
            Return 15
        End Get
    End Property

    Public Overrides ReadOnly Property MinVirtualWidth As Integer
        Get
            Return 17
        End Get
    End Property

    Public Overrides ReadOnly Property ScrollBarColors As ScrollBarColorCollection
        Get
            Return m_ScrollBarColors
        End Get
    End Property

    ''' <summary>
    ''' The mouse over the bar background shows both arrow buttons, and the leave handler below
    ''' hides them again.
    ''' </summary>
    Private Sub m_AreaBackgroundPainter_MouseEnter() Handles m_AreaBackgroundPainter.MouseEnter
        m_AreaButtonTopPainter.SetVisible()
        m_AreaButtonBottomPainter.SetVisible()
    End Sub

    Private Sub m_AreaBackgroundPainter_MouseLeave() Handles m_AreaBackgroundPainter.MouseLeave
        m_AreaButtonTopPainter.SetInVisible()
        m_AreaButtonBottomPainter.SetInVisible()
    End Sub

End Class

Partial Public Class GlassScrollButtonPainter
    Inherits GlassButtonPainter

    Private m_ColorBrush As Drawing2D.LinearGradientBrush
    Private m_ShadowBrush As Drawing2D.LinearGradientBrush
    Private m_BrushRect As Rectangle
    Private m_FullRect As Rectangle
    Private m_FullBrush As SolidBrush
    ''' <summary>
    ''' Stays True until GetSymbol has built the brushes, so PaintSymbol draws nothing before that.
    ''' </summary>
    Private m_CanNotDraw As Boolean = True

    Public Sub New(ByVal Colors As ScrollBarColorCollection, ByVal IsVisibleAtStart As Boolean)
        MyBase.New(Colors, IsVisibleAtStart)

        ' White at alpha 100 of 255 is about 39 percent opaque, laid over the button inside its
        ' border.
        m_FullBrush = New SolidBrush(Color.FromArgb(100, Color.White))
    End Sub

    Public Overrides Function GetButtonRectangle() As Rectangle
        Dim R As Rectangle = Area.Rectangle
        ' Width and height shrink by one, then one pixel comes off each side across the bar, e.g.
        ' a vertical area (0,0,17,100) gives (1,0,14,99).
        Dim Rect As New Rectangle(R.X, R.Y, R.Width - 1, R.Height - 1)

        If (Area.Orientation = Windows.Forms.Orientation.Vertical) Then
            ' is vertical    
            Rect.Inflate(-1, 0)
        Else
            ' is horizontal
            Rect.Inflate(0, -1)
        End If

        Return Rect
    End Function

    ''' <summary>
    ''' The white layer covers the button inside its border. m_BrushRect is one grip line, 8 pixels
    ''' across the bar, placed so that the three line pairs centre on the button; the colour lines
    ''' are a darker shade of the active colour, the shadow lines the symbol white.
    ''' </summary>
    Public Overrides Sub GetSymbol()
        ' m_FullRect starts one pixel inside m_ButtonRect, and Math.Max keeps its size from going
        ' negative on tiny buttons.
        m_FullRect = New Rectangle(m_ButtonRect.X + 1, m_ButtonRect.Y + 1, Math.Max(m_ButtonRect.Width - 1, 0), Math.Max(m_ButtonRect.Height - 1, 0))
        Dim CX As Integer = m_ButtonRect.X + m_ButtonRect.Width \ 2
        Dim CY As Integer = m_ButtonRect.Y + m_ButtonRect.Height \ 2
        Dim Mode As Drawing2D.LinearGradientMode
        If Area.Orientation = Windows.Forms.Orientation.Vertical Then
            ' A vertical line starts 6 pixels above the centre. With PaintSymbol's offsets, a
            ' button at Y=10 with height 40 (CY=30) gets colour lines at y=26, 29 and 32 and
            ' shadow lines at 27, 30 and 33.
            m_BrushRect = New Rectangle(CX - 4, CY - 6, 8, 1)
            Mode = Drawing2D.LinearGradientMode.Horizontal
        Else
            m_BrushRect = New Rectangle(CX - 6, CY - 4, 1, 8)
            Mode = Drawing2D.LinearGradientMode.Vertical
        End If
        Dim DarkColor As New HSLColor(m_ActiveColor)
        DarkColor.Lightness -= 0.3
        ' The grip colour is a darker shade of the active colour made through HSLColor, and it
        ' keeps the active colour's alpha.
        Dim GripColor As Color = Color.FromArgb(m_ActiveColor.A, DarkColor.ToRGB)
        ' The gradient spans at least 8 pixels in both directions, so along the 8-pixel line it
        ' runs across the full line. Because the gradient runs only along that direction, the
        ' lines offset later get the same colours.
        Dim BrushRect As New Rectangle(m_BrushRect.X, m_BrushRect.Y, Math.Max(m_BrushRect.Width, 8), Math.Max(m_BrushRect.Height, 8))
        ' The colour lines fade from GripColor to half the active alpha, e.g. 255 to 127, and the
        ' shadow lines fade from m_SymbolWhite to alpha 128.
        m_ColorBrush = New Drawing2D.LinearGradientBrush(BrushRect, GripColor, Color.FromArgb(m_ActiveColor.A \ 2, GripColor), Mode)
        m_ShadowBrush = New Drawing2D.LinearGradientBrush(BrushRect, m_SymbolWhite, Color.FromArgb(128, m_SymbolWhite), Mode)
        m_CanNotDraw = False
    End Sub

    Public Overrides Sub PaintSymbol(ByVal e As System.Windows.Forms.PaintEventArgs)
        If m_CanNotDraw Then Return

        Dim graphic As Graphics = e.Graphics
        Dim LineRect As Rectangle = m_BrushRect

        graphic.FillRectangle(m_FullBrush, m_FullRect)

        ' Antialiasing is off while the lines are filled and is reset to Default at the end.
        graphic.SmoothingMode = Drawing2D.SmoothingMode.None

        If Area.Orientation = Windows.Forms.Orientation.Vertical Then
            For i As Integer = 0 To 2
                ' Each pass moves 2 pixels and then 1, so the colour/shadow pairs repeat every 3
                ' pixels.
                LineRect.Offset(0, 2)
                graphic.FillRectangle(m_ColorBrush, LineRect)
                LineRect.Offset(0, 1)
                graphic.FillRectangle(m_ShadowBrush, LineRect)
            Next
        Else
            For i As Integer = 0 To 2
                LineRect.Offset(2, 0)
                graphic.FillRectangle(m_ColorBrush, LineRect)
                LineRect.Offset(1, 0)
                graphic.FillRectangle(m_ShadowBrush, LineRect)
            Next
        End If

        graphic.SmoothingMode = Drawing2D.SmoothingMode.Default
    End Sub
End Class
