' Models one region of a custom scroll bar as a start position and a length along the bar's axis.
' The Position and Length setters only flag HasRectangleChanges, and UpdatePainter then rebuilds
' the rectangle, lets the painter update and clears the flag. Hoovered and Selected pass their
' transitions to the painter's mouse callbacks and invalidate the painter's region of the scroll
' bar. The Painter must be set before Hoovered, Selected or UpdatePainter is used, since each of
' them calls it.
Partial Public Class Area

#Region " Felder "
Private m_ScrollBar As CustomScrollBarBase

Private m_Painter As ScrollBarAreaPainter
Private m_Position As Integer
Private m_Length As Integer
Private m_Selected As Boolean
Private m_Hoovered As Boolean
Private m_Rectangle As Rectangle
Private m_HasRectangleChanges As Boolean
#End Region

Public Sub New(ByVal ScrollBar As CustomScrollBarBase)
  m_ScrollBar = ScrollBar
End Sub

#Region " Eigenschaften "
Public WriteOnly Property Painter() As ScrollBarAreaPainter
  Set(ByVal value As ScrollBarAreaPainter)
    m_Painter = Value
    ' Gives the painter a back-reference to this area.
    m_Painter.Area = Me
  End Set
End Property

Public ReadOnly Property Rectangle() As System.Drawing.Rectangle
  Get
    Return m_Rectangle
  End Get
End Property

Public ReadOnly Property Orientation() As System.Windows.Forms.Orientation
  Get
    Return m_ScrollBar.Orientation
  End Get
End Property

Public ReadOnly Property Enabled() As Boolean
  Get
    Return m_ScrollBar.Enabled
  End Get
End Property

''' <summary>
''' For example, Position 20 and Length 50 give 70.
''' </summary>
Public ReadOnly Property Endposition() As Integer
  Get
    Return m_Position + m_Length
  End Get
End Property

Public Property HasRectangleChanges() As Boolean
  Get
    Return m_HasRectangleChanges
  End Get
  Set(ByVal value As Boolean)
    m_HasRectangleChanges = Value
  End Set
End Property

Public Property Position() As Integer
  Get
    Return m_Position
  End Get
  Set(ByVal value As Integer)
    ' An unchanged value leaves the flag as it is.
    If (m_Position <> Value) Then
      m_Position = Value
      m_HasRectangleChanges = True
    End If
  End Set
End Property

Public Property Length() As Integer
  Get
    Return m_Length
  End Get
  Set(ByVal value As Integer)
    If (m_Length <> Value) Then
      m_Length = Value
      m_HasRectangleChanges = True
    End If
  End Set
End Property

Public Property Hoovered() As Boolean
  Get
    Return m_Hoovered
  End Get
  Set(ByVal value As Boolean)
    If (m_Hoovered <> Value) Then
      m_Hoovered = Value
      If m_Hoovered Then
        m_Painter.OnMouseEnter()
      Else
        m_Painter.OnMouseLeave()
      End If
      ' Only the painter's PaintRectangle is invalidated, not the whole scroll bar.
      m_ScrollBar.Invalidate(m_Painter.PaintRectangle)
    End If
  End Set
End Property

Public Property Selected() As Boolean
  Get
    Return m_Selected
  End Get
  Set(ByVal value As Boolean)
    If (m_Selected <> Value) Then
      m_Selected = Value
      If m_Selected Then
        m_Painter.OnMouseDown()
      Else
        m_Painter.OnMouseUp()
      End If
      m_ScrollBar.Invalidate(m_Painter.PaintRectangle)
    End If
  End Set
End Property
#End Region

#Region " Methoden "
Public Sub UpdatePainter()
  ' The rectangle is rebuilt first so it is current when the painter updates.
  GetRectangle()
  m_Painter.Update()
  m_HasRectangleChanges = False
End Sub

''' <summary>
''' Position and Length run along the bar's axis, the bar's VirtualWidth across it.
''' </summary>
Private Sub GetRectangle()
  If m_ScrollBar.Orientation = System.Windows.Forms.Orientation.Vertical Then
    ' Vertical example: Position 20, Length 50 and VirtualWidth 15 give the rectangle (0, 20, 15,
    ' 50).
    m_Rectangle = New Rectangle(0, m_Position, m_ScrollBar.VirtualWidth, m_Length)
  Else
    m_Rectangle = New Rectangle(m_Position, 0, m_Length, m_ScrollBar.VirtualWidth)
  End If
End Sub

Public Sub Invalidate(ByVal Rect As Rectangle)
  m_ScrollBar.Invalidate(Rect)
End Sub

#End Region

End Class
