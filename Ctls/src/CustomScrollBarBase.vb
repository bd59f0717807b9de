' Draws and drives a scroll bar whose length is split into six areas: the two end buttons, the
' thumb, the two large-scroll strips beside it and the background. Their drawing is handed to a
' ScrollBarPainter supplied by the derived class. The property setters keep Value, Minimum,
' Maximum, SmallChange and LargeChange consistent. Each change is turned into area lengths by
' GetScrollButton, pushed to the painters by ResetScrollButton and reported through the Scroll
' event. Mouse input works from the area found under the pointer in OnMouseMove: a press either
' scrolls once and starts a repeat timer, or starts a thumb drag that maps pixel positions back to
' a value.
Option Strict On
Option Explicit On

<System.ComponentModel.DefaultEvent("Scroll"), System.ComponentModel.DefaultProperty("Value")> _
Public MustInherit Class CustomScrollBarBase
    Inherits System.Windows.Forms.Control

#Region "Member"
    ''' <summary>
    ''' Supplied once by the derived class through the constructor; this control reads button
    ''' lengths, minimum sizes and colours from it instead of storing its own.
    ''' </summary>
    Private m_Painter As ScrollBarPainter
    Private m_Minimum As Int32
    Private m_Maximum As Int32
    ''' <summary>
    ''' The setters keep this within Minimum..Maximum; scrolling by buttons, track clicks or
    ''' dragging never goes beyond Maximum - LargeChange + 1.
    ''' </summary>
    Private m_Value As Int32
    Private m_SmallChange As Int32
    Private m_LargeChange As Int32
    Private m_AreaButtonTop As Area
    Private m_AreaButtonBottom As Area
    Private m_AreaLargeScrollTop As Area
    Private m_AreaLargeScrollBottom As Area
    Private m_AreaButtonScroll As Area
    Private m_AreaBackground As Area
    ''' <summary>
    ''' Order matters: OnMouseMove takes the first area whose rectangle contains the pointer, and
    ''' every loop that pushes changes to the painters walks this list.
    ''' </summary>
    Private m_Areas As List(Of Area)
    ''' <summary>
    ''' The area under the pointer while no button is held, or Nothing; OnMouseDown acts on it, so a
    ''' press goes to whatever area the last button-free mouse move found.
    ''' </summary>
    Private m_HooveredArea As Area
    Private m_Orientation As Orientation
    ''' <summary>
    ''' The size across the scroll direction (the control's width when vertical); a change flags
    ''' every area so its painter is refreshed.
    ''' </summary>
    Private m_VirtualWidth As Int32
    ''' <summary>
    ''' The smallest size the painter can draw; the MinimumSize override never lets the control's
    ''' minimum fall below it.
    ''' </summary>
    Private m_MinMinimumSize As Size
    ''' <summary>
    ''' The offset from the thumb's start to the point where it was grabbed, so a drag keeps the
    ''' same point of the thumb under the pointer.
    ''' </summary>
    Private m_MovingDistance As Int32
    ''' <summary>
    ''' The pointer position from the last press, or from the last move with a button held outside a
    ''' thumb drag; the timer tick tests it against the area that started the repeat.
    ''' </summary>
    Private m_MousePosition As Point
    Private m_InitializingSize As Boolean
    ''' <summary>
    ''' Repeat timers: the 50 ms one repeats small steps from the end buttons and the 100 ms one
    ''' repeats large steps from the track; both share ScrollTimer_Tick and both stop on mouse up or
    ''' leave.
    ''' </summary>
    Private WithEvents m_ScrollTimer, m_LargeScrollTimer As Timer
    Public Event Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
    Private m_ScrollOrientation As ScrollOrientation
    ''' <summary>
    ''' Also serves as the drag state: ThumbTrack while the thumb is held, EndScroll after release,
    ''' and otherwise the step that the timers repeat.
    ''' </summary>
    Private m_ScrollEventType As ScrollEventType
#End Region

#Region "Konstruktor"
    ''' <summary>
    ''' Areas and painters are wired before any size is applied, because OnResize and
    ''' GetScrollButton read the area lengths; the range defaults to 0..100 with steps of 1 and 10.
    ''' </summary>
    Protected Sub New(ByVal Painter As ScrollBarPainter)
        MyBase.New()
        ' OnResize stays out until all areas exist and the starting size is set.
        m_InitializingSize = True
        m_Painter = Painter
        m_AreaButtonTop = New Area(Me)
        m_AreaButtonBottom = New Area(Me)
        m_AreaLargeScrollTop = New Area(Me)
        m_AreaLargeScrollBottom = New Area(Me)
        m_AreaButtonScroll = New Area(Me)
        m_AreaBackground = New Area(Me)
        ' The background comes last, as the hover search skips it anyway.
        m_Areas = New List(Of Area)(New Area() {m_AreaButtonTop, m_AreaButtonBottom, m_AreaButtonScroll, _
            m_AreaLargeScrollTop, m_AreaLargeScrollBottom, m_AreaBackground})
        ' Each area gets its painter here; ResetScrollButton and OnResize later call UpdatePainter
        ' on the areas to pass layout changes on.
        m_AreaButtonTop.Painter = m_Painter.AreaButtonTopPainter
        m_AreaButtonBottom.Painter = m_Painter.AreaButtonBottomPainter
        m_AreaLargeScrollTop.Painter = m_Painter.AreaLargeScrollTopPainter
        m_AreaLargeScrollBottom.Painter = m_Painter.AreaLargeScrollBottomPainter
        m_AreaButtonScroll.Painter = m_Painter.AreaButtonScrollPainter
        m_AreaBackground.Painter = m_Painter.AreaBackgroundPainter

        m_Minimum = 0
        m_Maximum = 100
        m_SmallChange = 1
        m_LargeChange = 10
        m_Value = 0
        m_Orientation = Orientation.Vertical

        ' The button lengths are fixed by the painter; afterwards only the thumb and the two
        ' large-scroll areas are recomputed.
        m_AreaButtonTop.Length = m_Painter.ButtonTopLength
        m_AreaButtonBottom.Length = m_Painter.ButtonBottomLength
        ' The top large-scroll area always starts right after the top button.
        m_AreaLargeScrollTop.Position = m_AreaButtonTop.Endposition
        ' The width is the painter's minimum cross size, and the height is both buttons plus the
        ' smallest thumb, which is the least track length at which GetScrollButton still places a
        ' thumb.
        m_MinMinimumSize = New Size(m_Painter.MinVirtualWidth, m_Painter.ButtonTopLength + m_Painter.ButtonBottomLength + m_Painter.MinButtonScrollLength)
        ' Assigned before Size, so the default size below cannot go under the painter's minimum.
        MinimumSize = m_MinMinimumSize

        m_ScrollTimer = New Timer
        m_ScrollTimer.Interval = 50
        m_LargeScrollTimer = New Timer
        m_LargeScrollTimer.Interval = 100

        ' User painting with double buffering, all inside WM_PAINT, so the background is not
        ' erased separately before OnPaint runs.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        Size = New Size(m_Painter.MinVirtualWidth, 100)
        m_InitializingSize = False
        ' Lays out all areas once now that the guard is lifted; resize calls made while the flag
        ' was set returned early.
        OnResize(EventArgs.Empty)
    End Sub
#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' Orientierung der ScrollBar.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarDarstellung"), System.ComponentModel.Description("Orientierung der ScrollBar.")> Public ReadOnly Property Orientation() As Orientation
        Get
            Return m_Orientation
        End Get
    End Property

    ''' <summary>
    ''' Der untere Grenzwert des bildlauffähigen Bereichs.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("ScrollBarWerte"), System.ComponentModel.Description("Der untere Grenzwert des bildlauffähigen Bereichs.")> Public Property Minimum() As Int32
        Get
            Return m_Minimum
        End Get
        Set(ByVal Value As Int32)
            ' Raising Minimum can push Maximum, the step sizes and Value along with it. For
            ' example, Minimum 0 to 50 with Maximum 100 and Value 20 gives a range length of 51
            ' and Value 50, and Scroll reports ThumbPosition from 20 to 50.
            If (m_Minimum <> Value) Then
                m_Minimum = Value
                m_Maximum = Math.Max(m_Minimum, m_Maximum)
                ' The range length counts both ends, so 0..100 is 101; neither step may exceed it.
                Dim iLength As Int32 = m_Maximum - m_Minimum + 1
                m_SmallChange = Math.Min(m_SmallChange, iLength)
                m_LargeChange = Math.Min(m_LargeChange, iLength)
                Dim iOldValue As Int32 = m_Value
                m_Value = Math.Max(m_Value, m_Minimum)
                ResetScrollButton()
                If (iOldValue <> m_Value) Then
                    RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, iOldValue, m_Value))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Der obere Grenzwert des bildlauffähigen Bereichs.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarWerte"), System.ComponentModel.Description("Der obere Grenzwert des bildlauffähigen Bereichs."), System.ComponentModel.DefaultValue(100)> Public Property Maximum() As Int32
        Get
            Return m_Maximum
        End Get
        Set(ByVal Value As Int32)
            ' Mirrors the Minimum setter; for example, Maximum 100 to 5 with LargeChange 10 leaves
            ' a length of 6, so LargeChange becomes 6 and any Value above 5 drops to 5.
            If (m_Maximum <> Value) Then
                m_Maximum = Value
                m_Minimum = Math.Min(m_Minimum, m_Maximum)
                Dim iLength As Int32 = m_Maximum - m_Minimum + 1
                m_SmallChange = Math.Min(m_SmallChange, iLength)
                m_LargeChange = Math.Min(m_LargeChange, iLength)
                Dim iOldValue As Int32 = m_Value
                m_Value = Math.Min(m_Value, m_Maximum)
                ResetScrollButton()
                If (iOldValue <> m_Value) Then
                    RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, iOldValue, m_Value))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Der Wert, um den sich die Größe des Bildlauffelds ändert, wenn der 
    ''' Benutzer auf einen Bildlaufpfeil klickt.
    ''' </summary>
    <System.ComponentModel.Description("Der Wert, um den sich die Größe des Bildlauffelds ändert, wenn der Benutzer auf einen Bildlaufpfeil klickt."), System.ComponentModel.Category("ScrollBarWerte"), System.ComponentModel.DefaultValue(1)> Public Property SmallChange() As Int32
        Get
            Return m_SmallChange
        End Get
        Set(ByVal Value As Int32)
            If (m_SmallChange <> Value) Then
                Dim iLength As Int32 = m_Maximum - m_Minimum + 1
                ' Clamped to 1..range length, so 500 on 0..100 stores 101; the test above compares
                ' the unclamped value, so setting 500 twice simply repeats the same result. No
                ' layout is redone because SmallChange does not affect the thumb size.
                m_SmallChange = Math.Max(Math.Min(Value, iLength), 1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Der Wert, um den sich die Größe des Bildlauffelds ändert, 
    ''' wenn der Benutzer auf die Bildlaufleiste klickt.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarWerte"), System.ComponentModel.Description("Der Wert, um den sich die Größe des Bildlauffelds ändert, wenn der Benutzer auf die Bildlaufleiste klickt."), System.ComponentModel.DefaultValue(10)> Public Property LargeChange() As Int32
        Get
            Return m_LargeChange
        End Get
        Set(ByVal Value As Int32)
            If (m_LargeChange <> Value) Then
                Dim iLength As Int32 = m_Maximum - m_Minimum + 1
                ' LargeChange sets the thumb's share of the track, so the layout is redone.
                m_LargeChange = Math.Max(Math.Min(Value, iLength), 1)
                ResetScrollButton()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Der Wert, den die Position des Bildlauffelds darstellt
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("Der Wert, den die Position des Bildlauffelds darstellt."), System.ComponentModel.Category("ScrollBarWerte")> Public Property Value() As Int32
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Int32)
            If (m_Value <> Value) Then
                ' Clamped to Minimum..Maximum rather than to Maximum - LargeChange + 1; a Value
                ' beyond that limit leaves the thumb at the end of the track, because
                ' GetScrollButton caps the value it lays out. The second test drops a clamped
                ' value that equals the current one.
                Dim iNewValue As Int32 = Math.Min(Math.Max(m_Minimum, Value), m_Maximum)
                If (m_Value <> iNewValue) Then
                    Dim iOldValue As Int32 = m_Value
                    m_Value = iNewValue
                    ResetScrollButton()
                    If (iOldValue <> m_Value) Then
                        RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, iOldValue, m_Value))
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Die Hintergrundfarbe
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarDarstellung"), System.ComponentModel.Description("Die Hintergrundfarbe.")> Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return m_Painter.ScrollBarColors.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Stored both on the base control and in the painter's colour set; the getter reads
            ' only the painter's copy.
            MyBase.BackColor = value
            m_Painter.ScrollBarColors.BackColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Die Vordergrundfarbe der ScrollBarButtons.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarDarstellung"), System.ComponentModel.Description("Die Vordergrundfarbe der ScrollBarButtons.")> Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return m_Painter.ScrollBarColors.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForeColor = value
            m_Painter.ScrollBarColors.ForeColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Die Vordergrundfarbe der ScrollBarButtons bei ausgewähltem Zustand.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarDarstellung"), System.ComponentModel.Description("Die Vordergrundfarbe der ScrollBarButtons bei ausgewähltem Zustand.")> Public Property SelectionColor() As System.Drawing.Color
        Get
            Return m_Painter.ScrollBarColors.SelectionColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The base control has no property for this colour, so only the painter's colour set
            ' holds it.
            m_Painter.ScrollBarColors.SelectionColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Die Vordergrundfarbe der ScrollBarButtons bei MouseOver-Zustand.
    ''' </summary>
    <System.ComponentModel.Category("ScrollBarDarstellung"), System.ComponentModel.Description("Die Vordergrundfarbe der ScrollBarButtons bei MouseOver-Zustand.")> Public Property HooverColor() As System.Drawing.Color
        Get
            Return m_Painter.ScrollBarColors.HooverColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_Painter.ScrollBarColors.HooverColor = value
            Invalidate()
        End Set
    End Property

    Public Overrides Property MinimumSize() As System.Drawing.Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            ' Each dimension is raised to at least the painter's minimum; for example, (5, 5) with
            ' a minimum of (17, 44) becomes (17, 44).
            Dim SizeNew As New Size(Math.Max(value.Width, m_MinMinimumSize.Width), Math.Max(value.Height, m_MinMinimumSize.Height))
            MyBase.MinimumSize = SizeNew
        End Set
    End Property
#End Region

#Region "Methoden"
    ''' <summary>
    ''' Berechnet die Länge und Position des ScrollButtons.
    ''' </summary>
    Private Sub GetScrollButton()
        ' The track is the background length minus both buttons. If it cannot hold the smallest
        ' thumb, the thumb and both large-scroll areas get zero length and their positions stay as
        ' they were.
        If (m_AreaBackground.Length - m_AreaButtonTop.Length - m_AreaButtonBottom.Length) _
                < m_Painter.MinButtonScrollLength Then


            'Wenn kein Platz zum Scrollen ist.
            m_AreaButtonScroll.Length = 0
            m_AreaLargeScrollTop.Length = 0
            m_AreaLargeScrollBottom.Length = 0
        Else
            Dim fRange As Single = m_Maximum - m_Minimum + 1
            ' The thumb length is LargeChange's share of the range applied to the track, and at
            ' least the painter's minimum. For example, track 66, range 0..100 (101 values) and
            ' LargeChange 10 give 10/101*66 = 6.5, which rounds to 7 and is then raised to the
            ' minimum if that is larger.
            Dim ScrollButtonLength As Int32 = CInt(Math.Max(Math.Round(CType(m_LargeChange / fRange * (m_AreaBackground.Length - m_AreaButtonTop.Length - m_AreaButtonBottom.Length), Double)), CType(m_Painter.MinButtonScrollLength, Double)))

            ' The highest value the thumb can show is Maximum - LargeChange + 1 (91 for 0..100
            ' with LargeChange 10); larger values are laid out as if they were this one.
            Dim ScrollValueRange As Single = m_Maximum - m_LargeChange + 1
            Dim Value As Single = Math.Min(m_Value, ScrollValueRange)
            Dim Range As Single = ScrollValueRange - m_Minimum

            'Backgrund - Buttontop - Buttonbottom - Buttonscroll
            Dim Length As Single = (m_AreaBackground.Length - m_AreaButtonTop.Length - m_AreaButtonBottom.Length - ScrollButtonLength)
            Dim Padding As Single
            Dim LengthTop As Int32 = 0
            ' Range is zero when LargeChange covers the whole range; the thumb then stays at the
            ' top of the track instead of the code dividing by zero.
            If Range <> 0 Then
                Padding = Value - m_Minimum
                ' The free track is split in proportion to the value; for example, free length 56,
                ' Minimum 0, value 45 and Range 91 give round(56*45/91) = 28 pixels above the
                ' thumb.
                LengthTop = CInt(Math.Round(Length * Padding / Range))
            End If

            'Zu zeichnende Länge vom obereren Teil
            m_AreaLargeScrollTop.Length = LengthTop

            'Zu zeichnende Länge des Buttons
            m_AreaButtonScroll.Position = m_AreaLargeScrollTop.Endposition
            ' The bottom large-scroll area is then placed after the thumb and filled up to the
            ' bottom button's position, so rounding never leaves a gap or overlap before the
            ' bottom button.
            m_AreaButtonScroll.Length = ScrollButtonLength

            'Zu zeichnende Position vom unteren Teils
            m_AreaLargeScrollBottom.Position = m_AreaButtonScroll.Endposition

            'Zu zeichnende Länge vom unteren Teil
            m_AreaLargeScrollBottom.Length = m_AreaButtonBottom.Position - m_AreaLargeScrollBottom.Position
        End If
    End Sub

    ''' <summary>
    ''' Übernimmt die neuen Werte für ScrollButton und aktualisiert/löst Events aus.
    ''' </summary>
    Private Sub ResetScrollButton()
        ' Read before recomputing, because after UpdatePainter the painter reports the new thumb
        ' rectangle.
        Dim rOldArea As Rectangle = m_Painter.AreaButtonScrollPainter.PaintRectangle
        GetScrollButton()
        Dim bUpdate As Boolean = False
        ' Only areas whose layout changed are pushed to their painters.
        For Each Area As Area In m_Areas
            If Area.HasRectangleChanges Then
                Area.UpdatePainter()
                bUpdate = True
            End If
        Next
        ' Invalidates the union of the old and new thumb rectangles, so a repaint covers both
        ' where the thumb was and where it is now.
        If bUpdate Then Invalidate(Rectangle.Union(rOldArea, m_Painter.AreaButtonScrollPainter.PaintRectangle))
    End Sub

    ''' <summary>
    ''' Ändert die zum Scrollen benötigte Länge.
    ''' </summary>
    Private Sub SetLength(ByVal NewValue As Int32)
        ' OnResize calls this with the length along the scroll direction. The bottom button stays
        ' flush with the far end: a length of 100 with a 17-pixel button puts it at 83. OnResize
        ' updates the painters afterwards, not this method.
        If m_AreaBackground.Length <> NewValue Then
            m_AreaBackground.Length = NewValue
            m_AreaButtonBottom.Position = m_AreaBackground.Length - m_AreaButtonBottom.Length

            GetScrollButton()
        End If
    End Sub


    ''' <summary>
    ''' Ändert die für die Liste virtuelle Größe der Scrollbar.
    ''' </summary>
    Private Sub SetVirtualWidth(ByVal NewValue As Integer)
        ' Nothing here changes lengths; every area is flagged so that OnResize's loop calls
        ' UpdatePainter on each of them.
        If m_VirtualWidth <> NewValue Then
            m_VirtualWidth = NewValue
            For Each Area As Area In m_Areas
                Area.HasRectangleChanges = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Liefert die virtuelle Breite der Scrollbar.
    ''' </summary>
    Public Function VirtualWidth() As Integer
        ' The cross size as last passed in by OnResize.
        Return m_VirtualWidth
    End Function

    ''' <summary>
    ''' Ändert den Wert von Value und feuert ein Scroll-Event.
    ''' </summary>
    Private Sub ScrollToNewValue(ByVal NewValue As Int32)
        ' Takes the value as given, because callers clamp it to Minimum..Maximum - LargeChange +
        ' 1; the event carries the current m_ScrollEventType, so callers set that first.
        If (m_Value <> NewValue) Then
            Dim iOldValue As Int32 = m_Value
            m_Value = NewValue
            ResetScrollButton()
            RaiseEvent Scroll(Me, New ScrollEventArgs(m_ScrollEventType, iOldValue, m_Value, m_ScrollOrientation))
        End If
    End Sub
#End Region

#Region "ScrollTimer"
    Private Sub ScrollTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ScrollTimer.Tick, m_LargeScrollTimer.Tick
        ' Each branch repeats its step only while the stored pointer position lies in the area
        ' that started it and the stored type matches. Moving off the button or strip therefore
        ' pauses the repeat without stopping the timer, and moving back resumes it.
        If m_AreaButtonTop.Rectangle.Contains(m_MousePosition) AndAlso m_ScrollEventType = ScrollEventType.SmallDecrement Then
            If m_Value > m_Minimum Then
                ScrollToNewValue(Math.Max(m_Value - m_SmallChange, m_Minimum))
            End If
        ElseIf m_AreaButtonBottom.Rectangle.Contains(m_MousePosition) AndAlso m_ScrollEventType = ScrollEventType.SmallIncrement Then
            ' Increments stop at Maximum - LargeChange + 1: with 0..100 and LargeChange 10 that is
            ' 91, so Value 88 with SmallChange 5 goes to 91 and then stops.
            Dim iScrollValueRange As Int32 = m_Maximum - m_LargeChange + 1
            If m_Value < iScrollValueRange Then
                ScrollToNewValue(Math.Min(m_Value + m_SmallChange, iScrollValueRange))
            End If
        ElseIf m_AreaLargeScrollTop.Rectangle.Contains(m_MousePosition) AndAlso m_ScrollEventType = ScrollEventType.LargeDecrement Then
            If m_Value > m_Minimum Then
                ScrollToNewValue(Math.Max(m_Value - m_LargeChange, m_Minimum))
            End If
        ElseIf m_AreaLargeScrollBottom.Rectangle.Contains(m_MousePosition) AndAlso m_ScrollEventType = ScrollEventType.LargeIncrement Then
            Dim iScrollValueRange As Int32 = m_Maximum - m_LargeChange + 1
            If m_Value < iScrollValueRange Then
                ScrollToNewValue(Math.Min(m_Value + m_LargeChange, iScrollValueRange))
            End If
        End If
    End Sub
#End Region

#Region "Mouse-Events"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' All drawing is left to the painter, which draws only the areas that meet the clip
        ' rectangle.
        m_Painter.OnPaint(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Returns early while the constructor sets MinimumSize and Size.
        If m_InitializingSize Then Exit Sub
        ' The cross size becomes the virtual width and the size along the scroll direction becomes
        ' the length; a vertical bar of 17x100 gets width 17 and length 100.
        If m_Orientation = Orientation.Vertical Then
            SetVirtualWidth(Size.Width)
            SetLength(Size.Height)
        Else
            SetVirtualWidth(Size.Height)
            SetLength(Size.Width)
        End If
        ' SetVirtualWidth and SetLength only flag and recompute the areas; the painters receive
        ' the changes here, and then the whole control is redrawn.
        For Each Area As Area In m_Areas
            If Area.HasRectangleChanges Then
                Area.UpdatePainter()
            End If
        Next
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Only the left button scrolls, and it acts on the area that was hovered before the press.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_MousePosition = e.Location
            m_AreaBackground.Selected = True
            If m_HooveredArea IsNot Nothing Then
                m_HooveredArea.Selected = True
                If m_HooveredArea Is m_AreaButtonTop Then
                    ' At a limit nothing happens: no step is taken, no timer starts, and the
                    ' stored event type keeps its previous value.
                    If m_Value > m_Minimum Then
                        m_ScrollEventType = ScrollEventType.SmallDecrement
                        ' One step happens at once on the press; the timer then repeats it every
                        ' 50 ms while the button is held.
                        ScrollToNewValue(Math.Max(m_Value - m_SmallChange, m_Minimum))
                        m_ScrollTimer.Start()
                    End If
                ElseIf m_HooveredArea Is m_AreaButtonBottom Then
                    Dim iScrollValueRange As Int32 = m_Maximum - m_LargeChange + 1
                    If m_Value < iScrollValueRange Then
                        m_ScrollEventType = ScrollEventType.SmallIncrement
                        ScrollToNewValue(Math.Min(m_Value + m_SmallChange, iScrollValueRange))
                        m_ScrollTimer.Start()
                    End If
                ElseIf m_HooveredArea Is m_AreaButtonScroll Then
                    m_ScrollEventType = ScrollEventType.ThumbTrack
                    If m_Orientation = Orientation.Vertical Then
                        ' The grab offset within the thumb; a pointer at 50 on a thumb starting at
                        ' 46 stores 4.
                        m_MovingDistance = e.Location.Y - m_AreaButtonScroll.Position
                    Else
                        m_MovingDistance = e.Location.X - m_AreaButtonScroll.Position
                    End If
                ElseIf m_HooveredArea Is m_AreaLargeScrollTop Then
                    If m_Value > m_Minimum Then
                        m_ScrollEventType = ScrollEventType.LargeDecrement
                        ScrollToNewValue(Math.Max(m_Value - m_LargeChange, m_Minimum))
                        ' Track clicks repeat through the slower 100 ms timer.
                        m_LargeScrollTimer.Start()
                    End If
                ElseIf m_HooveredArea Is m_AreaLargeScrollBottom Then
                    Dim iScrollValueRange As Int32 = m_Maximum - m_LargeChange + 1
                    If m_Value < iScrollValueRange Then
                        m_ScrollEventType = ScrollEventType.LargeIncrement
                        ScrollToNewValue(Math.Min(m_Value + m_LargeChange, iScrollValueRange))
                        m_LargeScrollTimer.Start()
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_ScrollTimer.Stop()
        m_LargeScrollTimer.Stop()
        m_AreaBackground.Selected = False
        If m_HooveredArea IsNot Nothing Then m_HooveredArea.Selected = False
        m_ScrollEventType = ScrollEventType.EndScroll
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' With no button held this is only hover tracking: the first area in m_Areas that contains
        ' the pointer wins, and the Hoovered flags change only when the area changes.
        If e.Button = Windows.Forms.MouseButtons.None Then
            m_AreaBackground.Hoovered = True
            Dim HooveredArea As Area = Nothing
            For Each Area As Area In m_Areas
                If Area.Rectangle.Contains(e.Location) AndAlso Area IsNot m_AreaBackground Then
                    HooveredArea = Area
                    Exit For
                End If
            Next
            If m_HooveredArea IsNot HooveredArea Then
                If m_HooveredArea IsNot Nothing Then m_HooveredArea.Hoovered = False
                m_HooveredArea = HooveredArea
                If m_HooveredArea IsNot Nothing Then m_HooveredArea.Hoovered = True
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left AndAlso m_ScrollEventType = ScrollEventType.ThumbTrack Then
            ' Thumb drag: this runs only after a press on the thumb has set ThumbTrack, and until
            ' mouse up or mouse leave resets it.
            Dim iPosition As Int32
            If m_Orientation = Orientation.Vertical Then
                iPosition = e.Y - m_MovingDistance
            Else
                iPosition = e.X - m_MovingDistance
            End If
            ' The thumb's start is kept between the end of the top button and the last place where
            ' the thumb still fits before the bottom button; with length 100, buttons of 17 and a
            ' thumb of 10, it may be 17..73.
            iPosition = Math.Max(Math.Min(iPosition, m_AreaBackground.Length - m_AreaButtonBottom.Length - m_AreaButtonScroll.Length), m_AreaButtonTop.Length)
            ' Areas are moved by pixels here rather than through GetScrollButton, so the thumb
            ' follows the pointer exactly instead of snapping to the rounded value.
            If (m_AreaButtonTop.Length + m_AreaLargeScrollTop.Length) <> iPosition Then
                Dim OldRect As Rectangle = m_Painter.AreaButtonScrollPainter.PaintRectangle
                m_AreaLargeScrollTop.Length = iPosition - m_AreaButtonTop.Length
                m_AreaButtonScroll.Position = iPosition
                m_AreaLargeScrollBottom.Position = m_AreaButtonScroll.Endposition
                m_AreaLargeScrollBottom.Length = m_AreaButtonBottom.Position - m_AreaLargeScrollBottom.Position
                For Each Area As Area In m_Areas
                    If Area.HasRectangleChanges Then
                        Area.UpdatePainter()
                    End If
                Next
                Dim NewRect As Rectangle = m_Painter.AreaButtonScrollPainter.PaintRectangle
                Invalidate(Rectangle.Union(OldRect, NewRect))

                ' The inverse of GetScrollButton's mapping. With 0..100 and LargeChange 10 there
                ' are 91 values of travel; with 56 free pixels and the thumb 29 pixels below the
                ' top button, the value is round(91*29/56) = 47.
                Dim fDifference As Single = CSng(m_Maximum - m_LargeChange + 1) - m_Minimum
                Dim fLength As Single = m_AreaBackground.Length - m_AreaButtonBottom.Length - m_AreaButtonScroll.Length - m_AreaButtonTop.Length
                Dim iNewValue As Int32
                ' Zero free length means the thumb fills the track, which maps to Minimum.
                If fLength <> 0 Then
                    Dim fPart As Single = iPosition - m_AreaButtonTop.Length
                    iNewValue = CInt(Math.Round(fDifference * fPart / fLength) + m_Minimum)
                Else
                    iNewValue = m_Minimum
                End If
                If m_Value <> iNewValue Then
                    Dim iOldValue As Int32 = m_Value
                    ' Value is set directly, without ResetScrollButton, so the thumb keeps its
                    ' pixel position; the event reports ThumbTrack.
                    m_Value = iNewValue
                    RaiseEvent Scroll(Me, New ScrollEventArgs(m_ScrollEventType, iOldValue, iNewValue, m_ScrollOrientation))
                End If
            End If
        Else
            'Speicherung der Mausposition für den ScrollTimer
            m_MousePosition = e.Location
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        m_AreaBackground.Hoovered = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' Leaving the control stops any repeat and ends a thumb drag by resetting the event type.
        m_ScrollTimer.Stop()
        m_LargeScrollTimer.Stop()
        If m_HooveredArea IsNot Nothing Then
            m_HooveredArea.Hoovered = False
            m_HooveredArea = Nothing
        End If
        m_AreaBackground.Hoovered = False
        m_ScrollEventType = ScrollEventType.EndScroll
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Every area is pushed to its painter, not just the changed ones, because the enabled
        ' state is not a layout change; ScrollBarPainter.OnPaint skips the thumb when its area
        ' reports Enabled as False.
        For Each Area As Area In m_Areas
            Area.UpdatePainter()
        Next
        Invalidate()
    End Sub
#End Region

End Class
