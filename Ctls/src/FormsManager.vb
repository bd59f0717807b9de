' Manages every document window of one application: each Form is paired with a Datei in
' m_OpenFiles, and m_OpenForms keeps the forms in most-recently-activated order. Windows enter
' through RegisterForm (the start window, with a file from the command line), Open_Dialog or
' Create_New. Each of these builds the Datei through CreateNewDatei and hooks Activated,
' FormClosing and FormClosed in AddToOpenForms. Save, Save_As and Open_Dialog act on m_ActiveForm,
' so a registered form must have been activated first. FormClosing asks whether to save changes
' and records a cancel in m_CloseAllCanceled, which CloseAllForms reads; FormClosed disposes the
' Datei and unhooks the handlers.
Imports System.Windows.Forms
Imports System.IO

Public Class FormsManager
    ''' <summary>
    ''' Every form in m_OpenForms has an entry here, from AddToOpenForms until Form_FormClosed
    ''' removes both together.
    ''' </summary>
    Private m_OpenFiles As New Dictionary(Of Form, Datei)
    Private m_OpenForms As New List(Of Form)
    Private m_Def As DateiDefinition
    ''' <summary>
    ''' Counts untitled documents for the whole session and is never decremented, so numbers are not
    ''' reused after a window closes.
    ''' </summary>
    Private m_DocumentCounter As Integer = 0
    ''' <summary>
    ''' Written by FormClosing on each close attempt; CloseAllForms reads it after every Close to
    ''' decide whether to stop.
    ''' </summary>
    Private m_CloseAllCanceled As Boolean = False
    Private m_ActiveForm As Form

    Public ReadOnly Property AnwendungsTitel As String
        Get
            Return m_Def.AppTitle
        End Get
    End Property

    Public ReadOnly Property OpenForms As List(Of Form)
        Get
            Return m_OpenForms
        End Get
    End Property

    Public Sub New(ByVal Def As DateiDefinition)
        m_Def = Def

        ' Fills the German phrases used in messages, e.g. Weiblich with DocumentName "Datei" gives
        ' "Diese Datei" and "sie". The passed definition object itself is changed, and other
        ' Geschlecht values leave the phrases unset.
        Select Case m_Def.Geschlecht
            Case Geschlechter.Maennlich
                m_Def.Txt_diegeoeffneteDatei = "den geöffneten " & m_Def.DocumentName
                m_Def.Txt_DieseDatei = "Diesen " & m_Def.DocumentName
                m_Def.Txt_eineDatei = "ein " & m_Def.DocumentName
                m_Def.Txt_sie = "ihn"
            Case Geschlechter.Weiblich
                m_Def.Txt_diegeoeffneteDatei = "die geöffnete " & m_Def.DocumentName
                m_Def.Txt_DieseDatei = "Diese " & m_Def.DocumentName
                m_Def.Txt_eineDatei = "eine " & m_Def.DocumentName
                m_Def.Txt_sie = "sie"
            Case Geschlechter.saechlich
                m_Def.Txt_diegeoeffneteDatei = "das geöffnete " & m_Def.DocumentName
                m_Def.Txt_DieseDatei = "Dieses " & m_Def.DocumentName
                m_Def.Txt_eineDatei = "ein " & m_Def.DocumentName
                m_Def.Txt_sie = "es"
        End Select
    End Sub

    Public Function GetFile(ByVal frm As Form) As Datei
        If m_OpenFiles.ContainsKey(frm) Then
            Return m_OpenFiles.Item(frm)
        Else
            Return Nothing
        End If
    End Function

    Public Sub RegisterForm(ByVal Frm As Form, ByVal CommandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        ' Die Idee:
        ' Jede Form bekommt eine Datei. FormsManager.GetFile(frm) holt die Datei zur Form.
        ' Form handelt dann selbst und ruft seine Datei auf.
        If Not m_OpenFiles.ContainsKey(Frm) Then
            Dim CmdLine As String = GetCommandLine(CommandLineArgs)
            Dim File As Datei = CreateNewFile(CmdLine)
            If File Is Nothing Then
                ' No document means the user declined the read-only copy or creation failed, so
                ' the window is closed again.
                Frm.Close()
            Else
                AddToOpenForms(Frm, File)
            End If
        End If
    End Sub

    Private Function CreateNewFile(ByVal Path As String) As Datei
        ' An empty path means a new untitled document, and no duplicate check is needed.
        If Path = "" Then
            Return CreateNewDatei("", False)
        End If

        Dim IsAlreadyOpen As Boolean = False

        ' Paths are compared case-insensitively, e.g. "C:\A.txt" matches "c:\a.txt". Only writable
        ' copies count, so if just read-only copies are open the file opens writable.
        Dim Name As String = Path.ToLower
        For Each frm As Form In m_OpenForms
            Dim df As Datei = m_OpenFiles.Item(frm)
            If df.Pfad.ToLower = Name AndAlso Not df.IsReadOnly Then
                IsAlreadyOpen = True
                Exit For
            End If
        Next

        If IsAlreadyOpen Then
            Select Case MessageBox.Show(m_Def.Txt_DieseDatei & " ist bereits geöffnet." & vbNewLine & _
                                        "Möchten Sie " & m_Def.Txt_sie & " als schreibgeschützte Kopie öffnen?", _
                                        m_Def.AppTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case Windows.Forms.DialogResult.Yes
                    Return CreateNewDatei(Path, True)
                Case Else
                    ' Answering No yields Nothing, which makes RegisterForm close the window.
                    Return Nothing
            End Select
        Else
            Return CreateNewDatei(Path, False)
        End If
    End Function

    Private Function CreateNewDatei(ByVal Path As String, ByVal IsReadOnly As Boolean) As Datei
        Dim File As Datei = Nothing
        Try
            File = m_Def.CreateFile(Path)
            File.IsReadOnly = IsReadOnly

            If Path = "" Then
                ' E.g. DocumentName "Brief" and the third untitled document give "Brief3".
                m_DocumentCounter += 1
                File.DisplayName = m_Def.DocumentName & m_DocumentCounter.ToString
            End If

            ' The baseline is taken right away, so a freshly opened or new document counts as
            ' unchanged.
            File.Zustand_Speichern()
        Catch ex As Exception
            ' Any failure in the factory or the snapshot is shown and the half-built Datei is
            ' disposed, deleting its temp file; the caller gets Nothing.
            MessageBox.Show(ex.Message, m_Def.AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If File IsNot Nothing Then
                Try
                    File.Dispose()
                Catch ex2 As Exception
                    ' ewählt, dass keinen Fehler auslöst
                End Try
                File = Nothing
            End If
        End Try

        Return File
    End Function

    Private Function GetCommandLine(ByVal args As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As String
        Dim f As String = ""
        Dim s As String = ""
        ' Arguments are joined with spaces, and the text before the first "/open/" becomes the
        ' path, e.g. "C:\My" and "Doc.txt/open/" give "C:\My Doc.txt". Without the marker the
        ' result is empty, which leads to an untitled document.
        For Each a As String In args
            s &= " " & a
        Next
        s = s.Trim
        If s.IndexOf("/open/") > -1 Then
            f = GetLongFilename(s.Substring(0, s.IndexOf("/open/"))).Trim
        End If

        Return f
    End Function

    Private Function GetLongFilename(ByVal ShortName As String) As String
        Try
            ' FullName gives an absolute path. If FileInfo rejects the name, an empty string is
            ' returned and treated as no file.
            Return New FileInfo(ShortName).FullName
        Catch ex As Exception
        End Try

        Return ""
    End Function

    Public Function Save() As Boolean
        ' m_ActiveForm must be a registered form set by Form_Activated, or the dictionary lookup
        ' throws.
        Dim File As Datei = m_OpenFiles.Item(m_ActiveForm)
        If File.Veraendert Then
            If File.Pfad <> "" AndAlso Not File.IsReadOnly Then
                ' Direktes Speichern
                Try
                    Dim Saved As Boolean = File.Speichern(File.Pfad)
                    ' The baseline moves only when Speichern reports success, so after a failed
                    ' save the document still counts as changed.
                    If Saved Then
                        File.Zustand_Speichern()
                    End If
                    Return Saved
                Catch ex As Exception
                    MessageBox.Show(ex.Message, m_Def.AppTitle & " - Fehler beim Speichern", MessageBoxButtons.OK)
                End Try
                Return False
            Else
                ' Das ist der Fall, wenn es sich um eine neue Datei handelt oder die Datei schreibgeschützt ist.
                Return Speichern_Unter_Erfolgreich(File)
            End If
        Else
            ' wenn sich nichts geändert hat, hat das Speichern AUCH geklappt, oder ;)
            Return True
        End If
    End Function

    Public Function Save_As() As Boolean
        Dim File As Datei = m_OpenFiles.Item(m_ActiveForm)
        Return Speichern_Unter_Erfolgreich(File)
    End Function
    Private Function Speichern_Unter_Erfolgreich(ByVal File As Datei) As Boolean
        ' On success, the chosen name becomes the path (which also updates the title), the
        ' read-only flag is cleared and the baseline is retaken. Cancel or a failed Speichern
        ' returns False and leaves the path unchanged.
        Dim dialog As New SpeichernDialog(File, m_Def, AllFiles)
        If dialog.ShowDialog_Erfolgreich Then
            If File.Speichern(dialog.FileName) Then
                File.Pfad = dialog.FileName
                File.IsReadOnly = False
                File.Zustand_Speichern()
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True when closing may go on: the document is unchanged, it was saved, or the user
    ''' chose No. It returns False on Cancel, on a failed save or on an exception.
    ''' </summary>
    Private Function SpeichernMitFrageErfolgreich(ByVal File As Datei) As Boolean
        If File.Veraendert Then
            Dim Dialog = MessageBox.Show("Änderungen in " & File.FormText & " speichern?", m_Def.AppTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If Dialog = Windows.Forms.DialogResult.Yes Then
                If File.Pfad <> "" AndAlso Not File.IsReadOnly Then
                    ' Direktes Speichern
                    Try
                        Return File.Speichern(File.Pfad)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, m_Def.AppTitle & " - Fehler beim Speichern", MessageBoxButtons.OK)
                    End Try
                    Return False
                Else
                    Return Speichern_Unter_Erfolgreich(File)
                End If
            ElseIf Dialog = Windows.Forms.DialogResult.No Then
                Return True
            ElseIf Dialog = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
        Else
            Return True
        End If
        Return False
    End Function


    Public Sub Open_Dialog()
        Dim activeForm As Form = m_ActiveForm
        Dim activeFile As Datei = m_OpenFiles.Item(activeForm)
        Dim dialog As New OeffnenDialog(m_Def, AllFiles)
        Dim newFile As Datei
        Dim newForm As Form
        If dialog.ShowDialog_Erfolgreich Then
            newForm = m_Def.CreateForm
            ' Here the dialog's FileAlreadyOpen decides the read-only flag, instead of the
            ' duplicate check in CreateNewFile.
            newFile = CreateNewDatei(dialog.FileName, dialog.FileAlreadyOpen)
            If newFile Is Nothing Then
                newForm.Dispose()
                Return
            End If
            AddToOpenForms(newForm, newFile)
            newForm.Show()
            ' If the previous window holds an empty, unchanged document, such as the untitled
            ' start window, the new window takes its place and size. Closing the old one then
            ' raises no save prompt, because it is unchanged.
            If activeFile.IsEmpty AndAlso Not activeFile.Veraendert Then
                ' die neue Form an den selben Platz setzen und die andere greigeben
                newForm.Location = activeForm.Location
                newForm.Size = activeForm.Size
                activeForm.Close()
            End If
        End If
    End Sub

    Public Sub Create_New()
        ' The form is created first so that it can be disposed if the document cannot be made.
        Dim newForm As Form = m_Def.CreateForm
        Dim newFile As Datei = CreateNewDatei("", False)
        If newFile Is Nothing Then
            newForm.Dispose()
            Return
        End If
        AddToOpenForms(newForm, newFile)
        newForm.Show()
    End Sub

    Public Sub CloseAllForms()
        m_CloseAllCanceled = False

        ' Sorting into separate lists first lets the later Close calls remove forms from
        ' m_OpenForms without disturbing this loop. Changed windows are closed first, so a Cancel
        ' stops everything before any unchanged window closes.
        Dim veraendert As New List(Of Form)
        Dim nichtVeraendert As New List(Of Form)
        For Each frm As Form In m_OpenForms
            If m_OpenFiles.Item(frm).Veraendert() Then
                veraendert.Add(frm)
            Else
                nichtVeraendert.Add(frm)
            End If
        Next

        For Each frm As Form In veraendert
            frm.Close()
            If m_CloseAllCanceled Then
                Exit For
            End If
        Next

        If Not m_CloseAllCanceled Then
            For Each frm As Form In nichtVeraendert
                frm.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Documents come back in most-recent-activation order, following m_OpenForms.
    ''' </summary>
    Private Function AllFiles() As List(Of Datei)
        Dim lst As New List(Of Datei)
        For Each frm As Form In m_OpenForms
            lst.Add(m_OpenFiles.Item(frm))
        Next
        Return lst
    End Function

    Private Sub AddToOpenForms(ByVal frm As Form, ByVal File As Datei)
        m_OpenFiles.Add(frm, File)
        m_OpenForms.Add(frm)
        AddHandler frm.Activated, AddressOf Form_Activated
        AddHandler frm.FormClosed, AddressOf Form_FormClosed
        AddHandler frm.FormClosing, AddressOf FormClosing
    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Dim frm As Form = DirectCast(sender, Form)
        ' Disposing deletes the document's temp baseline, and afterwards GetFile returns Nothing
        ' for this form.
        m_OpenFiles.Item(frm).Dispose()
        m_OpenFiles.Remove(frm)
        m_OpenForms.Remove(frm)
        RemoveHandler frm.Activated, AddressOf Form_Activated
        RemoveHandler frm.FormClosed, AddressOf Form_FormClosed
        RemoveHandler frm.FormClosing, AddressOf FormClosing
    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ActiveForm = DirectCast(sender, Form)
        ' Moving the form to index 0 keeps m_OpenForms ordered by last activation.
        m_OpenForms.Remove(m_ActiveForm)
        m_OpenForms.Insert(0, m_ActiveForm)
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim frm As Form = DirectCast(sender, Form)
        Dim file As Datei = m_OpenFiles.Item(frm)
        If file.Veraendert Then
            ' Activating brings the window with unsaved changes forward before the prompt, and
            ' through Form_Activated it also becomes m_ActiveForm.
            frm.Activate()
            If Not SpeichernMitFrageErfolgreich(file) Then
                m_CloseAllCanceled = True
                ' Cancel keeps this window open and sets the flag that makes CloseAllForms stop.
                e.Cancel = True
            Else
                m_CloseAllCanceled = False
            End If
        Else
            m_CloseAllCanceled = False
        End If
    End Sub

    Public Sub RegisterFileType(ByVal ApplicationStartPath As String)
        Dim s As String = ""

        s &= "/*/" & Application.StartupPath
        s &= "/*/" & m_Def.AppShortTitle
        s &= "/*/" & m_Def.AppTitle
        s &= "/*/" & m_Def.DocumentName
        s &= "/*/" & Path.GetFileName(Application.ExecutablePath)
        s &= "/*/" & m_Def.IconFileName
        s &= "/*/" & m_Def.Extension

        ' The helper program is looked for under ApplicationStartPath, while the arguments carry
        ' Application.StartupPath.
        StartElevated(ApplicationStartPath & "\DateiTypRegistrierer.exe", "", s)
    End Sub

    Private Sub StartElevated ( ByVal Filename as string, ByVal WorkingDirectory as string, ByVal Arguments as string)
        Dim startInfo As New System.Diagnostics.ProcessStartInfo()
        ' The "runas" verb asks Windows to start the program with administrator rights. If that is
        ' refused, Process.Start throws and the message is shown.
        startInfo.Verb = "runas"
        startInfo.WorkingDirectory = WorkingDirectory
        startInfo.FileName = Filename
        startInfo.Arguments = Arguments

        Try
            System.Diagnostics.Process.Start(startInfo)

        Catch ex as exception
         Messagebox.show(ex.message)
        End Try
    End sub
End Class
