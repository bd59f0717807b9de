' Builds a fixed table of 20 colors that blend from a start color to an end color, or through a
' middle color, and exposes them through a default indexed property. Each constructor fills the
' in-between slots one channel at a time, then stores the given colors unchanged in their anchor
' slots.
Imports System.Drawing

Public Class GradientCollection
    ''' <summary>
    ''' Slots 0 to 19; slot 0 always holds the start color and slot 19 the end color.
    ''' </summary>
    Private m_Colors(19) As Color

    Public Sub New(ByVal StartColor As Color, ByVal EndColor As Color)
        Dim DeltaA, DeltaR, DeltaG, DeltaB As Decimal
        Dim Sa, Sr, Sg, Sb As Integer

        ' Each channel steps by one twentieth of the difference; red 0 to 200 gives step 10, so
        ' slots 1 to 18 get 10 to 180 and slot 19 is set to 200 directly.
        DeltaA = CDec(CInt(EndColor.A) - StartColor.A) / 20
        DeltaR = CDec(CInt(EndColor.R) - StartColor.R) / 20
        DeltaG = CDec(CInt(EndColor.G) - StartColor.G) / 20
        DeltaB = CDec(CInt(EndColor.B) - StartColor.B) / 20

        For i As Integer = 1 To 18
            ' The Decimal sum is rounded to Integer on assignment, and Min caps it at 255.
            Sa = Math.Min(StartColor.A + DeltaA * i, 255)
            Sr = Math.Min(StartColor.R + DeltaR * i, 255)
            Sg = Math.Min(StartColor.G + DeltaG * i, 255)
            Sb = Math.Min(StartColor.B + DeltaB * i, 255)
            m_Colors(i) = Color.FromArgb(Sa, Sr, Sg, Sb)
        Next

        m_Colors(0) = StartColor
        m_Colors(19) = EndColor
    End Sub

    Public Sub New(ByVal StartColor As Color, ByVal MiddleColor As Color, ByVal EndColor As Color)
        Dim DeltaA, DeltaR, DeltaG, DeltaB As Decimal
        Dim Sa, Sr, Sg, Sb As Integer

        ' Slots 1 to 11 step toward the middle color in thirteenths; the middle color sits at slot
        ' 12, and slots 13 to 18 step toward the end color in sevenths.
        DeltaA = CDec(CInt(MiddleColor.A) - StartColor.A) / 13
        DeltaR = CDec(CInt(MiddleColor.R) - StartColor.R) / 13
        DeltaG = CDec(CInt(MiddleColor.G) - StartColor.G) / 13
        DeltaB = CDec(CInt(MiddleColor.B) - StartColor.B) / 13

        For i As Integer = 1 To 11
            Sa = Math.Min(StartColor.A + DeltaA * i, 255)
            Sr = Math.Min(StartColor.R + DeltaR * i, 255)
            Sg = Math.Min(StartColor.G + DeltaG * i, 255)
            Sb = Math.Min(StartColor.B + DeltaB * i, 255)
            m_Colors(i) = Color.FromArgb(Sa, Sr, Sg, Sb)
        Next

        DeltaA = CDec(CInt(EndColor.A) - MiddleColor.A) / 7
        DeltaR = CDec(CInt(EndColor.R) - MiddleColor.R) / 7
        DeltaG = CDec(CInt(EndColor.G) - MiddleColor.G) / 7
        DeltaB = CDec(CInt(EndColor.B) - MiddleColor.B) / 7

        For i As Integer = 1 To 6
            Sa = Math.Min(MiddleColor.A + DeltaA * i, 255)
            Sr = Math.Min(MiddleColor.R + DeltaR * i, 255)
            Sg = Math.Min(MiddleColor.G + DeltaG * i, 255)
            Sb = Math.Min(MiddleColor.B + DeltaB * i, 255)
            m_Colors(12 + i) = Color.FromArgb(Sa, Sr, Sg, Sb)
        Next

        m_Colors(0) = StartColor
        m_Colors(12) = MiddleColor
        m_Colors(19) = EndColor
    End Sub

    Default Public ReadOnly Property Colors(ByVal Index As Integer) As Color
        Get
            'If Index is too large, throw an exception using the Exception class.
            If Index > 19 Then Throw New Exception
            ' An index above 19 throws a plain Exception, while a negative index fails here with
            ' IndexOutOfRangeException.
            Return m_Colors(Index)
        End Get
    End Property
End Class
