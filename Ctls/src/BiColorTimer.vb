' Steps an index through two gradient collections on a Windows Forms timer, raising Colors_Changed
' after each step for readers of ActiveColors. The index stops at 19 and is never reset, so
' restarting then only stops the timer.
Imports System.Windows.Forms

Public Class BiColorTimer
    Public Event Colors_Changed()

    Private m_GradientColors1 As GradientCollection
    Private m_GradientColors2 As GradientCollection
    Private m_ColorIndex As Integer = 0

    Private WithEvents m_Timer As Timer

    Public Sub New()
        m_Timer = New Timer()
    End Sub


    Public Sub New(GradientColors1 As GradientCollection, GradientColors2 As GradientCollection, Milliseconds As Integer)
        m_GradientColors1 = GradientColors1
        m_GradientColors2 = GradientColors2
        m_Timer = New Timer()

        Dim Ms As Single = Math.Max(0.0F, Math.Min(Milliseconds, 2000.0F))
        ' The total time is clamped to 0–2000 ms and split over 20 ticks: 1000 gives 50 ms, and 0
        ' still gets a 1 ms interval.
        m_Timer.Interval = CInt(Math.Max(1.0, Math.Round(Ms / 20.0F)))
    End Sub

    Public ReadOnly Property ActiveColors() As BiColor
        Get
            Return New BiColor(m_GradientColors1(m_ColorIndex), m_GradientColors2(m_ColorIndex))
        End Get
    End Property

    Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
        If m_ColorIndex < 19 Then
            m_ColorIndex += 1
            RaiseEvent Colors_Changed()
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
