''' <summary>
''' Defines an undoable command, a group that treats several commands as one, and a manager that
''' keeps them on undo and redo stacks. UndoManager.Push runs a command once through RunFirst; after
''' that, Undo and Redo move it between the two lists and call its Undo or Redo. A CommandGroup
''' passes each call on to its children, undoing them in reverse order. StateChanged fires after
''' each Push and after each Undo or Redo that had something to do.
''' </summary>
Public MustInherit Class Command
    Public MustOverride ReadOnly Property Name() As String
    ''' <summary>
    ''' Only UndoManager.Push calls RunFirst, once. Replaying the command after an Undo goes through
    ''' Redo, so the two may do different work.
    ''' </summary>
    Public MustOverride Sub RunFirst()
    Public MustOverride Sub Undo()
    Public MustOverride Sub Redo()
End Class

Public Class CommandGroup
    Inherits Command

    ''' <summary>
    ''' Children are kept in run order: index 0 runs first and is undone last.
    ''' </summary>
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

    Public Overrides Sub Undo()
        ' The loop walks backwards, so with children A, B, C the calls are C.Undo, B.Undo, A.Undo.
        ' Each child is then undone against the state its later siblings left behind.
        For i As Integer = m_commands.Count - 1 To 0 Step -1
            m_commands(i).Undo()
        Next
    End Sub

    Public Overrides Sub Redo()
        For Each cmd As Command In m_commands
            cmd.Redo()
        Next
    End Sub

    ''' <summary>
    ''' Index 0 makes cmd run first in RunFirst and Redo and be undone last. A child inserted after
    ''' the group has already run is not run by this call.
    ''' </summary>
    Public Sub Insert(ByVal cmd As Command)
        m_commands.Insert(0, cmd)
    End Sub
End Class

''' <summary>
''' Keeps the undoable commands, at most Capacity of them, and the commands that Undo has taken
''' back for Redo. A new command drops everything that could be redone.
''' </summary>
Public Class UndoManager
    ''' <summary>
    ''' Set only in the constructor and checked only in Push. With 0 or less, Push drops the command
    ''' it just added, so CanUndo stays False.
    ''' </summary>
    Private m_Capacity As Integer
    ''' <summary>
    ''' In both lists the last element is the top of the stack.
    ''' </summary>
    Private m_UndoCommands As New List(Of Command)
    Private m_RedoCommands As New List(Of Command)

    Public Event StateChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New(ByVal Capacity As Integer)
        m_Capacity = Capacity
    End Sub

    Public ReadOnly Property CanUndo() As Boolean
        Get
            Return m_UndoCommands.Count > 0
        End Get
    End Property

    Public ReadOnly Property CanRedo() As Boolean
        Get
            Return m_RedoCommands.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The command that Redo would redo, or Nothing.
    ''' </summary>
    Public ReadOnly Property Current() As Command
        Get
            If CanRedo Then Return m_RedoCommands(m_RedoCommands.Count - 1)
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The command that Undo would undo, or Nothing.
    ''' </summary>
    Public Function Peek() As Command
        If CanUndo Then Return m_UndoCommands(m_UndoCommands.Count - 1)
        Return Nothing
    End Function

    Public Sub Push(ByVal cmd As Command)
        ' RunFirst runs before anything is stored. If it throws, the command is not added and the
        ' redo list is kept.
        cmd.RunFirst()
        m_UndoCommands.Add(cmd)
        ' The oldest command goes once the capacity is exceeded.
        If m_UndoCommands.Count > m_Capacity Then m_UndoCommands.RemoveAt(0)
        m_RedoCommands.Clear()
        RaiseEvent StateChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub Undo()
        If Not CanUndo Then Exit Sub
        Dim cmd As Command = Peek()
        ' The command leaves the list before cmd.Undo runs. If Undo throws, the command is in
        ' neither list.
        m_UndoCommands.RemoveAt(m_UndoCommands.Count - 1)
        cmd.Undo()
        m_RedoCommands.Add(cmd)
        RaiseEvent StateChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub Redo()
        If Not CanRedo Then Exit Sub
        Dim cmd As Command = Current
        ' As in Undo, removal comes first. A Redo that throws leaves the command in neither list.
        m_RedoCommands.RemoveAt(m_RedoCommands.Count - 1)
        cmd.Redo()
        m_UndoCommands.Add(cmd)
        RaiseEvent StateChanged(Me, EventArgs.Empty)
    End Sub
End Class
