''' <summary>
''' Example for the Ctls library: an ImageTextItemControl with a few items, a RenderedMenuStrip
''' and a ColorWheelProfessionalTableControl share one renderer, so moving the wheel's marker
''' recolours the list and the menu.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents m_Wheel As New ColorWheelProfessionalTableControl
    Private m_Renderer As New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)

    Public Sub New()
        Text = "Ctls-Beispiel"
        ClientSize = New Size(400, 260)
        Dim Menu As New RenderedMenuStrip
        Menu.Items.Add("Datei")
        Menu.Renderer = m_Renderer
        Dim List As New ImageTextItemControl
        List.SetBounds(180, 30, 210, 220)
        List.Renderer = m_Renderer
        For Each Col As Color In New Color() {Color.Red, Color.Green, Color.Blue, Color.Orange, Color.Purple}
            Dim B As New Bitmap(48, 48)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Col)
            End Using
            List.Items.Add(New ImageTextItem(B, Col.Name))
        Next
        m_Wheel.Table = m_Renderer.BaseTable
        m_Wheel.StretchFactor = m_Renderer.StretchFactor
        m_Wheel.Hue = m_Renderer.ControlHue
        m_Wheel.SetBounds(10, 40, 158, 158)
        Controls.AddRange(New Control() {m_Wheel, List, Menu})
    End Sub

    Private Sub m_Wheel_Changed() Handles m_Wheel.Changed
        m_Renderer.SetHueAndStretchFactor(m_Wheel.Hue, m_Wheel.StretchFactor)
    End Sub

    Public Shared Sub Main()
        Application.Run(New ExampleForm)
    End Sub
End Class
