''' <summary>
''' Steps an index along a gradient collection on a Windows Forms timer, raising Color_Changed after
''' each step until the index reaches 19; the next tick then stops the timer. ActiveColor reads the
''' entry at the current index. The duration is clamped to 0–2000 ms and divided by 20 for the tick
''' interval, at least 1 ms: 100 ms gives 5 ms ticks, and 0 gives 1 ms.
''' </summary>
Public Class ColorTimer
    Dim m_GradientColors As GradientCollection
    Dim m_ColorIndex As Integer = 0

    Private WithEvents m_Timer As Timer

    Public Sub New(ByVal GradientColors As GradientCollection, _
                   ByVal Milliseconds As Integer)
        Me.m_GradientColors = GradientColors
        m_Timer = New Timer

        Dim Ms As Single = Math.Max(0, Math.Min(Milliseconds, 2000))
        m_Timer.Interval = Math.Max(1, Math.Round(Ms / 20))
    End Sub

    Public ReadOnly Property ActiveColor() As Color
        Get
            Return m_GradientColors(m_ColorIndex)
        End Get
    End Property

    Public Event Color_Changed()
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        If m_ColorIndex < 19 Then
            m_ColorIndex += 1
            RaiseEvent Color_Changed()
        Else
            m_Timer.Stop()
        End If
    End Sub

    Public Sub StartTimer()
        m_Timer.Start()
    End Sub

    Public Sub StopTimer()
        m_Timer.Stop()
    End Sub
End Class
