' Immutable pair of colors, set once in the constructor; BiColorTimer uses it to return one step
' of two gradients together.
Imports System.Drawing

Public Class BiColor

    Private m_Color1 As Color
    Private m_Color2 As Color

    Public Sub New(Color1 As Color, Color2 As Color)
        m_Color1 = Color1
        m_Color2 = Color2
    End Sub

    Public ReadOnly Property Color1() As Color
        Get
            Return m_Color1
        End Get

    End Property

    Public ReadOnly Property Color2() As Color
        Get
            Return m_Color2
        End Get

    End Property
End Class
