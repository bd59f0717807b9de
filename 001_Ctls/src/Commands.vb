''' <summary>
''' RunFirst performs the action the first time; Redo repeats it after an Undo.
''' </summary>
Public MustInherit Class Command
    Public MustOverride ReadOnly Property Name() As String
    Public MustOverride Sub RunFirst()
    Public MustOverride Sub Undo()
    Public MustOverride Sub Redo()
End Class

''' <summary>
''' Treats its commands as one undo step. An empty group does nothing on any call.
''' </summary>
Public Class CommandGroup
    Inherits Command

    Private m_commands As New List(Of Command)
    Private m_name As String

    Public Sub New(ByVal name As String)
        m_name = name
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public Sub Add(ByVal cmd As Command)
        m_commands.Add(cmd)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_commands.Count
        End Get
    End Property

    Public Overrides Sub RunFirst()
        For Each cmd As Command In m_commands
            cmd.RunFirst()
        Next
    End Sub

    ''' <summary>
    ''' Runs in reverse order, so each command is undone while the state left by the ones before it
    ''' is still in place.
    ''' </summary>
    Public Overrides Sub Undo()
        For i As Integer = m_commands.Count - 1 To 0 Step -1
            Dim cmd As Ctls.Command = m_commands(i)
            cmd.Undo()
        Next
    End Sub

    Public Overrides Sub Redo()
        For Each cmd As Command In m_commands
            cmd.Redo()
        Next
    End Sub

    ''' <summary>
    ''' Puts the command first, so it runs first and is undone last.
    ''' </summary>
    Public Sub Insert(ByVal cmd As Command)
        m_commands.Insert(0, cmd)
    End Sub
End Class
