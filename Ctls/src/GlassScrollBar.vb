''' <summary>
''' A scroll bar built on CustomScrollBarBase with a GlassScrollBarPainter, whose BackColor,
''' ForeColor, HooverColor and SelectionColor are copied from a ColorWheelToolStripRenderer's
''' control back colour and colour table. They are read again and the control invalidated when the
''' renderer raises Changed or a renderer is assigned; assigning Nothing is ignored, and because the
''' field is WithEvents the Changed handler follows the new renderer.
''' </summary>
Public Class GlassScrollBar
    Inherits CustomScrollBarBase

    Private WithEvents m_Renderer As ColorWheelToolStripRenderer

    Public Sub New()
        MyBase.New(New GlassScrollBarPainter)
        m_Renderer = New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)
        GetRendererColors()
    End Sub

    Public Property Renderer() As ColorWheelToolStripRenderer
        Get
            Return m_Renderer
        End Get
        Set(ByVal Rend As ColorWheelToolStripRenderer)
            If Not Rend Is Nothing Then
                m_Renderer = Rend
                GetRendererColors()
                Invalidate()
            End If
        End Set
    End Property

    Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
        GetRendererColors()
        Invalidate()
    End Sub

    Private Sub GetRendererColors()
        BackColor = m_Renderer.ControlBackColor
        ForeColor = m_Renderer.ColorTable.ToolStripGradientMiddle
        HooverColor = m_Renderer.ColorTable.MenuItemPressedGradientBegin
        SelectionColor = m_Renderer.ColorTable.MenuItemPressedGradientEnd
    End Sub
End Class
