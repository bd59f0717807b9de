' Wraps a SaveFileDialog, set up from a DateiDefinition, for saving a given document. It proposes
' the document's current path or, for a document without a path, a name in a folder under My
' Documents, creating that folder if it is missing. When the user confirms, FileOk rejects a name
' that another writable open document uses and asks before overwriting an existing file, replacing
' the dialog's own prompt. It also blocks saving a read-only document under its own path.
' ShowDialog_Erfolgreich reports success only for OK without an abort chosen in the overwrite
' question, and FileName then holds the chosen path.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class SpeichernDialog
    Private m_Def As DateiDefinition
    Private m_File As Datei
    Private WithEvents m_Dialog As SaveFileDialog
    Private m_DialogAbort As Boolean '= False
    Private m_OpenFiles As List(Of Datei)

    Public ReadOnly Property FileName() As String
        Get
            Return m_Dialog.FileName
        End Get
    End Property

    Public Sub New(ByVal File As Datei, ByVal Def As DateiDefinition, ByVal OpenFiles As List(Of Datei))
        m_DialogAbort = False
        m_File = File
        m_Def = Def
        m_Dialog = New SaveFileDialog
        m_Dialog.Title = m_Def.AppTitle & " " & m_Def.DocumentName & " speichern"
        m_Dialog.Filter = m_Def.AppTitle & " " & m_Def.DocumentsName & " (*" & m_Def.Extension & ")|*" & m_Def.Extension
        m_Dialog.FilterIndex = 1
        m_Dialog.RestoreDirectory = True
        ' Appends the extension when the user omits it, so FileOk checks the full name.
        m_Dialog.AddExtension = True
        ' FileOk asks its own three-way question instead; with this left on, the user would be
        ' asked twice.
        m_Dialog.OverwritePrompt = False
        ' VB string comparison treats Nothing as equal to "", so a path of Nothing also takes the
        ' else branch.
        If File.Pfad <> "" Then
            m_Dialog.FileName = File.Pfad
        Else
            Dim DirPath As String
            ' With PersonalFolderName "P" the folder is "<My Documents>\P". It is created
            ' beforehand so the dialog can open there.
            DirPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & m_Def.PersonalFolderName
            If Not IO.Directory.Exists(DirPath) Then
                IO.Directory.CreateDirectory(DirPath)
            End If
            ' DisplayName becomes the proposed file name. AddExtension adds the extension on
            ' confirmation if the name lacks it.
            m_Dialog.FileName = DirPath & "\" & File.DisplayName
        End If
        m_OpenFiles = OpenFiles
    End Sub

    Public Function ShowDialog_Erfolgreich() As Boolean
        Dim res As DialogResult

        m_DialogAbort = False
        res = m_Dialog.ShowDialog()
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

        ' Saving under the document's own path (case ignored, as in IsFileOpen) skips both the
        ' open check and the overwrite question. Only a read-only document is stopped there.
        If m_File.Pfad.ToLower <> m_Dialog.FileName.ToLower Then
            ' Because IsFileOpen ignores read-only entries, a document open read-only under this
            ' name does not block the save.
            If IsFileOpen(m_Dialog.FileName) Then
                MessageBox.Show("Es ist bereits " & m_Def.Txt_eineDatei & " mit diesem Namen geöffnet." & vbCrLf & _
                              "Bitte schließen Sie " & m_Def.Txt_diegeoeffneteDatei & " oder wählen Sie einen anderen Dateinamen aus.", _
                              m_Def.AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Keeps the dialog open so another name can be chosen.
                e.Cancel = True
            Else
                ' If no file exists under the name, no question is asked and the dialog closes.
                If IO.File.Exists(m_Dialog.FileName) Then
                    res = MessageBox.Show("Es existiert bereits " & m_Def.Txt_eineDatei & " mit diesem Namen." & vbCrLf & _
                        "Möchten Sie " & m_Def.Txt_sie & " überschreiben?", _
                        m_Def.AppTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    Select Case res
                        Case DialogResult.Yes
                            e.Cancel = False
                        Case DialogResult.No
                            ' No keeps the dialog open for another name.
                            e.Cancel = True
                        Case DialogResult.Cancel
                            ' Cancel lets the dialog close with OK, but ShowDialog_Erfolgreich
                            ' then returns False.
                            m_DialogAbort = True
                            e.Cancel = False
                    End Select
                End If
            End If
        Else
            ' A writable document saved to its own path passes with no question at all.
            If m_File.IsReadOnly Then
                MessageBox.Show(m_Def.Txt_DieseDatei & " wurde schreibgeschützt geöffnet." & vbCrLf & _
                    "Bitte speichern Sie " & m_Def.Txt_sie & " unter einem anderen Namen.", _
                    m_Def.AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Function IsFileOpen(ByVal FileName As String) As Boolean
        Dim Name As String
        Name = FileName.ToLower()
        For Each Fil As Datei In m_OpenFiles
            ' Matching works as in OeffnenDialog: both paths are lowercased and compared as text,
            ' and read-only documents are skipped.
            If Fil.Pfad.ToLower = Name AndAlso Not Fil.IsReadOnly Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
