Imports System.IO
Imports IconCreator

''' <summary>
''' The rules that IconCreator's jobs rest on: the .ico format, the image list's selection, the
''' change detection and the save dialog's refusals.
''' </summary>
Public Class IconCreatorRules
    Inherits WindowTest

    <Fact> Public Sub IcoRoundTripKeepsBitmapAndPngEntries()
        ' An empty path makes a new, empty icon.
        Dim Source As New IconDatei("")
        Using Picture As New Bitmap(DataFile("pic.png"))
            For Each Format As IconImageFormat In {New IconImageFormat(256, 256, 32, True), New IconImageFormat(48, 48, 8, True), New IconImageFormat(32, 32, 32, False), New IconImageFormat(16, 16, 4, False)}
                Source.Add(Format, Picture)
            Next
        End Using
        Dim Target As String = Path.Combine(NewFolder(), "r.ico")
        Source.Speichern(Target)
        Dim Copy As New IconDatei(Target)
        ' Order, sizes and formats survive the round trip.
        Assert.Equal(Source.Images.Select(Function(I) I.ToString), Copy.Images.Select(Function(I) I.ToString))
        For Index As Integer = 0 To Copy.Images.Count - 1
            Dim Original As Bitmap = Source.Images(Index).Bitmap
            Dim Read As Bitmap = Copy.Images(Index).Bitmap
            ' Every third pixel of every third row is compared, a ninth of all pixels.
            For Y As Integer = 0 To Original.Height - 1 Step 3
                For X As Integer = 0 To Original.Width - 1 Step 3
                    Assert.Equal(Original.GetPixel(X, Y).ToArgb, Read.GetPixel(X, Y).ToArgb)
                Next
            Next
        Next
        ' A PNG entry holds exactly the PNG's bytes, so it ends with the IEND chunk.
        For Each Png As IconImage In Copy.Images.Where(Function(I) I.IsPNG)
            Assert.Equal(New Byte() {&H49, &H45, &H4E, &H44, &HAE, &H42, &H60, &H82}, Png.OriginalImageData.Skip(Png.OriginalImageData.Length - 8))
        Next
    End Sub

    <Fact> Public Sub AMalformedIcoIsRejectedAndOpensNoWindow()
        Dim Broken As String = Path.Combine(NewFolder(), "b.ico")
        ' Five entries announced, none there.
        File.WriteAllBytes(Broken, New Byte() {0, 0, 1, 0, 5, 0, 1, 2, 3})
        Assert.Throws(Of InvalidDataException)(Function() New IconDatei(Broken))
        ' The entries are there, their data is cut off.
        File.WriteAllBytes(Broken, File.ReadAllBytes(DataFile("t.ico")).Take(2000).ToArray)
        Assert.Throws(Of InvalidDataException)(Function() New IconDatei(Broken))
        ' A cursor is no icon.
        File.WriteAllBytes(Broken, New Byte() {0, 0, 2, 0, 0, 0})
        ' xUnit's Assert.Throws matches the exact type, so a cursor raises a plain Exception, not
        ' an InvalidDataException.
        Assert.Throws(Of Exception)(Function() New IconDatei(Broken))
        Dim Frm As Form = New IconDateiDefinition().CreateForm()
        Answer("IconCreator|OK")
        ' Registering the window with the broken file shows an error, closed with OK, and leaves
        ' no file attached to the window.
        Manager.RegisterForm(Frm, New ObjectModel.ReadOnlyCollection(Of String)({Broken, "/open/"}))
        Assert.Null(Manager.GetFile(Frm))
    End Sub

    <Fact> Public Sub IconImageListKeepsItsOrderAndMovesTheSelection()
        Dim List As New IconImageList
        Dim Changes As Integer = 0
        Dim Selections As Integer = 0
        AddHandler List.Changed, Sub() Changes += 1
        AddHandler List.SelectedItemChanged, Sub() Selections += 1
        Dim Images As New List(Of IconImage)
        Using Picture As New Bitmap(DataFile("pic.png"))
            For Each Size As Integer In {16, 48, 32}
                Images.Add(IconImage.Create(New IconImageFormat(Size, Size, 32, False), Picture))
            Next
        End Using
        List.Add(Images(0))
        List.AddRange(Images.Skip(1))
        ' The list keeps its images sorted largest first, whatever order they were added in.
        Assert.Equal({48, 32, 16}, List.Select(Function(I) I.Width))
        Assert.Same(Images(1), List.SelectedItem)
        ' Adding selected the 48 image without raising SelectedItemChanged, while each of the two
        ' add calls raised Changed.
        Assert.Equal({2, 0}, {Changes, Selections})
        List.SelectedItem = Images(0)
        ' Setting the same item again raises nothing.
        List.SelectedItem = Images(0)
        ' An image that is not in the list leaves the selection as it is.
        List.SelectedItem = IconImage.Create(New IconImageFormat(24, 24, 32, False), Images(0).Bitmap)
        Assert.Equal(2, List.SelectedIndex)
        Assert.Equal(1, Selections)
        ' Removing the selected 16 image, the last one, selects the 32 image before it.
        List.Remove(Images(0))
        Assert.Same(Images(2), List.SelectedItem)
        ' Removing an unselected image keeps the selection.
        List.Remove(Images(1))
        Assert.Same(Images(2), List.SelectedItem)
        ' An index past the end selects nothing.
        List.SelectedIndex = 5
        Assert.Null(List.SelectedItem)
        Assert.Equal({4, 2}, {Changes, Selections})
        ' A sequence that makes new images on each pass: the selection is one of the added images.
        List.AddRange({64}.Select(Function(S) IconImage.Create(New IconImageFormat(S, S, 32, False), Images(0).Bitmap)))
        ' The 64 image sorts to the front and is selected.
        Assert.Same(List(0), List.SelectedItem)
    End Sub

    <Fact> Public Sub DateiNoticesChangesAgainstItsSnapshot()
        Dim Datei As New IconDatei(DataFile("t.ico"))
        ' Takes the snapshot that Veraendert compares against.
        Datei.Zustand_Speichern()
        Assert.False(Datei.Veraendert)
        Datei.RunRemove()
        Assert.True(Datei.Veraendert)
        ' Undoing back to the snapshot state clears Veraendert.
        Datei.UndoManager.Undo()
        Assert.False(Datei.Veraendert)
        ' An image of the same size and depth but other pixels keeps the length of the file.
        Dim Green As String = Path.Combine(NewFolder(), "green.png")
        Using B As New Bitmap(16, 16)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Color.Green)
            End Using
            B.Save(Green, Imaging.ImageFormat.Png)
        End Using
        Dim Before As Long = New FileInfo(Datei.Pfad).Length
        Datei.RunCreateNew(New IconImageFormat(16, 16, 32, False), Green)
        ' A 16 × 16 32 bit entry already existed, so it is replaced and the count stays 3.
        Assert.Equal(3, Datei.Images.Count)
        Assert.True(Datei.Veraendert)
        Datei.Speichern(Datei.Pfad)
        Assert.Equal(Before, New FileInfo(Datei.Pfad).Length)
    End Sub

    <Fact> Public Sub SpeichernNeverWritesOverAReadOnlyCopysFileOrAnotherOpenIcon()
        Dim Ico As String = DataFile("t.ico")
        StartWindow(Ico, "/open/")
        ' DataFile yields a separate file on each call, so Other is a second icon, open in its own
        ' window.
        Dim Other As String = DataFile("t.ico")
        StartWindow(Other, "/open/")
        Answer("IconCreator|Yes")
        ' Ico is already open, so Yes opens a read-only copy.
        Dim Copy As frm_IconCreator = StartWindow(Ico, "/open/")
        Assert.Equal("IconCreator - t (schreibgeschützt)", Copy.Text)
        FileOf(Copy).RunRemove()
        ' Saving the read-only copy goes through the save dialog: its proposed path is refused,
        ' then Other because it is open in another window, each with a message closed by OK, and
        ' Cancel ends the save.
        Answer("IconCreator Icon speichern|Save", "IconCreator|OK", "IconCreator Icon speichern|Save|" & Other, "IconCreator|OK", "IconCreator Icon speichern|Cancel")
        Copy.SpeichernToolStripMenuItem.PerformClick()
        Assert.Equal("IconCreator - t (schreibgeschützt)", Copy.Text)
        ' Neither file was written.
        Assert.Equal(3, New IconDatei(Ico).Images.Count)
        Assert.Equal(3, New IconDatei(Other).Images.Count)
    End Sub
End Class
