' Computes rectangles for placing an original size inside a destination area, with Integer
' overloads returning Rectangle and Single overloads returning RectangleF. GetCenterRect keeps the
' original size and centers it. GetMatchRect scales the original uniformly so it fits whole
' inside, touching the destination along one axis, then centers it. The arithmetic runs in
' Decimal. Width and height come out as the destination minus twice the offset, so the margins on
' opposite sides stay equal.
Imports System.Drawing

Public Class Rect
    Public Shared Function GetCenterRect(ByVal DestinationWidth As Integer, ByVal DestinationHeight As Integer, _
    ByVal OriginalWidth As Integer, ByVal OriginalHeight As Integer) As Rectangle
        Dim OW As Decimal = CDec(OriginalWidth)
        Dim OH As Decimal = CDec(OriginalHeight)
        Dim DW As Decimal = CDec(DestinationWidth)
        Dim DH As Decimal = CDec(DestinationHeight)
        Dim nx, ny As Decimal

        nx = (DW - OW) / 2D
        ny = (DH - OH) / 2D
        ' Convert.ToInt32 rounds a Decimal half to even. Destination 100×50 with original 41×20
        ' gives nx = 29.5, rounded to 30, so the width is 100 − 60 = 40, not 41. An original
        ' larger than the destination gives negative offsets: width 100 with original 120 yields x
        ' −10 and width 120.
        Return New Rectangle(Convert.ToInt32(nx), Convert.ToInt32(ny), _
            DestinationWidth - Convert.ToInt32(nx) * 2, DestinationHeight - Convert.ToInt32(ny) * 2)
    End Function

    Public Shared Function GetMatchRect(ByVal DestinationWidth As Integer, ByVal DestinationHeight As Integer, _
    ByVal OriginalWidth As Integer, ByVal OriginalHeight As Integer) As Rectangle
        Dim OW As Decimal = CDec(OriginalWidth)
        Dim OH As Decimal = CDec(OriginalHeight)
        Dim DW As Decimal = CDec(DestinationWidth)
        Dim DH As Decimal = CDec(DestinationHeight)
        Dim aspect As Decimal
        ' An original wider in proportion than the destination is scaled to the full width,
        ' otherwise to the full height. A zero OH or DH makes the Decimal division throw
        ' DivideByZeroException.
        If OW / OH > DW / DH Then
            aspect = DW / OW
        Else
            aspect = DH / OH
        End If
        Dim nx, ny As Decimal
        Dim nw, nh As Integer

        ' Destination 200×100 with original 400×100: 4 > 2, so aspect = 0.5, nx = 0, ny = 25, and
        ' the result is (0, 25, 200, 50).
        nx = (DW - aspect * OW) / 2D
        ny = (DH - aspect * OH) / 2D
        nw = DestinationWidth - Convert.ToInt32(nx) * 2
        nh = DestinationHeight - Convert.ToInt32(ny) * 2
        Return New Rectangle(Convert.ToInt32(nx), Convert.ToInt32(ny), _
            nw, nh)
    End Function

    Public Shared Function GetCenterRect(ByVal DestinationWidth As Single, ByVal DestinationHeight As Single, _
    ByVal OriginalWidth As Single, ByVal OriginalHeight As Single) As RectangleF
        ' CDec throws OverflowException for a Single that is NaN, infinite or outside the Decimal
        ' range.
        Dim OW As Decimal = CDec(OriginalWidth)
        Dim OH As Decimal = CDec(OriginalHeight)
        Dim DW As Decimal = CDec(DestinationWidth)
        Dim DH As Decimal = CDec(DestinationHeight)
        Dim nx, ny As Decimal

        nx = (DW - OW) / 2D
        ny = (DH - OH) / 2D
        ' Nothing is rounded to whole units here. Destination 100 with original 41 gives x 29.5
        ' and width 41.
        Return New RectangleF(Convert.ToSingle(nx), Convert.ToSingle(ny), _
            DestinationWidth - Convert.ToSingle(nx) * 2.0F, DestinationHeight - Convert.ToSingle(ny) * 2.0F)
    End Function


    Public Shared Function GetMatchRect(ByVal DestinationWidth As Single, ByVal DestinationHeight As Single, _
    ByVal OriginalWidth As Single, ByVal OriginalHeight As Single) As RectangleF
        Dim OW As Decimal = CDec(OriginalWidth)
        Dim OH As Decimal = CDec(OriginalHeight)
        Dim DW As Decimal = CDec(DestinationWidth)
        Dim DH As Decimal = CDec(DestinationHeight)
        Dim aspect As Decimal
        If OW / OH > DW / DH Then
            aspect = DW / OW
        Else
            aspect = DH / OH
        End If
        Dim nx, ny As Decimal
        Dim nw, nh As Single

        nx = (DW - aspect * OW) / 2D
        ny = (DH - aspect * OH) / 2D
        ' Without integer rounding, nw equals aspect times the original width up to Single
        ' precision.
        nw = DestinationWidth - Convert.ToSingle(nx) * 2.0F
        nh = DestinationHeight - Convert.ToSingle(ny) * 2.0F
        Return New RectangleF(Convert.ToSingle(nx), Convert.ToSingle(ny), _
            nw, nh)
    End Function

End Class
