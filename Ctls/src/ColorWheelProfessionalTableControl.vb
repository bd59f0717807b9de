' Draws a 129-by-129 picker at offset (20, 10) and lets the user drag a circular marker across it.
' The horizontal axis is a hue from 0 to 1, and the vertical axis is a stretch factor from -1 to
' 1. Assigning Table reads the colors of a ProfessionalColorTable, finds their hue range and
' prepares two AHSLColor instances. OnPaint then builds a background bitmap on demand by sampling
' those two colors over the grid. Mouse input converts a point to Hue and StretchFactor, whose
' setters clamp the values, move the marker and invalidate only the area it covered; only mouse
' input raises Changed.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class ColorWheelProfessionalTableControl
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Color source that stays Nothing until Table is given a non-Nothing value. The background
    ''' bitmap cannot be built before then, because it reads the colors GetColors_First derives from
    ''' this table.
    ''' </summary>
    Dim m_Table As ProfessionalColorTable
    ''' <summary>
    ''' Midpoint between the lowest and highest hue among the table colors, set by GetColors_First
    ''' and used as the starting center for every stretch.
    ''' </summary>
    Dim m_MidHue As Decimal
    Dim m_Hue As Double
    Dim m_StretchFactor As Decimal
    ''' <summary>
    ''' Cached background, set to Nothing whenever the table changes so that the next OnPaint
    ''' rebuilds it.
    ''' </summary>
    Dim m_BackBitmap As Bitmap
    Dim m_LeftText As String
    Dim m_BottomText As String
    Dim m_LeftTextPosition As Point
    Dim m_BottomTextPosition As Point
    ''' <summary>
    ''' Pixel center of the marker in control coordinates, kept in step with m_Hue and
    ''' m_StretchFactor by RefreshMarkerPosition.
    ''' </summary>
    Dim m_MarkerPosition As Point

    Public Event Changed()

    ''' <summary>
    ''' The hue caption sits below the background bitmap, the stretch caption left of it, rotated
    ''' to read upwards.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' User painting with double buffering avoids flicker when small marker areas are
        ' invalidated during a drag.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        ' Same origin and size as the background bitmap drawn in OnPaint, so only clicks on the
        ' bitmap start a drag.
        m_ControlRectangle = New Rectangle(20, 10, 129, 129)
        m_BottomText = "Farbton"
        m_LeftText = "Streckung"
        m_BottomTextPosition = New Point(20, 141)
        m_LeftTextPosition = New Point(2, 138)
    End Sub

    ''' <summary>
    ''' The two colors that get stretched; both also count toward the hue range computed in
    ''' GetColors_First.
    ''' </summary>
    Dim m_ButtonCheckedGradientEnd As AHSLColor
    Dim m_ToolStripGradientMiddle As AHSLColor

    Property Hue() As Double
        Get
            Return m_Hue
        End Get
        Set(ByVal Value As Double)
            Dim newHue As Double
            ' Clamped to 0..1, so 1.3 becomes 1 and -0.2 becomes 0. Setting an unchanged value
            ' does nothing, and this setter never raises Changed.
            newHue = Math.Max(0, Math.Min(1, Value))
            If m_Hue <> newHue Then
                m_Hue = newHue
                RefreshMarkerPosition()
            End If
        End Set
    End Property

    Property StretchFactor() As Decimal
        Get
            Return m_StretchFactor
        End Get
        Set(ByVal Value As Decimal)
            Dim newStretchFactor As Decimal
            ' Clamped to -1..1; as with Hue, only an actual change moves the marker.
            newStretchFactor = Math.Max(-1D, Math.Min(1D, Value))
            If m_StretchFactor <> newStretchFactor Then
                m_StretchFactor = newStretchFactor
                RefreshMarkerPosition()
            End If
        End Set
    End Property

    WriteOnly Property Table() As ProfessionalColorTable
        Set(ByVal Value As ProfessionalColorTable)
            ' Nothing and the table already assigned are both ignored, leaving the colors and
            ' bitmap as they are.
            If m_Table Is Value OrElse Value Is Nothing Then
                Exit Property
            End If
            m_Table = Value
            GetColors_First()
            ' The old bitmap was sampled from the previous table's colors; dropping it makes the
            ' next OnPaint regenerate it.
            If m_BackBitmap IsNot Nothing Then m_BackBitmap.Dispose()
            m_BackBitmap = Nothing
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Maps Hue 0..1 to X 20..148 and StretchFactor -1..1 to Y 10..138, matching where the bitmap
    ''' is drawn. For example, Hue 1 and StretchFactor -1 give (148, 10), and Hue 0 with
    ''' StretchFactor 1 gives (20, 138).
    ''' </summary>
    Private Function GetMarkerPosition(ByVal Hue As Double, ByVal StretchFactor As Decimal) As Point
        'Ermittelt den Abstand zu den Rändern des Controls
        Dim X As Integer = CInt(Hue * 128) + 20
        Dim Y As Integer = StretchFactor * 64 + 64 + 10
        Return New Point(X, Y)
    End Function

    ''' <summary>
    ''' Converts every listed table color to AHSLColor, tracks the lowest and highest hue, and
    ''' stores their midpoint. It then hands the midpoint and the range to the two colors kept in
    ''' fields. For example, hues from 0.1 to 0.7 give a midpoint of 0.4 and a distance of 0.6.
    ''' </summary>
    Private Sub GetColors_First()
        Dim Colors As New List(Of AHSLColor)
        Colors.Add(New AHSLColor(m_Table.ButtonCheckedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ButtonCheckedGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.ButtonCheckedHighlight))
        Colors.Add(New AHSLColor(m_Table.ButtonCheckedHighlightBorder))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedBorder))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedHighlight))
        Colors.Add(New AHSLColor(m_Table.ButtonPressedHighlightBorder))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedBorder))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedHighlight))
        Colors.Add(New AHSLColor(m_Table.ButtonSelectedHighlightBorder))
        Colors.Add(New AHSLColor(m_Table.CheckBackground))
        Colors.Add(New AHSLColor(m_Table.CheckPressedBackground))
        Colors.Add(New AHSLColor(m_Table.CheckSelectedBackground))
        Colors.Add(New AHSLColor(m_Table.GripDark))
        Colors.Add(New AHSLColor(m_Table.GripLight))
        Colors.Add(New AHSLColor(m_Table.ImageMarginGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ImageMarginGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ImageMarginGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.ImageMarginRevealedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ImageMarginRevealedGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ImageMarginRevealedGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.MenuBorder))
        Colors.Add(New AHSLColor(m_Table.MenuItemBorder))
        Colors.Add(New AHSLColor(m_Table.MenuItemPressedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.MenuItemPressedGradientEnd))
        Colors.Add(New AHSLColor(m_Table.MenuItemPressedGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.MenuItemSelected))
        Colors.Add(New AHSLColor(m_Table.MenuItemSelectedGradientBegin))
        Colors.Add(New AHSLColor(m_Table.MenuItemSelectedGradientEnd))
        Colors.Add(New AHSLColor(m_Table.MenuStripGradientBegin))
        Colors.Add(New AHSLColor(m_Table.MenuStripGradientEnd))
        Colors.Add(New AHSLColor(m_Table.OverflowButtonGradientBegin))
        Colors.Add(New AHSLColor(m_Table.OverflowButtonGradientEnd))
        Colors.Add(New AHSLColor(m_Table.OverflowButtonGradientMiddle))
        Colors.Add(New AHSLColor(m_Table.RaftingContainerGradientBegin))
        Colors.Add(New AHSLColor(m_Table.RaftingContainerGradientEnd))
        Colors.Add(New AHSLColor(m_Table.SeparatorDark))
        Colors.Add(New AHSLColor(m_Table.SeparatorLight))
        Colors.Add(New AHSLColor(m_Table.StatusStripGradientBegin))
        Colors.Add(New AHSLColor(m_Table.StatusStripGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ToolStripBorder))
        Colors.Add(New AHSLColor(m_Table.ToolStripContentPanelGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ToolStripContentPanelGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ToolStripDropDownBackground))
        Colors.Add(New AHSLColor(m_Table.ToolStripGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ToolStripPanelGradientBegin))
        Colors.Add(New AHSLColor(m_Table.ToolStripPanelGradientEnd))
        Colors.Add(New AHSLColor(m_Table.ToolStripGradientEnd))
        ' These two are kept in fields because the bitmap sampling stretches them later. Adding
        ' them to the list lets their hues count toward the range too.
        m_ButtonCheckedGradientEnd = New AHSLColor(m_Table.ButtonCheckedGradientEnd)
        m_ToolStripGradientMiddle = New AHSLColor(m_Table.ToolStripGradientMiddle)
        Colors.Add(m_ButtonCheckedGradientEnd)
        Colors.Add(m_ToolStripGradientMiddle)
        ' The start values guarantee that the first color replaces both; the list always holds
        ' entries, so neither survives unchanged.
        Dim Min As Double = Double.MaxValue
        Dim Max As Double = Double.MinValue
        For Each c As AHSLColor In Colors
            If c.Hue < Min Then
                Min = c.Hue
            End If
            If c.Hue > Max Then
                Max = c.Hue
            End If
        Next
        m_MidHue = CDec((Max + Min) / 2)
        Dim MaxDistance As Decimal = CDec(Max - Min)
        m_ButtonCheckedGradientEnd.CalculateHueDistance(m_MidHue, MaxDistance)
        m_ToolStripGradientMiddle.CalculateHueDistance(m_MidHue, MaxDistance)
    End Sub

    ''' <summary>
    ''' Samples the button-checked end color for one grid point. The call mutates both AHSLColor
    ''' fields, so each result depends on them having been prepared by GetColors_First.
    ''' </summary>
    Private Function GetButtonCheckedGradientEndColor(ByVal Hue As Double, _
            ByVal StretchFactor As Decimal) As Color
        m_ToolStripGradientMiddle.GetStretchedColor(m_MidHue, StretchFactor)
        ' The first stretch around m_MidHue only serves to read StretchedHue. For example, a mid
        ' hue of 0.4, a stretched hue of 0.5 and Hue 0.25 give an offset of 0.25 and a new mid of
        ' 0.15.
        Dim HueOffset As Decimal _
            = CDec(m_ToolStripGradientMiddle.StretchedHue - Hue)
        Dim NewMid As Decimal = m_MidHue - HueOffset
        m_ButtonCheckedGradientEnd.GetStretchedColor(NewMid, _
            StretchFactor)
        ' The tool strip color is also restretched around the same center, so both fields are left
        ' consistent after the call.
        m_ToolStripGradientMiddle.GetStretchedColor(NewMid, _
            StretchFactor)
        Return m_ButtonCheckedGradientEnd.DisplayColor
    End Function

    ''' <summary>
    ''' Runs the same steps as GetButtonCheckedGradientEndColor but returns the tool strip middle
    ''' color. Either way, both fields end up stretched around the new center.
    ''' </summary>
    Private Function GetToolStripGradientMiddleColor(ByVal Hue As Double, _
            ByVal StretchFactor As Decimal) As Color
        m_ToolStripGradientMiddle.GetStretchedColor(m_MidHue, StretchFactor)
        Dim HueOffset As Decimal _
            = CDec(m_ToolStripGradientMiddle.StretchedHue - Hue)
        Dim NewMid As Decimal = m_MidHue - HueOffset
        m_ButtonCheckedGradientEnd.GetStretchedColor(NewMid, _
            StretchFactor)
        m_ToolStripGradientMiddle.GetStretchedColor(NewMid, _
            StretchFactor)
        Return m_ToolStripGradientMiddle.DisplayColor
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Built on first paint and again after a table change, which requires Table to have been
        ' assigned.
        If m_BackBitmap Is Nothing Then
            CreateBackBitmap()
        End If
        ' (20, 10) matches m_ControlRectangle and the offsets in GetMarkerPosition, so the marker
        ' lines up with the sampled colors beneath it.
        g.DrawImage(m_BackBitmap, New Point(20, 10))
        g.DrawString(m_BottomText, Font, Brushes.Black, m_BottomTextPosition)
        ' Rotated by 270 degrees so the stretch caption runs upward along the left edge.
        SharedFunctions.DrawRotatedText(g, m_LeftTextPosition, 270, m_LeftText, Font, Brushes.Black)
        'converts Marker position to a rectangleF
        Dim MarkerPosAsRectF As RectangleF _
            = New RectangleF(m_MarkerPosition.X - 5, m_MarkerPosition.Y - 5, 10, 10)
        'Draws a simple circle as marker to show its actual position
        g.DrawEllipse(Pens.Black, MarkerPosAsRectF) 'draws the outer
        'circle in black
        MarkerPosAsRectF.Inflate(-1, -1) 'makes it smaler
        ' Set only after the outer circle is drawn, so within this call only the inner white
        ' circle is drawn with anti-aliasing.
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.DrawEllipse(Pens.White, MarkerPosAsRectF) 'draws the inner
        'circle in white
    End Sub

    ''' <summary>
    ''' True while a left-button drag that began on the bitmap is in progress.
    ''' </summary>
    Private m_IsMouseDown As Boolean
    Private m_ControlRectangle As Rectangle

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If
        ' Clicks outside the bitmap are ignored. Once a drag has begun, moves outside it are still
        ' followed, and the property setters clamp the result to the edge.
        If Not m_ControlRectangle.Contains(e.Location) Then
            Exit Sub
        End If
        m_IsMouseDown = True
        MoveMarkerToPosition(e.Location)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Releasing any button ends the drag.
        m_IsMouseDown = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_IsMouseDown Then
            MoveMarkerToPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetMarkerPosition; the property setters clamp the point to the bitmap. For
    ''' example, (84, 74) gives Hue 0.5 and StretchFactor 0.
    ''' </summary>
    Private Sub MoveMarkerToPosition(ByVal Position As Point)
        Hue = (Position.X - 20) / 128
        StretchFactor = (Position.Y - 10 - 64) / 64D
        ' Raised on every mouse-driven update, even when the clamped values did not change.
        RaiseEvent Changed()
    End Sub

    ''' <summary>
    ''' Repaints only the union of the old and new marker areas. The marker reaches 5 pixels from
    ''' its center, so 12-pixel squares leave a one-pixel margin. Moving from (84, 74) to (148, 74)
    ''' invalidates X 78 to 154 and Y 68 to 80.
    ''' </summary>
    Private Sub RefreshMarkerPosition()
        Dim NewPos As Point = GetMarkerPosition(m_Hue, m_StretchFactor)
        If m_MarkerPosition.X <> NewPos.X OrElse m_MarkerPosition.Y <> NewPos.Y Then
            Dim OldPos As Rectangle = New Rectangle( _
                m_MarkerPosition.X - 6, m_MarkerPosition.Y - 6, _
                12, _
                12)
            m_MarkerPosition = NewPos
            Dim NewR As Rectangle = New Rectangle( _
                m_MarkerPosition.X - 6, m_MarkerPosition.Y - 6, _
                12, _
                12)
            Invalidate(Rectangle.Union(OldPos, NewR))
        End If
    End Sub

    ''' <summary>
    ''' The bitmap is 129 pixels square so that indices 0 through 128 each get a column, which makes
    ''' hue i / 128 run from 0 to 1 inclusive.
    ''' </summary>
    Private Sub CreateBackBitmap()
        m_BackBitmap = New Bitmap(129, 129, _
            Imaging.PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(m_BackBitmap)
            Dim p As New Pen(Color.White)
            For i As Integer = 0 To 128
                ' Each column is filled with the tool strip middle color for its hue at stretch 0.
                p.Color = GetToolStripGradientMiddleColor(i / 128, 0)
                g.DrawLine(p, i, 0, i, 128)
            Next i
            For i As Integer = 0 To 128
                Dim Hue As Double = i / 128
                ' Every eighth row from 0 to 128 (17 rows) gets short segments in the
                ' button-checked color. Row j maps to stretch (j - 64) / 64, so row 0 is -1, row
                ' 64 is 0 and row 128 is 1. This is the same scale the marker uses, with Y = j +
                ' 10.
                For j As Integer = 0 To 128 Step 8
                    p.Color = GetButtonCheckedGradientEndColor( _
                        Hue, (j - 64D) / 64D _
                        )
                    ' Each segment runs from column i to i + 1 along a single row.
                    g.DrawLine(p, i, j, i + 1, j)
                Next
            Next i
            p.Dispose()
        End Using
    End Sub
End Class
