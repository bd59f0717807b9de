''' <summary>
''' A ToolStrip whose ColorWheelToolStripRenderer is created with ControlHue 0.4, and which
''' invalidates itself on the renderer's Changed event and when the renderer is replaced.
''' </summary>
Public Class RenderedToolStrip : Inherits ToolStrip

  WithEvents m_Renderer As ColorWheelToolStripRenderer

  Public Sub New()
    MyBase.New()
    m_Renderer = New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)
    m_Renderer.ControlHue = 0.4
    MyBase.Renderer = m_Renderer
  End Sub

  Public Shadows Property Renderer() As ColorWheelToolStripRenderer
    Get
      Return DirectCast(MyBase.Renderer, ColorWheelToolStripRenderer)
    End Get
    Set(ByVal value As ColorWheelToolStripRenderer)
      ' Repointing the WithEvents field moves the Changed handler to the new renderer.
      m_Renderer = value
      MyBase.Renderer = value
      Invalidate()
    End Set
  End Property

  Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
    Invalidate()
  End Sub

End Class
