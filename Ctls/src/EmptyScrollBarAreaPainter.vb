''' <summary>
''' A ScrollBarAreaPainter that reports its area's rectangle as the paint rectangle and does nothing
''' on mouse events, Update or OnPaint, so an area using it draws nothing and ignores the mouse.
''' </summary>
Public Class EmptyScrollBarAreaPainter
    Inherits ScrollBarAreaPainter

    Public Overrides ReadOnly Property PaintRectangle() As System.Drawing.Rectangle
        Get
            Return Area.Rectangle
        End Get
    End Property

    Public Overrides Sub OnMouseDown()

    End Sub

    Public Overrides Sub OnMouseEnter()

    End Sub

    Public Overrides Sub OnMouseLeave()

    End Sub

    Public Overrides Sub OnMouseUp()

    End Sub

    Public Overrides Sub Update()

    End Sub

    Public Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
End Class
