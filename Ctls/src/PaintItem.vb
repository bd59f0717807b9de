' Draws an item as a vertical two-color gradient with a border, animating toward the renderer's
' ButtonColors for its pressed, hovered and selected flags. A real change to any flag stops the
' running BiColorTimer and starts another one from the shown colors to the new target. Each
' Colors_Changed tick copies the timer's colors and invalidates the item's rectangle. Control must
' be set before any state changes, since they read its Renderer.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public MustInherit Class PaintItem
  Private m_Control As ColorWheelControl
  Friend m_Rectangle As Rectangle
  Private m_Selected As Boolean = False
  Private m_Hoovered As Boolean = False
  Private m_MouseDown As Boolean = False
  Private WithEvents m_ColTimer As New BiColorTimer
  Friend m_ActiveColors As BiColor
  Public Sub New(ByVal Selected As Boolean)
    m_Selected = Selected
  End Sub

  Public Overridable Property Rectangle() As Rectangle
    Get
      Return m_Rectangle
    End Get
    Set(ByVal value As System.Drawing.Rectangle)
      m_Rectangle = value
    End Set
  End Property

  Public Property Control() As ColorWheelControl
    Get
      Return m_Control
    End Get
    Set(ByVal value As ColorWheelControl)
      m_Control = value
      ' The initial colors use only the Selected flag, with no animation.
      m_ActiveColors = m_Control.Renderer.ButtonColors(False, False, m_Selected)
    End Set
  End Property

  Public Property Selected() As Boolean
    Get
      Return m_Selected
    End Get
    Set(ByVal value As Boolean)
      If m_Selected <> value Then
        m_Selected = value
        SetNewState(100)
      End If
    End Set
  End Property

  Public Property Hoovered() As Boolean
    Get
      Return m_Hoovered
    End Get
    Set(ByVal value As Boolean)
      If m_Hoovered <> value Then
        m_Hoovered = value
        If m_Hoovered Then
          SetNewState(100)
        Else
          ' Leaving hover passes 500 instead of 100, so the fade back is slower.
          SetNewState(500)
        End If
      End If
    End Set
  End Property

  Public Property MouseDown() As Boolean
    Get
      Return m_MouseDown
    End Get
    Set(ByVal value As Boolean)
      If m_MouseDown <> value Then
        m_MouseDown = value
        SetNewState(100)
      End If
    End Set
  End Property
  Public Sub RefreshColors()
    m_ActiveColors = m_Control.Renderer.ButtonColors(m_MouseDown, m_Hoovered, m_Selected)

  End Sub
  Public MustOverride Sub DisposeBitmap()

  Public Overridable Sub OnPaint(ByVal e As PaintEventArgs)
    If e.ClipRectangle.IntersectsWith(Rectangle) Then
      With e.Graphics
        ' Width-2 and Height-1 keep the border inside the item, since DrawRectangle reaches one
        ' pixel past both. A 100×30 item at 0,0 gets its border at x 98 and y 29.
        Dim R As New Rectangle(m_Rectangle.X, m_Rectangle.Top, m_Rectangle.Width - 2, m_Rectangle.Height - 1)
        Dim LB As New LinearGradientBrush(R, m_ActiveColors.Color1, m_ActiveColors.Color2, LinearGradientMode.Vertical)
        'Rectangle füllen
        .FillRectangle(LB, R)
        LB.Dispose()
        ' The border takes the fill's Color1 alpha, so it fades together with the gradient.
        Dim P As New Pen(Color.FromArgb(m_ActiveColors.Color1.A, m_Control.Renderer.MenuBorderPen.Color))
        'Rahmen anzeigen
        .DrawRectangle(P, R)
        P.Dispose()
      End With
    End If
  End Sub

  Private Sub SetNewState(ByVal MilliSeconds As Integer)
    ChangeColors(m_Control.Renderer.ButtonColors(m_MouseDown, m_Hoovered, m_Selected), _
    MilliSeconds)
  End Sub
  ''' <summary>
  ''' Starting from m_ActiveColors lets an interrupted transition continue from the blend currently
  ''' shown. Reassigning the WithEvents field moves the Colors_Changed handler to the new timer.
  ''' </summary>
  Private Sub ChangeColors(ByVal EndColors As BiColor, ByVal MilliSeconds As Integer)
    'Vorherigen Timer beenden
    m_ColTimer.StopTimer()
    'Neuen Timer erzeugen
    m_ColTimer = New BiColorTimer(New GradientCollection(m_ActiveColors.Color1, EndColors.Color1), _
              New GradientCollection(m_ActiveColors.Color2, EndColors.Color2), MilliSeconds)
    'Timer starten
    m_ColTimer.StartTimer()
  End Sub

  Private Sub m_ColTimer_Colors_Changed() Handles m_ColTimer.Colors_Changed
    m_ActiveColors = m_ColTimer.ActiveColors
    m_Control.Invalidate(m_Rectangle)
  End Sub

End Class
