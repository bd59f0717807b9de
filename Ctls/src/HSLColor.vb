Imports System.Drawing

'To create a color, you need three parameters: Hue, Saturation, and Lightness. _
'Hue and Lightness are numbers between 0 and 1, and Saturation is a number between _
'0 and 1. _
'You can specify the Hue, Lightness, and Saturation values in a New statement, or you _
'can set their values using the properties. _
'Another way to create a new HSLColor is with a Color, _
'specifying the Color value with a Color-valued parameter
'in the New procedure. _
'Finally, you can specify a new HSLColor using a color in another HSLColor-valued _
'parameter in the New procedure. This is the copy constructor.

''' <summary>
''' Hue, Saturation and Lightness are fractions from 0 to 1. Hue wraps around, and the other two are
''' clamped by their setters.
''' </summary>
Public Class HSLColor

    Private m_Hue, m_Saturation, m_Lightness As Double

#Region "Creating Colors"
    Public Sub New(ByVal Hue As Double, ByVal Saturation As Double, ByVal Lightness As Double)
        'Check if Hue is greater than 1 (then, decrement it until it is in range)
        Do While Hue > 1
            Hue -= 1
        Loop

        'Check if Hue is less than 0 (then, increment it until it is in range)
        Do While Hue < 0
            Hue += 1
        Loop

        ' Hue 1.25 becomes 0.25 and -0.25 becomes 0.75, and exactly 1 is kept. Saturation and
        ' Lightness are stored unclamped here.
        m_Hue = Hue
        m_Saturation = Saturation
        m_Lightness = Lightness
    End Sub

    'Copy constructor.
    Public Sub New(ByVal Col As HSLColor)
        ' Values are copied as they are, with no clamping.
        m_Hue = Col.Hue
        m_Saturation = Col.Saturation
        m_Lightness = Col.Lightness
    End Sub

    Public Sub New(ByVal Col As Color)
        '------------------------------------------------------------------------
        'RGB values have range 0-255
        'HSL values have range 0-to-1
        '------------------------------------------------------------------------
        Dim H As Double
        Dim Max, Min, MaxMinDif, MaxMinSum As Integer

        'Max is the largest of the R, G, and B values
        'Min is the smallest of the R, G, and B values
        If Col.R > Col.G Then
            Max = Col.R
            Min = Col.G
        Else
            Max = Col.G
            Min = Col.R
        End If
        If Col.B > Max Then
            Max = Col.B
        Else
            If Col.B < Min Then
                Min = Col.B
            End If
        End If

        ' The assignments below go through the property setters, so they are wrapped or clamped.
        ' Example: Color (255,128,0) gives Lightness 1, Saturation 1 and Hue 60/255*128/360, about
        ' 0.0837.
        MaxMinDif = Max - Min
        MaxMinSum = Max + Min

        'Calculate the Lightness
        Lightness = Max / 255

        'Calculate the Saturation
        If Max <> 0 Then
            ' For black, Max is 0, so this step is skipped and Saturation stays 0 instead of
            ' dividing by zero.
            Saturation = MaxMinDif / Max
        End If

        'Calculate the Hue
        If MaxMinDif <> 0 Then
            ' For greys, MaxMinDif is 0, so H stays 0 and Hue comes out 0.
            H = 60 / MaxMinDif
        End If
        If Max = Col.R Then
            If Col.G < Col.B Then
                ' Adding 360 keeps Hue positive when red is largest and blue exceeds green.
                Hue = (360 + H * (CDbl(Col.G) - Col.B)) / 360
            Else
                Hue = H * (CDbl(Col.G) - Col.B) / 360
            End If
        ElseIf Max = Col.G Then
            Hue = (120 + H * (CDbl(Col.B) - Col.R)) / 360
        ElseIf Max = Col.B Then
            Hue = (240 + H * (CDbl(Col.R) - Col.G)) / 360
        End If
    End Sub
#End Region

#Region "Set/Get the Properties of HSLColor"
    Public Property Hue() As Double
        Get
            Return m_Hue
        End Get
        Set(ByVal Value As Double)
            'Check if Hue is greater than 1 (then, decrement it until it is in range)
            Do While Value > 1
                Value -= 1
            Loop

            'Check if Hue is less than 0 (then, increment it until it is in range)
            Do While Value < 0
                Value += 1
            Loop

            m_Hue = Value
        End Set
    End Property

    Public Property Saturation() As Double
        Get
            Return m_Saturation
        End Get
        Set(ByVal Value As Double)
            m_Saturation = MinMax(Value)
        End Set
    End Property

    Public Property Lightness() As Double
        Get
            Return m_Lightness
        End Get
        Set(ByVal Value As Double)
            m_Lightness = MinMax(Value)
        End Set
    End Property
