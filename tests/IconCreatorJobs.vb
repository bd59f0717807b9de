Imports System.IO
Imports IconCreator

''' <summary>
''' One test for each of IconCreator's jobs, driven through its windows.
''' </summary>
Public Class IconCreatorJobs
    Inherits WindowTest

    ''' <summary>
    ''' Without arguments a new numbered icon is shown. With a path and "/open/", the file's name
    ''' without extension becomes the title and its 256 PNG image is selected.
    ''' </summary>
    <Fact> Public Sub StartShowsANewIconOrTheImagesOfTheFile()
        Assert.Matches("^IconCreator - Icon\d+$", StartWindow().Text)
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        Assert.Equal("IconCreator - t", Frm.Text)
        Assert.Equal(3, Frm.IconListControl1.Items.Count)
        Assert.Equal("256 x 256 - XP Farben (PNG)", Frm.ToolStripStatusLabel1.Text)
    End Sub

    <Fact> Public Sub NeuOpensAWindowWithTheNextNumber()
        Dim Frm As frm_IconCreator = StartWindow()
        Dim Number As Integer = CInt(Frm.Text.Substring("IconCreator - Icon".Length))
        ' Neu numbers each new window one higher than the last.
        Frm.NeuToolStripMenuItem.PerformClick()
        Assert.Contains(Manager.OpenForms, Function(F) F.Text = "IconCreator - Icon" & (Number + 1))
        ' A document that cannot be made opens no window.
        Dim Failing As New Ctls.FormsManager(New FailingDefinition)
        Dim Before As Integer = Application.OpenForms.Count
        Answer("IconCreator|OK")
        Failing.Create_New()
        Assert.Empty(Failing.OpenForms)
        ' No extra form is left open either, so the failed window was not merely left
        ' unregistered.
        Assert.Equal(Before, Application.OpenForms.Count)
    End Sub

    ''' <summary>
    ''' A definition whose CreateFile always fails with an IOException.
    ''' </summary>
    Private Class FailingDefinition
        Inherits IconDateiDefinition
        Public Overrides Function CreateFile(ByVal FileName As String) As Ctls.Datei
            Throw New IOException("Datenträger voll")
        End Function
    End Class

    <Fact> Public Sub OeffnenReplacesTheEmptyWindowAndOffersAReadOnlyCopy()
        Dim Empty As frm_IconCreator = StartWindow()
        Dim Ico As String = DataFile("t.ico")
        Answer("IconCreator Icon öffnen|Open|" & Ico)
        ' Opening from an untouched new window closes that window instead of keeping it beside the
        ' opened file.
        Empty.ÖffnenToolStripMenuItem.PerformClick()
        Assert.DoesNotContain(Empty, Manager.OpenForms)
        Dim Opened As frm_IconCreator = Manager.OpenForms.OfType(Of frm_IconCreator).Single(Function(F) F.Text = "IconCreator - t")
        Assert.Equal(3, FileOf(Opened).Images.Count)
        Activate(Opened)
        ' The same path is already open, so a question comes first; Yes opens a second, read-only
        ' window and the first one stays.
        Answer("IconCreator Icon öffnen|Open|" & Ico, "IconCreator|Yes")
        Opened.ÖffnenToolStripMenuItem.PerformClick()
        Assert.Contains(Opened, Manager.OpenForms)
        Assert.Contains(Manager.OpenForms, Function(F) F.Text = "IconCreator - t (schreibgeschützt)")
        ' The same dialog opens a file again after a Cancel in its question.
        Dim Dialog As New Ctls.OeffnenDialog(New IconDateiDefinition, New List(Of Ctls.Datei) From {FileOf(Opened)})
        Answer("IconCreator Icon öffnen|Open|" & Ico, "IconCreator|Cancel")
        Assert.False(Dialog.ShowDialog_Erfolgreich)
        ' DataFile gives a path other than the open file's, so no question comes and the dialog
        ' succeeds.
        Answer("IconCreator Icon öffnen|Open|" & DataFile("t.ico"))
        Assert.True(Dialog.ShowDialog_Erfolgreich)
    End Sub

    <Fact> Public Sub SpeichernWritesAnIcoThatReopensWithTheSameImages()
        Dim Frm As frm_IconCreator = StartWindow()
        ' Fills the new icon from pic.png so that there is something to save.
        FileOf(Frm).RunCreateAutoIcon(DataFile("pic.png"))
        Dim Target As String = Path.Combine(NewFolder(), "saved.ico")
        Answer("IconCreator Icon speichern|Save|" & Target)
        ' A new icon has no path, so Speichern asks for one, and the title then takes the file's
        ' name.
        Frm.SpeichernToolStripMenuItem.PerformClick()
        Assert.Equal("IconCreator - saved", Frm.Text)
        Assert.True(Directory.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Icons")))
        ' Images are compared by their text, which shows size and format, in order.
        Assert.Equal(FileOf(Frm).Images.Select(Function(I) I.ToString), New IconDatei(Target).Images.Select(Function(I) I.ToString))
        ' Speichern unter onto an existing file asks before it overwrites.
        Dim Other As String = DataFile("t.ico")
        Answer("IconCreator Icon speichern|Save|" & Other, "IconCreator|Yes")
        ' The target exists, so a question comes first; Yes overwrites it with the nine images and
        ' the window takes its name.
        Frm.SpeichernunterToolStripMenuItem.PerformClick()
        Assert.Equal("IconCreator - t", Frm.Text)
        Assert.Equal(9, New IconDatei(Other).Images.Count)
    End Sub

    <Fact> Public Sub ClosingAChangedIconAsksAndBeendenClosesAll()
        Dim Ico As String = DataFile("t.ico")
        Dim Frm As frm_IconCreator = StartWindow(Ico, "/open/")
        ' Removing an image marks the document as changed, so closing asks whether to save.
        FileOf(Frm).RunRemove()
        Answer("IconCreator|Cancel")
        Frm.SchließenToolStripMenuItem.PerformClick()
        Assert.False(Frm.IsDisposed)
        ' Yes saves before closing, so the file on disk then holds 2 of its 3 images.
        Answer("IconCreator|Yes")
        Frm.SchließenToolStripMenuItem.PerformClick()
        Assert.True(Frm.IsDisposed)
        Assert.Equal(2, New IconDatei(Ico).Images.Count)
        Dim Changed As frm_IconCreator = StartWindow(Ico, "/open/")
        FileOf(Changed).RunRemove()
        ' An unchanged empty window is open as well, yet only one answer is queued for Beenden.
        StartWindow()
        Answer("IconCreator|No")
        ' Beenden closes every window; No discards the change, so the file keeps its 2 images.
        Changed.BeendenToolStripMenuItem.PerformClick()
        Assert.Empty(Manager.OpenForms)
        Assert.Equal(2, New IconDatei(Ico).Images.Count)
    End Sub

    <Fact> Public Sub NeuesBildProposesTheNextFormatAndMakesItFromTheImageOrAFile()
        Settings.AktuellesBildAlsGrundlage = True
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        ' 256 PNG is selected and 48 x 48 at 32 bit exists, so 48 x 48 at 8 bit comes next.
        Answer("Neues Bildformat anlegen|OK")
        ' OK with nothing changed accepts the proposed format.
        Frm.NeuesBildToolStripMenuItem.PerformClick()
        Assert.Equal("48 x 48 - 256 Farben", Frm.ToolStripStatusLabel1.Text)
        ' The first answer toggles the check box it names, so the second dialog imports pic.png
        ' instead of using the current image, and the next missing format, 48 × 48 at 4 bit, is
        ' made.
        Answer("Neues Bildformat anlegen|OK|aktuelles Bild als Grundlage", "Bild importieren|Open|" & DataFile("pic.png"))
        Frm.ToolStripButtonAddImage.PerformClick()
        Assert.Equal("48 x 48 - 16 Farben", Frm.ToolStripStatusLabel1.Text)
        ' pic.png is red at the top, so a pixel near the top of the new image is red.
        Assert.Equal(Color.Red.ToArgb, FileOf(Frm).Images.SelectedItem.Bitmap.GetPixel(24, 4).ToArgb)
        ' Two new images have been added to the file's three.
        Assert.Equal(5, FileOf(Frm).Images.Count)
        ' An existing format is overwritten only after the question.
        Answer("Neues Bildformat anlegen|OK|aktuelles Bild als Grundlage|48 x 48|XP (32 Bit)", "IconCreator|Yes")
        Frm.NeuesBildToolStripMenuItem.PerformClick()
        ' The chosen format already existed, so it is replaced and the count stays 5.
        Assert.Equal(5, FileOf(Frm).Images.Count)
        Assert.Equal("48 x 48 - XP Farben", Frm.ToolStripStatusLabel1.Text)
    End Sub

    <Fact> Public Sub BildLoeschenRemovesTheSelectedImage()
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        ' The 256 image is selected at opening, so deleting it leaves 48 and 16.
        Frm.BildLöschenToolStripMenuItem.PerformClick()
        Assert.Equal({48, 16}, FileOf(Frm).Images.Select(Function(I) I.Width))
        Frm.ToolStripButtonRemoveImage.PerformClick()
        Frm.ToolStripButtonRemoveImage.PerformClick()
        Assert.Empty(FileOf(Frm).Images)
        ' With no images left, both ways of deleting are disabled.
        Assert.False(Frm.ToolStripButtonRemoveImage.Enabled)
        Assert.False(Frm.BildLöschenToolStripMenuItem.Enabled)
    End Sub

    <Fact> Public Sub BildExportierenSavesTheSelectedImageAsPng()
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        Dim Target As String = Path.Combine(NewFolder(), "bild.png")
        Answer("Bild exportieren|Save|" & Target)
        ' Exports the selected image, the 256 PNG.
        Frm.BildExportierenToolStripMenuItem.PerformClick()
        Using Png As New Bitmap(Target)
            Assert.Equal(Imaging.ImageFormat.Png.Guid, Png.RawFormat.Guid)
            Assert.Equal(256, Png.Width)
            ' The lower half of pic.png is blue.
            Assert.Equal(Color.Blue.ToArgb, Png.GetPixel(128, 200).ToArgb)
        End Using
    End Sub

    <Fact> Public Sub AutoIconMakesNineImagesTheRightWayUp()
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        Answer("Auto-Icon erstellen|Open|" & DataFile("pic.png"))
        Frm.AutoIconNeuToolStripMenuItem.PerformClick()
        ' Auto-Icon replaces the file's images with one per size and depth, largest size first and
        ' highest depth first within each size.
        Assert.Equal({"48/32", "48/8", "48/4", "32/32", "32/8", "32/4", "16/32", "16/8", "16/4"}, FileOf(Frm).Images.Select(Function(I) I.Width & "/" & I.BitsPerPixel))
        For Each I As IconImage In FileOf(Frm).Images
            ' .ico bitmaps store their rows bottom up; red at the top and blue at the bottom show
            ' the rows were not flipped.
            Assert.Equal(Color.Red.ToArgb, I.Bitmap.GetPixel(I.Width \ 2, 1).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, I.Bitmap.GetPixel(I.Width \ 2, I.Width - 2).ToArgb)
        Next
    End Sub

    <Fact> Public Sub UndoAndRedoButtonsFollowTheCommands()
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        Frm.BildLöschenToolStripMenuItem.PerformClick()
        ' Each command enables Undo, disables Redo and puts its name into the Undo button's text.
        Assert.True(Frm.ToolStripButtonUndo.Enabled)
        Assert.False(Frm.ToolStripButtonRedo.Enabled)
        Assert.Equal("Rückgängig Bild entfernen", Frm.ToolStripButtonUndo.Text)
        Answer("Auto-Icon erstellen|Open|" & DataFile("pic.png"))
        Frm.AutoIconNeuToolStripMenuItem.PerformClick()
        ' Undoing Auto-Icon brings back the two images left after the delete.
        Frm.ToolStripButtonUndo.PerformClick()
        Assert.Equal(2, FileOf(Frm).Images.Count)
        Assert.Equal("Wiederholen Auto-Icon anlegen", Frm.ToolStripButtonRedo.Text)
        ' Undoing the delete restores all three images and empties the undo side.
        Frm.ToolStripButtonUndo.PerformClick()
        Assert.Equal(3, FileOf(Frm).Images.Count)
        Assert.False(Frm.ToolStripButtonUndo.Enabled)
        Frm.ToolStripButtonRedo.PerformClick()
        ' Redo replays both commands in order, ending with Auto-Icon's nine images.
        Frm.ToolStripButtonRedo.PerformClick()
        Assert.Equal(9, FileOf(Frm).Images.Count)
        Assert.False(Frm.ToolStripButtonRedo.Enabled)
        Assert.Equal("Rückgängig Auto-Icon anlegen", Frm.ToolStripButtonUndo.Text)
    End Sub

    <Fact> Public Sub TheImageListSelectsScrollsAndPreviews()
        Dim Frm As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        Dim List As IconListControl = Frm.IconListControl1
        ' The 256 image is selected at opening, so Down moves the selection to the 48 row.
        Raise(List, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Assert.Equal("48 x 48 - XP Farben", Frm.ToolStripStatusLabel1.Text)
        Click(List, 20, 20)
        Assert.Equal("256 x 256 - XP Farben (PNG)", Frm.ToolStripStatusLabel1.Text)
        Using Preview As Bitmap = Snapshot(Frm.BitmapPainter1)
            ' The preview shows pic.png upright, with red 30 pixels above its centre and blue 30
            ' pixels below.
            Assert.Equal(Color.Red.ToArgb, Preview.GetPixel(Preview.Width \ 2, Preview.Height \ 2 - 30).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, Preview.GetPixel(Preview.Width \ 2, Preview.Height \ 2 + 30).ToArgb)
        End Using
        Dim Bar As Ctls.GlassScrollBar = List.Controls.OfType(Of Ctls.GlassScrollBar).Single
        ' Three 56 pixel rows fit, so no scroll bar is shown.
        Assert.False(Bar.Visible)
        ' Rows follow a change of width alone.
        Frm.Panel1.Width += 100
        ' The list widened with the panel; a click near its new right edge, in the second row (56
        ' to 111), still selects the 48 image.
        Click(List, List.Width - 20, 56 + 20)
        Assert.Equal("48 x 48 - XP Farben", Frm.ToolStripStatusLabel1.Text)
        Answer("Auto-Icon erstellen|Open|" & DataFile("pic.png"))
        Frm.AutoIconNeuToolStripMenuItem.PerformClick()
        ' Nine rows no longer fit.
        Assert.True(Bar.Visible)
        ' One notch down, a delta of -120, moves the bar's value from 0 to 120.
        Raise(List, "OnMouseWheel", Mouse(20, 20, Delta:=-120))
        Assert.Equal(120, Bar.Value)
    End Sub

    <Fact> Public Sub TheColourWheelRecoloursAndIsRestoredAtTheNextStart()
        Dim Frm As frm_IconCreator = StartWindow()
        Frm.ToolStripButtonHintergrundfarbe.PerformClick()
        ' The background colour button opened the options dialog that holds the colour wheel.
        Dim Options As frm_Options = Application.OpenForms.OfType(Of frm_Options).Single
        ' Hue 0.25 lies 32 pixels right of the bitmap's left edge, stretch 0.5 at 96 below its top.
        Raise(Options.ColorWheelProfessionalTableControl1, "OnMouseDown", Mouse(20 + 32, 10 + 96, MouseButtons.Left))
        ' The toolbar's renderer and the list's renderer both follow the wheel at once.
        Assert.Equal(0.25, Frm.RenderedToolStrip1.Renderer.ControlHue)
        Assert.Equal(0.5D, Frm.IconListControl1.Renderer.StretchFactor)
        Options.CheckBoxTransparent.Checked = Not Options.CheckBoxTransparent.Checked
        ' Checking Transparent sets GifBackColor's alpha to 0; unchecking it sets 255.
        Assert.Equal(If(Options.CheckBoxTransparent.Checked, 0, 255), Settings.GifBackColor.A)
        Options.Close()
        Assert.Equal(0.25, Settings.RendererHue)
        Assert.Equal(0.5D, Settings.RendererStretch)
        ' A window started later takes its renderer's hue from Settings.
        Assert.Equal(0.25, StartWindow().BitmapPainter1.Renderer.ControlHue)
        ' Resets the shared setting so that other tests start from the same value.
        Settings.GifBackColor = Color.Transparent
    End Sub

    <Fact> Public Sub FensterListsTheWindowsAndActivatesTheOneClicked()
        Dim First As frm_IconCreator = StartWindow()
        Dim Second As frm_IconCreator = StartWindow(DataFile("t.ico"), "/open/")
        ' Opening the drop-down fills it with one item per window.
        Second.ToolStripDropDownButtonFenster.ShowDropDown()
        Dim Items As List(Of ToolStripMenuItem) = Second.ToolStripDropDownButtonFenster.DropDownItems.OfType(Of ToolStripMenuItem).ToList
        ' The active window, Second, comes first and is checked; each item shows the title without
        ' its prefix.
        Assert.Equal({"t", First.Text.Substring("IconCreator - ".Length)}, Items.Select(Function(I) I.Text))
        Assert.True(Items(0).Checked)
        Assert.False(Items(1).Checked)
        Items(1).PerformClick()
        Second.ToolStripDropDownButtonFenster.HideDropDown()
        ' Activation takes effect later, so the test waits until Manager lists First as the first
        ' of its forms.
        Assert.True(WaitFor(Function() Manager.OpenForms(0) Is First))
    End Sub

    <Fact> Public Sub ASecondStartOpensItsFileInTheRunningProgram()
        Dim App As Object = Global.IconCreator.My.MyProject.Application
        Dim Args As New ApplicationServices.StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({DataFile("t.ico"), "/open/"}), True)
        ' Calls the application's protected OnStartupNextInstance through reflection, with the
        ' arguments a second start would pass.
        App.GetType().GetMethod("OnStartupNextInstance", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(App, {Args})
        Assert.Contains(Manager.OpenForms, Function(F) F.Text = "IconCreator - t")
    End Sub
End Class
