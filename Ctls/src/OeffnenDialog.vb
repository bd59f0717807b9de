' Wraps an OpenFileDialog whose title and filter come from a DateiDefinition, and checks the
' chosen path against a list of open documents. When the user confirms a file, the FileOk handler
' looks for a writable open document with the same path. If it finds one, it asks whether to open
' a read-only copy, and it may keep the dialog open for another choice. ShowDialog_Erfolgreich
' reports success only if the dialog closed with OK and no abort was chosen. Callers then read
' FileName and FileAlreadyOpen.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class OeffnenDialog
    Private m_Def As DateiDefinition
    Private WithEvents m_Dialog As OpenFileDialog
    Private m_DialogAbort As Boolean '= False
    ''' <summary>
    ''' Only FileOk changes this flag, and ShowDialog_Erfolgreich does not reset it. After a
    ''' cancelled dialog it therefore keeps its value from an earlier confirmation.
    ''' </summary>
    Private m_FileAlreadyOpen As Boolean '= False
    ''' <summary>
    ''' This is the caller's list object itself, so documents the caller adds later are seen by
    ''' later checks.
    ''' </summary>
    Private m_OpenFiles As List(Of Datei)

    Public ReadOnly Property FileName() As String
        Get
            Return m_Dialog.FileName
        End Get
    End Property

    Public ReadOnly Property FileAlreadyOpen() As Boolean
        Get
            Return (m_FileAlreadyOpen)
        End Get
    End Property

    Public Sub New(ByVal Definition As DateiDefinition, ByVal OpenFiles As List(Of Datei))
        m_DialogAbort = False
        m_FileAlreadyOpen = False
        m_Def = Definition
        m_Dialog = New OpenFileDialog
        m_Dialog.Title = m_Def.AppTitle & " " & m_Def.DocumentName & " öffnen"
        ' With AppTitle "X", DocumentsName "Y" and Extension ".abc" the filter reads "X Y
        ' (*.abc)|*.abc".
        m_Dialog.Filter = m_Def.AppTitle & " " & m_Def.DocumentsName & " (*" & m_Def.Extension & ")|*" & m_Def.Extension
        m_Dialog.FilterIndex = 1
        m_Dialog.RestoreDirectory = True
        m_OpenFiles = OpenFiles
    End Sub

    Public Function ShowDialog_Erfolgreich() As Boolean
        Dim res As DialogResult

        m_DialogAbort = False
        res = m_Dialog.ShowDialog()
        ' The abort flag is checked first. Choosing Cancel in the message box lets the dialog
        ' close with OK, and this flag turns that into failure.
        If m_DialogAbort Then
            Return False
        End If
        If res = DialogResult.OK Then
            Return True
        End If
        Return False
    End Function

    Private Sub m_Dialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_Dialog.FileOk
        Dim res As DialogResult

        If IsFileOpen(m_Dialog.FileName) Then
            m_FileAlreadyOpen = True
            res = MessageBox.Show(m_Def.Txt_DieseDatei & " ist bereits geöffnet." & vbCrLf & _
                "Möchten Sie " & m_Def.Txt_sie & " als schreibgeschützte Kopie öffnen?", _
                m_Def.AppTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case res
                Case DialogResult.Yes
                    e.Cancel = False
                Case DialogResult.No
                    ' No keeps the dialog open so another file can be picked.
                    e.Cancel = True
                Case DialogResult.Cancel
                    ' Cancel lets the dialog close but marks the whole open as abandoned.
                    m_DialogAbort = True
                    e.Cancel = False
            End Select
        Else
            m_FileAlreadyOpen = False
            e.Cancel = False
        End If
    End Sub

    Private Function IsFileOpen(ByVal FileName As String) As Boolean
        Dim Name As String
        Name = FileName.ToLower()
        For Each Fil As Datei In m_OpenFiles
            ' Both paths are lowercased and compared as text, so "C:\A\b.x" matches "c:\a\B.X". A
            ' document that is already open read-only does not count.
            If Fil.Pfad.ToLower = Name AndAlso Not Fil.IsReadOnly Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
