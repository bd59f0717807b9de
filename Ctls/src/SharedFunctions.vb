Imports System.Drawing.Drawing2D

Public Class SharedFunctions
    'It returns a round or an oval path of GraphicsPath type. _
    'X and Y are the coordinates of the path.
    'Width would be the width of the ellipse that represents the edges of the round path.
    'This is also the width of the path. _
    'Height would be the height of the ellipse that represents the edges of the round path.
    'This is also the height of the path. _
    'If the height of the path is greater than its width,
    'then the Radius parameter sets the height of the path
    '(the Width parameter should be equal to the radius in this case). _
    'Otherwise, the path's width (which depends on the value of the Width parameter) is
    'twice the radius, and the Radius parameter sets the width of the path.
    Shared Function GetRoundPath(ByVal X As Single, ByVal Y As Single, _
    ByVal Width As Single, ByVal Height As Single, ByVal Radius As Single) As GraphicsPath
        ' The caller owns the returned path and should dispose it. Example: Width 100, Height 40
        ' and Radius 10 at (0,0) put the 20 by 20 corner arcs at (80,0), (80,20), (0,20) and
        ' (0,0).
        Dim GP As New GraphicsPath
        ' Segments run clockwise from the top edge, and GraphicsPath links each one to the next,
        ' so the side and corner order must stay as it is.
        GP.AddLine(X + Radius, Y, X + Width - Radius * 2, Y)
        ' GDI+ angles run clockwise from the x axis, so start angles 270, 0, 90 and 180 pick the
        ' top-right, bottom-right, bottom-left and top-left corners.
        GP.AddArc(X + Width - Radius * 2, Y, Radius * 2, Radius * 2, 270, 90)
        GP.AddLine(X + Width, Y + Radius, X + Width, Y + Height - Radius * 2)
        GP.AddArc(X + Width - Radius * 2, Y + Height - Radius * 2, Radius * 2, _
            Radius * 2, 0, 90)
        GP.AddLine(X + Width - Radius * 2, Y + Height, X + Radius, Y + Height)
        GP.AddArc(X, Y + Height - Radius * 2, Radius * 2, Radius * 2, 90, 90)
        GP.AddLine(X, Y + Height - Radius * 2, X, Y + Radius)
        GP.AddArc(X, Y, Radius * 2, Radius * 2, 180, 90)
        GP.CloseFigure()
        Return GP
    End Function

    'Given two colors, it returns a color - which is a combination of the two colors.
    Shared Function MidColor(ByVal Col1 As Color, ByVal Col2 As Color) As Color
        Dim a, r, g, b As Single
        ' Widening to Integer stops the Byte sum from overflowing. Halves round to even, so 255
        ' and 0 give 128 and 10 and 11 give 10.
        a = CSng(Math.Round((CInt(Col1.A) + Col2.A) / 2))
        r = CSng(Math.Round((CInt(Col1.R) + Col2.R) / 2))
        g = CSng(Math.Round((CInt(Col1.G) + Col2.G) / 2))
        b = CSng(Math.Round((CInt(Col1.B) + Col2.B) / 2))
        Return Color.FromArgb(a, r, g, b)
    End Function

    'It draws a filled path _
    'that appears to have a 3D look. _
    'It does this by combining a number of brushes - NormalBrush, LightBrush, and Dark-_
    'Brush. _
    'The NormalBrush is for the area of the filled path, except for one side of the path _
    'that borders the DarkBrush region and a side that borders the LightBrush region. _
    'The path is first filled with the DarkBrush, then it is filled with the LightBrush, _
    'and finally, with the NormalBrush - except for the two sides mentioned above. _
    'This gives the appearance of a filled path that has a raised appearance.
    Shared Sub Fill3DPath(ByVal g As Graphics, ByVal GP As GraphicsPath, ByVal NormalBrush As Brush, _
        ByVal LightBrush As Brush, ByVal DarkBrush As Brush)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' The moves add up: dark copies land at (1,0), (1,1) and (0,1), light copies at (-1,0),
        ' (-1,-1) and (0,-1), and the normal fill at (0,0). The net move is zero.
        g.TranslateTransform(1, 0)
        g.FillPath(DarkBrush, GP)
        g.TranslateTransform(0, 1)
        g.FillPath(DarkBrush, GP)
        g.TranslateTransform(-1, 0)
        g.FillPath(DarkBrush, GP)
        g.TranslateTransform(-1, -1)
        g.FillPath(LightBrush, GP)
        g.TranslateTransform(0, -1)
        g.FillPath(LightBrush, GP)
        g.TranslateTransform(1, 0)
        g.FillPath(LightBrush, GP)
        g.TranslateTransform(0, 1)
        ' Painted last, so only a one-pixel dark edge shows on the right and bottom and a light
        ' edge on the left and top.
        g.FillPath(NormalBrush, GP)
        ' This sets Default rather than restoring the mode the caller had.
        g.SmoothingMode = SmoothingMode.Default
    End Sub

    'Given a string, it draws the string on the specified Graphics object. _
    'Pt specifies the position of the string, and Angle is the angle used for rotating the string.
    Shared Sub DrawRotatedText(ByVal g As Graphics, ByVal Pt As Point, ByVal Angle As Integer, _
        ByVal Text As String, ByVal Ft As Font, ByVal Brsh As Brush)
        ' The text's top-left corner sits at Pt, and it turns about that point by Angle degrees,
        ' clockwise on screen.
        g.TranslateTransform(Pt.X, Pt.Y)
        g.RotateTransform(Angle)
        g.DrawString(Text, Ft, Brsh, 0, 0)
        ' Undone in reverse order so the transform ends as it began.
        g.RotateTransform(-Angle)
        g.TranslateTransform(-Pt.X, -Pt.Y)
    End Sub
End Class
