''' <summary>
''' Main editor window for one icon file. At Load it gets its IconDatei from the application manager
''' and subscribes to that file's image list and undo manager. Those events keep the preview, status
''' text, undo/redo buttons and remove/export items in step with the current selection. Menu
''' commands go either to the application manager (new, open, save, close all) or to the file's Run*
''' methods (add, remove, auto-icon). One shared renderer colours every strip. The options popup
''' edits that renderer and writes its hue and stretch back to the settings when it closes.
''' </summary>
Public Class frm_IconCreator

    ''' <summary>
    ''' Set in Load, not in the constructor. Because they are WithEvents, their handlers start
    ''' firing only once they are assigned.
    ''' </summary>
    Private WithEvents m_Datei As IconDatei
    Private WithEvents m_Images As IconImageList
    ''' <summary>
    ''' Holds the image now shown in BitmapPainter1, so SetSelectedImage can skip repeated updates
    ''' for the same instance.
    ''' </summary>
    Private m_SelectedImage As IconImage = Nothing
    Private WithEvents m_UndoManager As Ctls.UndoManager
    Private WithEvents m_Renderer As Ctls.ColorWheelToolStripRenderer

    ''' <summary>
    ''' Filled once by the shared constructor. GetNextPreferredFormat reads it to propose a format
    ''' for the next new image.
    ''' </summary>
    Private Shared m_PreferredFormats As List(Of IconImageFormat) 'Gibt die reihenfolge in der Die Formate erstellt werden an (bestes qualitativtes zuerst)

    Sub New()
        MyBase.New()

        InitializeComponent()

        m_Renderer = New Ctls.ColorWheelToolStripRenderer(New Ctls.ColorWheelProfessionalTable)
        ' Starts the renderer with the hue and stretch saved by the options popup at its last
        ' close.
        m_Renderer.SetHueAndStretchFactor(My.Settings.RendererHue, My.Settings.RendererStretch)

        ' All controls get the same renderer instance, so a colour change made in frm_Options
        ' shows everywhere at once.
        RenderedToolStrip1.Renderer = m_Renderer
        BitmapPainter1.Renderer = m_Renderer
        RenderedToolStrip2.Renderer = m_Renderer
        RenderedStatusStrip1.Renderer = m_Renderer
        IconListControl1.Renderer = m_Renderer
    End Sub

    Private Sub NeuToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuToolStripMenuItem.Click
        My.Application.Manager.Create_New()
    End Sub

    Private Sub ÖffnenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÖffnenToolStripMenuItem.Click
        My.Application.Manager.Open_Dialog()
    End Sub

    Private Sub SpeichernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeichernToolStripMenuItem.Click
        My.Application.Manager.Save()
    End Sub

    Private Sub SpeichernunterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeichernunterToolStripMenuItem.Click
        My.Application.Manager.Save_As()
    End Sub

    Private Sub SchließenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchließenToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        My.Application.Manager.CloseAllForms()
    End Sub

    Private Sub AutoIconNeuToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoIconNeuToolStripMenuItem.Click
        'Nach Bilddatei für Auto-Icon fragen
        Dim dlgFileOpen As New OpenFileDialog
        With dlgFileOpen
            .Title = "Auto-Icon erstellen"
            .Filter = "Bilddateien|*.png; *.bmp; *.gif; *.jpg"
            .FilterIndex = 1
            .Multiselect = False
        End With

        If dlgFileOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Prüfen ob die Datei lesbar und im richtigen Format ist
            Try
                ' Loaded only to prove the file is a readable image; a failure lands in the Catch
                ' below. Disposing right away releases the file lock that Image.FromFile holds
                ' before RunCreateAutoIcon opens the file.
                Dim img As Image = Image.FromFile(dlgFileOpen.FileName)
                img.Dispose()

                'Neue Datei im Hintergrund erzeugen
                m_Datei.RunCreateAutoIcon(dlgFileOpen.FileName)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub m_Datei_FormText_Changed() Handles m_Datei.FormText_Changed
        ' The title is always "AnwendungsTitel - FormText". The window menu cuts off that prefix
        ' using its length plus 3.
        Me.Text = My.Application.Manager.AnwendungsTitel & " - " & m_Datei.FormText
    End Sub

    Private Sub frm_IconCreator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Order matters: m_Images and m_UndoManager come from m_Datei, and assigning them attaches
        ' their event handlers.
        m_Datei = My.Application.Manager.GetFile(Me)
        m_Images = m_Datei.Images
        m_UndoManager = m_Datei.UndoManager

        Me.Text = My.Application.Manager.AnwendungsTitel & " - " & m_Datei.FormText
        IconListControl1.Items = m_Images
        ' The field is still Nothing here, so a selected item always passes the reference check
        ' and fills the controls.
        SetSelectedImage(m_Images.SelectedItem)
    End Sub

    ''' <summary>
    ''' Also runs on Changed. SetSelectedImage compares references only, so a change that keeps the
    ''' same selected instance leaves the preview and status text as they are.
    ''' </summary>
    Private Sub m_Images_SelectedItemChanged() Handles m_Images.Changed, m_Images.SelectedItemChanged
        SetSelectedImage(m_Images.SelectedItem)
    End Sub

    Private Sub SetSelectedImage(ByVal NewSelectedImage As IconImage)
        If m_SelectedImage IsNot NewSelectedImage Then
            m_SelectedImage = NewSelectedImage
        Else
            Exit Sub
        End If


        ' Nothing means no selection, for example an empty list. Remove and export are disabled
        ' then, so their handlers only run with a selection.
        If m_SelectedImage Is Nothing Then
            BildLöschenToolStripMenuItem.Enabled = False
            ToolStripButtonRemoveImage.Enabled = False
            BildExportierenToolStripMenuItem.Enabled = False

            BitmapPainter1.Bitmap = Nothing
            ToolStripStatusLabel1.Text = ""
        Else
            BildLöschenToolStripMenuItem.Enabled = True
            ToolStripButtonRemoveImage.Enabled = True
            BildExportierenToolStripMenuItem.Enabled = True

            BitmapPainter1.Bitmap = m_SelectedImage.Bitmap
            ' GetText may span several lines; they are joined with " - " to fit the one-line
            ' status label.
            ToolStripStatusLabel1.Text = m_SelectedImage.GetText().Replace(vbCrLf, " - ")
        End If
    End Sub

    Private Sub AddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddImage.Click, NeuesBildToolStripMenuItem.Click

        Dim preferredFormat As IconImageFormat = GetNextPreferredFormat(m_Images)
        Dim dlg As New frm_NewLayer(preferredFormat, m_Images, m_Renderer.ControlBackColor)

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' When the new image should be based on the current one, RunCreateNew gets an empty
            ' path; otherwise the user must pick a file to import.
            If dlg.AktuellesBildAlsGrundlage Then
                m_Datei.RunCreateNew(dlg.ResultFormat, "")
            Else
                'Nach Icondatei fragen
                Dim oFileOpen As New OpenFileDialog
                With oFileOpen
                    .Title = "Bild importieren"
                    .Filter = "Bilddateien|*.png; *.bmp; *.gif; *.jpg"
                    .FilterIndex = 1
                    .Multiselect = False
                End With

                If oFileOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'Neues Layer Hinzufügen
                    Try
                        m_Datei.RunCreateNew(dlg.ResultFormat, oFileOpen.FileName)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            End If
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here on every
        ' path through the dialog.
        dlg.Dispose()
    End Sub

    Private Sub RemoveImage()
        m_Datei.RunRemove()
    End Sub

    ''' <summary>
    ''' The search continues from the selected image's place in the preferred list. Example: the
    ''' list holds 256x256x32 (selected) and 48x48x32. The selected index is 0, entry 1 exists, so
    ''' entry 2 (48x48x8) is returned. An empty list returns entry 1 (48x48x32).
    ''' </summary>
    Private Function GetNextPreferredFormat(ByVal Images As IconImageList) As IconImageFormat
        If Images.Count = 0 Then
            Return m_PreferredFormats(1)
        End If

        Dim index As Integer = -1
        ' The selected image is compared as a format; CompareTo = 0 is treated as the same format.
        Dim LastType As IconImageFormat = Images.SelectedItem
        For Each FormatItem As IconImageFormat In m_PreferredFormats
            If FormatItem.CompareTo(LastType) = 0 Then
                index = m_PreferredFormats.IndexOf(FormatItem)
                Exit For
            End If
        Next
        ' If the selected format is not in the list (-1) or is the last entry, there is nothing
        ' after it, so only the scan from the start is used.
        If index > -1 AndAlso index < m_PreferredFormats.Count - 1 Then
            For i As Integer = index + 1 To m_PreferredFormats.Count - 1
                Dim Exists As Boolean = False
                For Each image As IconImage In Images
                    If image.CompareTo(m_PreferredFormats(i)) = 0 Then
                        Exists = True
                        Exit For
                    End If
                Next
                If Not Exists Then
                    Return m_PreferredFormats(i)
                End If
            Next
        End If

        ' Wraps around to the earliest preferred format still missing from the file.
        For Each FormatItem As IconImageFormat In m_PreferredFormats
            Dim Exists As Boolean = False
            For Each image As IconImage In Images
                If image.CompareTo(FormatItem) = 0 Then
                    Exists = True
                    Exit For
                End If
            Next
            If Not Exists Then
                Return FormatItem
            End If
        Next

        ' Reached only when every preferred format is already present; the proposal is then entry
        ' 1 again.
        Return m_PreferredFormats(1)
    End Function

    Shared Sub New()
        m_PreferredFormats = New List(Of IconImageFormat)
        ' Ordered by size from largest to smallest, and within each size by bit depth 32, 8, 4.
        ' Only the 256 entry passes True as the last argument.
        m_PreferredFormats.Add(New IconImageFormat(256, 256, 32, True))
        m_PreferredFormats.Add(New IconImageFormat(48, 48, 32, False))
        m_PreferredFormats.Add(New IconImageFormat(48, 48, 8, False))
        m_PreferredFormats.Add(New IconImageFormat(48, 48, 4, False))
        m_PreferredFormats.Add(New IconImageFormat(32, 32, 32, False))
        m_PreferredFormats.Add(New IconImageFormat(32, 32, 8, False))
        m_PreferredFormats.Add(New IconImageFormat(32, 32, 4, False))
        m_PreferredFormats.Add(New IconImageFormat(16, 16, 32, False))
        m_PreferredFormats.Add(New IconImageFormat(16, 16, 8, False))
        m_PreferredFormats.Add(New IconImageFormat(16, 16, 4, False))
    End Sub

    Private Sub ToolStripButtonRemoveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRemoveImage.Click
        Me.RemoveImage()
    End Sub

    Private Sub BildLöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BildLöschenToolStripMenuItem.Click
        Me.RemoveImage()
    End Sub

    Private Sub m_UndoManager_StateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_UndoManager.StateChanged
        ToolStripButtonUndo.Enabled = m_UndoManager.CanUndo
        ToolStripButtonRedo.Enabled = m_UndoManager.CanRedo

        Dim undoText As String = "&Rückgängig "
        Dim redoText As String = "&Wiederholen "

        ' Peek names the command an Undo would revert, and Current the one a Redo would reapply;
        ' either may be Nothing.
        Dim lastCommand As Ctls.Command = m_UndoManager.Peek()
        If lastCommand IsNot Nothing Then
            undoText &= lastCommand.Name
        End If
        ' Substring(1) drops the leading "&". With no command the text keeps its trailing space,
        ' e.g. "Rückgängig ".
        ToolStripButtonUndo.Text = undoText.Substring(1)
        Dim currentCommand As Ctls.Command = m_UndoManager.Current
        If currentCommand IsNot Nothing Then
            redoText &= currentCommand.Name
        End If
        ToolStripButtonRedo.Text = redoText.Substring(1)
    End Sub

    Private Sub ToolStripButtonUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUndo.Click
        m_UndoManager.Undo()
    End Sub

    Private Sub ToolStripButtonRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRedo.Click
        m_UndoManager.Redo()
    End Sub

    Private Sub BildExportierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BildExportierenToolStripMenuItem.Click
        Dim oFileSave As New SaveFileDialog
        With oFileSave
            .Title = "Bild exportieren"
            .Filter = "PNG-Dateien (*.png)|*.png"
            .FilterIndex = 1
            .AddExtension = True
            .OverwritePrompt = True
        End With

        If oFileSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' Reads SelectedItem from the list directly. The menu item is disabled without a
                ' selection. Save errors such as a locked path are shown instead of thrown.
                m_Images.SelectedItem.Bitmap.Save(oFileSave.FileName, Imaging.ImageFormat.Png)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Non-Nothing only while the popup is open, which stops a second copy from opening.
    ''' FormClosing resets it.
    ''' </summary>
    Private WithEvents m_frm_Options As frm_Options

    Private Sub ToolStripButtonHintergrundfarbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHintergrundfarbe.Click
        If m_frm_Options IsNot Nothing Then Exit Sub

        m_frm_Options = New frm_Options(m_Renderer)
        m_frm_Options.StartPosition = FormStartPosition.Manual
        ' Places the popup just under the background-colour button, using the button's Bounds
        ' mapped through this form to screen coordinates.
        m_frm_Options.Location = Me.PointToScreen(New Point(ToolStripButtonHintergrundfarbe.Bounds.X, ToolStripButtonHintergrundfarbe.Bounds.Bottom))
        m_frm_Options.Show()
        m_frm_Options.Focus()
    End Sub

    Private Sub m_frm_Options_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_frm_Options.Deactivate
        ' The colour dialog takes focus from the popup; without this check, opening it would close
        ' the popup.
        If m_frm_Options.ColorDialogActive Then Exit Sub
        m_frm_Options.Close()
    End Sub

    Private Sub m_frm_Options_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles m_frm_Options.FormClosing
        ' Saves the renderer values so the next window's constructor starts with them.
        My.Settings.RendererStretch = m_Renderer.StretchFactor
        My.Settings.RendererHue = m_Renderer.ControlHue

        m_frm_Options = Nothing
    End Sub

    Private Sub ToolStripDropDownButtonFenster_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonFenster.DropDownOpening
        Dim sendingButton As ToolStripDropDownButton = sender
        ' The list is rebuilt on every opening. Handlers are detached first so cleared items keep
        ' no reference to this form.
        If sendingButton.DropDownItems.Count > 0 Then
            For Each Item As ToolStripMenuItem In sendingButton.DropDownItems
                RemoveHandler Item.Click, AddressOf FensterMenuItem_Click
            Next
            sendingButton.DropDownItems.Clear()
        End If

        Dim BaseText As String = My.Application.Manager.AnwendungsTitel
        ' Skips the title and the " - " separator. Example: title "IconCreator" gives start 14.
        ' Every listed form's Text must begin with that prefix.
        Dim SubStringStart As Integer = BaseText.Length + 3
        For Each Form As Form In My.Application.Manager.OpenForms
            Dim mitem As New ToolStripMenuItem
            mitem.Text = Form.Text.Substring(SubStringStart)
            mitem.Tag = Form
            If Form Is Me Then mitem.Checked = True
            sendingButton.DropDownItems.Add(mitem)
            AddHandler mitem.Click, AddressOf FensterMenuItem_Click
        Next
    End Sub

    Private Sub FensterMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sendingItem As ToolStripMenuItem = sender
        ' Tag holds the form that was stored when the window menu was built.
        Dim sendingForm As Form = sendingItem.Tag

        sendingForm.Activate()
    End Sub
End Class