#End Region

#Region "Converting an HSLColor to a Color"
    '--------------------------------------------------------------------------------
    'In a Color, the values for R, G, and B are whole numbers between 0 and 255.
    'In an HSLColor, the values for Hue, Saturation, and Lightness are
    'decimal fractions _
    'with values between 0 and 1.
    '--------------------------------------------------------------------------------

    Private Function MinMax(ByVal Val As Double) As Double
        ' Example: 1.2 gives 1 and -0.3 gives 0.
        Return Math.Max(Math.Min(Val, 1), 0)
    End Function

    Private Function RoundColValue(ByVal Val As Double) As Integer
        ' Clamping before rounding keeps every channel within 0 to 255 for Color.FromArgb, even
        ' with unclamped values from the three-value constructor.
        Return CInt(Math.Round(Math.Max(Math.Min(Val, 255), 0)))
    End Function

    Public Function ToRGB() As Color
        Dim R, G, B As Integer
        Dim P, Q, T, S As Double

        ' P is the largest channel, Q the smallest, and S their span over 255. 1530 is 6 times
        ' 255, so each sixth of the hue circle ramps the middle channel T across the whole span.
        ' Example: Hue 0.0837, Saturation 1 and Lightness 1 give P 255, Q 0 and T 128, so
        ' (255,128,0).
        P = RoundColValue(m_Lightness * 255)
        Q = RoundColValue((1 - m_Saturation) * (m_Lightness / 1) * 255)
        S = (P - Q) / 255

        'Hue between 0 and 1/6
        If m_Hue >= 0 AndAlso m_Hue <= 1 / 6 Then
            T = RoundColValue(m_Hue * S * 1530 + Q)

            R = CInt(P)
            G = CInt(T)
            B = CInt(Q)
            '------------------------------------------------------------------------
            'Hue between 1/6 and 1/3
        ElseIf m_Hue <= 1 / 3 Then
            T = RoundColValue(-((m_Hue - 1 / 6) * S) * 1530 + P)

            R = CInt(T)
            G = CInt(P)
            B = CInt(Q)
            '------------------------------------------------------------------------
            'Hue between 1/3 and 1/2
        ElseIf m_Hue <= 1 / 2 Then
            T = RoundColValue((m_Hue - 1 / 3) * S * 1530 + Q)

            R = CInt(Q)
            G = CInt(P)
            B = CInt(T)
            '------------------------------------------------------------------------
            'Hue between 1/2 and 2/3
        ElseIf m_Hue <= 2 / 3 Then
            T = RoundColValue(-((m_Hue - 1 / 2) * S) * 1530 + P)

            R = CInt(Q)
            G = CInt(T)
            B = CInt(P)
            '------------------------------------------------------------------------
            'Hue between 2/3 and 5/6
        ElseIf m_Hue <= 5 / 6 Then
            T = RoundColValue((m_Hue - 2 / 3) * S * 1530 + Q)

            R = CInt(T)
            G = CInt(Q)
            B = CInt(P)
            '------------------------------------------------------------------------
            'Hue between 5/6 and 6/6
        ElseIf m_Hue <= 1 Then
            ' Hue is always wrapped into 0 to 1, so one branch always runs. At Hue 1 the ramp ends
            ' at Q, which gives the same colour as Hue 0.
            T = RoundColValue(-((m_Hue - 5 / 6) * S) * 1530 + P)

            R = CInt(P)
            G = CInt(Q)
            B = CInt(T)
        End If

        Return Color.FromArgb(R, G, B)
    End Function
#End Region

#Region "Returning a New Color (either with a different Lightness or a different Hue)"

    Public Function GetColorByLightness(ByVal Lightness As Double) As Color
        ' This works on a copy so this instance is unchanged, and the setter clamps the new
        ' Lightness.
        Dim Col As New HSLColor(Me)

        Col.Lightness = Lightness

        Return Col.ToRGB
    End Function

    'Angle360 is a number between 0 and 360.
    'Dividing Angle360 by 360 gives a fraction - this can be used to modify The Hue _
    'coordinate of HSLColor.
    'Convert the new HSLColor to a Color, and return that Color.
    Public Function GetColor(ByVal Angle360 As Integer) As Color
        Dim Col As HSLColor
        Dim NewHue As Double

        ' Example: Angle360 90 on Hue 0.9 gives 1.15, which wraps to 0.15. Negative angles turn
        ' the hue back.
        NewHue = Angle360 / 360 + m_Hue
        Do While NewHue > 1
            NewHue -= 1
        Loop

        Do While NewHue < 0
            NewHue += 1
        Loop

        Col = New HSLColor(NewHue, m_Saturation, m_Lightness)

        Return Col.ToRGB
    End Function
#End Region

End Class
