' Stretches a color's hue away from or toward a middle hue while keeping its alpha, saturation and
' lightness. CalculateHueDistance must run before GetStretchedColor, which must run before
' StretchedHue or DisplayColor.
Imports System.Drawing

Public Class AHSLColor
    Private m_A As Byte
    Private m_OriginColor As HSLColor
    Private m_StretchedColor As HSLColor
    Private m_HueDistance As Decimal

    Public Sub New(color As Color)
        m_A = color.A
        m_OriginColor = New HSLColor(color)
    End Sub

    Public ReadOnly Property Hue() As Double
        Get
            Return m_OriginColor.Hue
        End Get
    End Property

    Public ReadOnly Property StretchedHue() As Double
        Get
            Return m_StretchedColor.Hue
        End Get

    End Property

    Public Sub CalculateHueDistance(MidHue As Decimal, StartStretchFactor As Decimal)
        ' Hue 120, MidHue 100 and StartStretchFactor 2 give distance 10; a zero factor throws
        ' DivideByZeroException.
        m_HueDistance = (New Decimal(m_OriginColor.Hue) - MidHue) / StartStretchFactor
    End Sub

    Public Sub GetStretchedColor(MidHue As Decimal, StretchFactor As Decimal)
        ' Distance 10 with StretchFactor 4 and MidHue 100 gives hue 140; passing the start factor
        ' again restores the original hue.
        m_StretchedColor = New HSLColor(Convert.ToDouble(m_HueDistance * StretchFactor + MidHue), m_OriginColor.Saturation, m_OriginColor.Lightness)
    End Sub

    Public Function DisplayColor() As Color
        Return Color.FromArgb(m_A, m_StretchedColor.ToRGB())
    End Function
End Class
