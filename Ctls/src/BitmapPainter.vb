' Shows one bitmap centred in the control, enlarged by whole factors so each source pixel becomes
' a hard-edged square, on a background and frame coloured from a ColorWheelToolStripRenderer.
' GetPensAndColors caches the renderer's colours at construction, when the renderer is replaced
' and whenever it raises Changed. GetBitmapRect caches the target rectangle at construction, when
' the bitmap changes and on resize. OnPaint reads only these cached values.
Partial Public Class BitmapPainter
    Inherits Control

    Private m_Bitmap As Bitmap
    Private m_BitmapRect As RectangleF
    Private m_LightLinePen As Pen
    Private m_DarkLinePen As Pen
    Private m_BackColor As Color
    Private WithEvents m_Renderer As ColorWheelToolStripRenderer

    Public Sub New()
        MyBase.New()
        ' The renderer must exist before GetPensAndColors reads its pens and back colour below.
        m_Renderer = New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)
        m_Renderer.ControlHue = 0.4
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        GetPensAndColors()
        GetBitmapRect()
    End Sub

    Public Property Renderer() As ColorWheelToolStripRenderer
        Get
            Return m_Renderer
        End Get
        Set(ByVal Value As ColorWheelToolStripRenderer)
            ' Nothing and the current instance are ignored. Assigning the WithEvents field moves
            ' the Changed handler to the new renderer.
            If Value IsNot Nothing AndAlso m_Renderer IsNot Value Then
                m_Renderer = Value
                GetPensAndColors()
                Invalidate()
            End If
        End Set
    End Property

    Public WriteOnly Property Bitmap() As Bitmap
        Set(ByVal Value As Bitmap)
            If m_Bitmap IsNot Value Then
                m_Bitmap = Value
                GetBitmapRect()
                Invalidate()
            End If
        End Set
    End Property

    Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
        GetPensAndColors()
        Invalidate()
    End Sub

    Private Sub GetPensAndColors()
        m_LightLinePen = m_Renderer.SeparatorLightPen
        m_DarkLinePen = m_Renderer.SeparatorDarkPen
        m_BackColor = m_Renderer.ControlBackColor
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim G As Graphics = e.Graphics
        G.Clear(m_BackColor)
        ' Only the clear is drawn when the rectangle is empty, which is the case without a bitmap
        ' or when the 10 pixel margins leave no room.
        If m_BitmapRect.Width >= 1 AndAlso m_BitmapRect.Height >= 1 Then
            If m_Bitmap IsNot Nothing Then
                Dim OldPixelOffsetMode As System.Drawing.Drawing2D.PixelOffsetMode = G.PixelOffsetMode
                Dim OldInterpolationMode As System.Drawing.Drawing2D.InterpolationMode = G.InterpolationMode
                G.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                ' Nearest-neighbour sampling keeps enlarged pixels as hard-edged squares. Both
                ' modes are restored afterwards for any later drawing on the same Graphics.
                G.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                G.DrawImage(m_Bitmap, m_BitmapRect)
                G.PixelOffsetMode = OldPixelOffsetMode
                G.InterpolationMode = OldInterpolationMode
            End If
            ' A light rule runs along the control's bottom edge. Then comes a frame around the
            ' bitmap, light on its bottom and right edges and dark on its top and left.
            G.DrawLine(m_LightLinePen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
            G.DrawLine(m_LightLinePen, m_BitmapRect.Left, m_BitmapRect.Bottom, m_BitmapRect.Right, m_BitmapRect.Bottom)
            G.DrawLine(m_LightLinePen, m_BitmapRect.Right, m_BitmapRect.Top, m_BitmapRect.Right, m_BitmapRect.Bottom)
            G.DrawLine(m_DarkLinePen, m_BitmapRect.Left, m_BitmapRect.Top, m_BitmapRect.Right, m_BitmapRect.Top)
            G.DrawLine(m_DarkLinePen, m_BitmapRect.Left, m_BitmapRect.Top, m_BitmapRect.Left, m_BitmapRect.Bottom)
        End If
    End Sub

    ''' <summary>
    ''' Centres the bitmap, enlarged by the largest whole factor that leaves a 10 pixel margin, so
    ''' every pixel becomes an equal square. A bitmap larger than that space is shrunk to fit.
    ''' Without a bitmap the rectangle is empty.
    ''' </summary>
    Private Sub GetBitmapRect()
        If m_Bitmap Is Nothing Then
            m_BitmapRect = RectangleF.Empty
        Else
            ' Example: a 16×16 bitmap in a 100×80 control gives min(80/16, 60/16) = 3.75, floored
            ' to 3, so 48×48. A 200×100 bitmap gives min(0.4, 0.6) = 0.4 and becomes 80×40,
            ' because factors below 1 are not floored.
            Dim Factor As Single = Math.Min(Math.Max(Me.Width - 20, 0) / m_Bitmap.Width, Math.Max(Me.Height - 20, 0) / m_Bitmap.Height)
            If Factor >= 1 Then Factor = CSng(Math.Floor(Factor))
            m_BitmapRect = Rect.GetCenterRect(Me.Width, Me.Height, CInt(m_Bitmap.Width * Factor), CInt(m_Bitmap.Height * Factor))
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        GetBitmapRect()
        Invalidate()
    End Sub
End Class
