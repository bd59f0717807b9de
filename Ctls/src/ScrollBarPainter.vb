' Supplies the drawing side of the scroll bar. ScrollBarPainter is the abstract provider a derived
' control passes to CustomScrollBarBase: it supplies one ScrollBarAreaPainter per area, the button
' and minimum thumb lengths, the minimum cross size and a colour set. Its OnPaint draws the areas
' in a fixed order, each clipped to the invalidated rectangle. ScrollBarColorCollection holds the
' four colours and raises Changed on each assignment, and Range is a plain position and length
' pair.
Option Explicit On
Option Strict On

''' <summary>
''' Neither value is checked, and both default to zero.
''' </summary>
Public Class Range
    Private m_Position As Int32 = 0
    Private m_Length As Int32 = 0
    Public Sub New()

    End Sub
    Public Sub New(ByVal Position As Int32, ByVal Length As Int32)
        m_Position = Position
        m_Length = Length
    End Sub
    Public Property Position() As Int32
        Get
            Return m_Position
        End Get
        Set(ByVal value As Int32)
            m_Position = value
        End Set
    End Property
    Public Property Length() As Int32
        Get
            Return m_Length
        End Get
        Set(ByVal value As Int32)
            m_Length = value
        End Set
    End Property
End Class

#Region "ScrollBarPainter"
Public MustInherit Class ScrollBarPainter
    Public MustOverride ReadOnly Property AreaButtonTopPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property AreaButtonBottomPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property AreaLargeScrollTopPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property AreaLargeScrollBottomPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property AreaButtonScrollPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property AreaBackgroundPainter() As ScrollBarAreaPainter
    Public MustOverride ReadOnly Property ButtonTopLength() As Int32
    Public MustOverride ReadOnly Property ButtonBottomLength() As Int32
    Public MustOverride ReadOnly Property MinButtonScrollLength() As Int32
    Public MustOverride ReadOnly Property MinVirtualWidth() As Int32
    Public MustOverride ReadOnly Property ScrollBarColors() As ScrollBarColorCollection

    ''' <summary>
    ''' The background is drawn first and without a clip test, so it lies under everything. The
    ''' other areas follow from the bottom button to the top button, each only if its paint
    ''' rectangle meets the clip rectangle, which lets the thumb-only invalidations of
    ''' ResetScrollButton skip the areas outside it.
    ''' </summary>
    Public Overridable Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.AreaBackgroundPainter.OnPaint(e)
        If e.ClipRectangle.IntersectsWith(Me.AreaButtonBottomPainter.PaintRectangle) Then Me.AreaButtonBottomPainter.OnPaint(e)
        If e.ClipRectangle.IntersectsWith(Me.AreaLargeScrollBottomPainter.PaintRectangle) Then Me.AreaLargeScrollBottomPainter.OnPaint(e)
        ' The thumb is skipped when its area is disabled or has zero length, which is how
        ' GetScrollButton leaves it when the track is too short.
        If Me.AreaButtonScrollPainter.Area.Enabled AndAlso Me.AreaButtonScrollPainter.Area.Length > 0 Then
            If e.ClipRectangle.IntersectsWith(Me.AreaButtonScrollPainter.PaintRectangle) Then Me.AreaButtonScrollPainter.OnPaint(e)
        End If
        If e.ClipRectangle.IntersectsWith(Me.AreaLargeScrollTopPainter.PaintRectangle) Then Me.AreaLargeScrollTopPainter.OnPaint(e)
        If e.ClipRectangle.IntersectsWith(Me.AreaButtonTopPainter.PaintRectangle) Then Me.AreaButtonTopPainter.OnPaint(e)
    End Sub
End Class

Public Class ScrollBarColorCollection
    Public Event Changed()

    ''' <summary>
    ''' The colours are taken as given, and no Changed event is raised here.
    ''' </summary>
    Public Sub New(ByVal ForeColor As Color, ByVal BackColor As Color, ByVal SelectionColor As Color, ByVal HooverColor As Color)
        m_ForeColor = ForeColor
        m_BackColor = BackColor
        m_SelectionColor = SelectionColor
        m_HooverColor = HooverColor
    End Sub
    Private m_BackColor As Color
    Private m_ForeColor As Color
    Private m_HooverColor As Color
    Private m_SelectionColor As Color
    Public Property ForeColor() As Drawing.Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            ' Changed is raised on every assignment, even when the colour is the same.
            m_ForeColor = value
            RaiseEvent Changed()
        End Set
    End Property
    Public Property BackColor() As Drawing.Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_BackColor = value
            RaiseEvent Changed()
        End Set
    End Property
    Public Property SelectionColor() As Drawing.Color
        Get
            Return m_SelectionColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_SelectionColor = value
            RaiseEvent Changed()
        End Set
    End Property
    Public Property HooverColor() As Drawing.Color
        Get
            Return m_HooverColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_HooverColor = value
            RaiseEvent Changed()
        End Set
    End Property
End Class
#End Region

#Region "ScrollBarAreaPainter"
''' <summary>
''' One instance per area; subclasses supply the rectangle they paint and the handlers for mouse,
''' update and paint calls.
''' </summary>
Public MustInherit Class ScrollBarAreaPainter
    Private m_Area As Area


    ''' <summary>
    ''' Points back to the area this painter draws; ScrollBarPainter.OnPaint reads the area's
    ''' Enabled and Length through it.
    ''' </summary>
    Public Property Area() As Area
        Get
            Return m_Area
        End Get
        Set(ByVal value As Area)
            m_Area = value
        End Set
    End Property

    ''' <summary>
    ''' CustomScrollBarBase reads this to invalidate around the thumb, and ScrollBarPainter.OnPaint
    ''' tests it against the clip rectangle.
    ''' </summary>
    Public MustOverride ReadOnly Property PaintRectangle() As Rectangle
    Public MustOverride Sub OnMouseEnter()
    Public MustOverride Sub OnMouseLeave()
    Public MustOverride Sub OnMouseDown()
    Public MustOverride Sub OnMouseUp()
    Public MustOverride Sub Update()
    Public MustOverride Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

End Class
#End Region
