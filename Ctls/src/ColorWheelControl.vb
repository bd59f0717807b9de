''' <summary>
''' Base for controls whose colours come from a replaceable ColorWheelToolStripRenderer.
''' </summary>
Public MustInherit Class ColorWheelControl
    Inherits Control
    Public MustOverride Property Renderer() As ColorWheelToolStripRenderer
End Class
