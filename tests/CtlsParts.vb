Imports Ctls

''' <summary>
''' The Ctls library as a caller uses it: glass scroll bar, list control, preview, colour
''' wheel, undo manager and the colour helpers.
''' </summary>
Public Class CtlsParts

    ''' <summary>
    ''' Arrow clicks move by one and track clicks move by LargeChange. The reachable values run from
    ''' 0 to 99 - 10 + 1 = 90, and the thumb is 164 × 10 / 100 = 16.4 pixels, cut to 16.
    ''' </summary>
    <Fact> Public Sub GlassScrollBarScrollsByArrowTrackAndThumb()
        ' 200 pixels: arrows at 0..18 and 182..200, and 10 of 100 values make a 16 pixel thumb
        ' in the 164 pixel track.
        Dim Bar As New GlassScrollBar With {.Size = New Size(17, 200), .Maximum = 99, .LargeChange = 10}
        Dim Events As New List(Of ScrollEventType)
        AddHandler Bar.Scroll, Sub(s, e) Events.Add(e.Type)
        ' Y 190 lies in the lower arrow (182 to 200), so the value steps up by one from 0.
        Click(Bar, 8, 190)
        Assert.Equal(1, Bar.Value)
        ' At value 1 the thumb sits at the top of the track, so y 100 is below it and the click
        ' pages down by LargeChange: 1 + 10 = 11.
        Click(Bar, 8, 100)
        Assert.Equal(11, Bar.Value)
        ' Y 10 is in the upper arrow, so the value steps back by one: 11 - 1 = 10.
        Click(Bar, 8, 10)
        Assert.Equal(10, Bar.Value)
        ' The thumb now starts 16 pixels into the track (148 free pixels for 90 values); it is
        ' grabbed 6 pixels in and dragged to start 74 pixels in, which is half the way.
        Raise(Bar, "OnMouseMove", Mouse(8, 40))
        Raise(Bar, "OnMouseDown", Mouse(8, 40, MouseButtons.Left))
        ' The grab point moves from 40 to 98, so the thumb's start moves 58 pixels, from 16 to 74
        ' track pixels, and 74 × 90 / 148 = 45.
        Raise(Bar, "OnMouseMove", Mouse(8, 98, MouseButtons.Left))
        Assert.Equal(45, Bar.Value)
        Raise(Bar, "OnMouseUp", Mouse(8, 98, MouseButtons.Left))
        ' Each action adds one Scroll event, in order, and the mouse up after the drag adds none.
        Assert.Equal("SmallIncrement LargeIncrement SmallDecrement ThumbTrack", String.Join(" ", Events))
        ' At the top the arrow does nothing.
        Bar.Value = 0
        Events.Clear()
        Click(Bar, 8, 10)
        Assert.Equal(0, Bar.Value)
        Assert.Empty(Events)
    End Sub

    <Fact> Public Sub ScrollBarValuesStayInsideTheRange()
        Dim Bar As New GlassScrollBar
        ' A new bar's range ends at 100, so 500 is clamped down to it.
        Bar.Value = 500
        Assert.Equal(100, Bar.Value)
        ' Lowering Maximum below Value pulls Value down with it.
        Bar.Maximum = 50
        Assert.Equal(50, Bar.Value)
        ' Raising Minimum above Maximum pushes both Maximum and Value up to the new Minimum.
        Bar.Minimum = 80
        Assert.Equal({80, 80, 80}, {Bar.Minimum, Bar.Maximum, Bar.Value})
        ' With a range of one value, 80 to 80, LargeChange is limited to 1.
        Bar.LargeChange = 10
        Assert.Equal(1, Bar.LargeChange)
        ' A smaller request is raised to a floor of 17 by 51 pixels.
        Bar.MinimumSize = New Size(1, 1)
        Assert.Equal(New Size(17, 51), Bar.MinimumSize)
    End Sub

    <Fact> Public Sub ImageTextItemControlRowsFollowItsItemsAndSelection()
        Dim List As New ImageTextItemControl With {.Size = New Size(200, 150)}
        Dim Host As New Form
        Host.Controls.Add(List)
        Host.Show()
        For Each Col As Color In {Color.Red, Color.Lime, Color.Blue, Color.Yellow}
            Dim B As New Bitmap(48, 48)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Col)
            End Using
            List.Items.Add(New ImageTextItem(B, Col.Name))
        Next
        ' Four 56 pixel rows do not fit into 150 pixels.
        Assert.True(List.Controls.OfType(Of GlassScrollBar).Single.Visible)
        List.Items.SelectedIndex = 0
        Using Picture As Bitmap = Snapshot(List)
            ' Point (28, 28) lies inside the first row's image, and the same point 56 pixels lower
            ' lies inside the second row's image.
            Assert.Equal(Color.Red.ToArgb, Picture.GetPixel(28, 28).ToArgb)
            Assert.Equal(Color.Lime.ToArgb, Picture.GetPixel(28, 56 + 28).ToArgb)
        End Using
        ' Y 76 falls in the second row, 56 to 111, so Lime is selected.
        Click(List, 100, 56 + 20)
        Assert.Equal("Lime", CType(List.Items.SelectedItem, ImageTextItem).Text)
        Raise(List, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Assert.Equal(2, List.Items.SelectedIndex)
        ' Rows follow a change of width alone.
        List.Width = 300
        ' X 250 lies beyond the old width of 200, so the hit shows that the rows widened with the
        ' control.
        Click(List, 250, 20)
        Assert.Equal(0, List.Items.SelectedIndex)
        ' An item without an image is accepted, and AddRange selects the last item it added.
        List.Items.AddRange({"Black"}.Select(Function(T) New ImageTextItem(Nothing, T)))
        Assert.Same(List.Items.Last, List.Items.SelectedItem)
        Host.Close()
    End Sub

    <Fact> Public Sub BitmapPainterEnlargesByWholePixelsInTheMiddle()
        Dim Painter As New BitmapPainter With {.Size = New Size(200, 100)}
        Dim B As New Bitmap(8, 4)
        Using G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.Blue)
            G.FillRectangle(Brushes.Red, 0, 0, 4, 4)
        End Using
        ' 80 by 80 pixels are left inside the margins: a factor of 20 gives 160 x 80 at (20, 10).
        Painter.Bitmap = B
        Using Picture As Bitmap = Snapshot(Painter)
            ' Red covers x 20 to 99 and blue covers x 100 to 179, so the colour changes between
            ' columns 99 and 100.
            Assert.Equal(Color.Red.ToArgb, Picture.GetPixel(99, 50).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, Picture.GetPixel(100, 50).ToArgb)
            ' (178, 88) lies just inside the picture's lower right corner at (179, 89).
            Assert.Equal(Color.Blue.ToArgb, Picture.GetPixel(178, 88).ToArgb)
            Assert.Equal(Painter.Renderer.ControlBackColor.ToArgb, Picture.GetPixel(15, 50).ToArgb)
        End Using
        ' Without a bitmap only the background is painted, even where the picture was.
        Painter.Bitmap = Nothing
        Using Picture As Bitmap = Snapshot(Painter)
            Assert.Equal(Painter.Renderer.ControlBackColor.ToArgb, Picture.GetPixel(99, 50).ToArgb)
        End Using
    End Sub

    <Fact> Public Sub ColorWheelTakesHueAndStretchFromThePointPressed()
        ' The points used here place the wheel's bitmap at (20, 10), 128 pixels square. Hue is the
        ' x offset over 128 and stretch is the y offset over 64 minus one, so (84, 42) gives 64 /
        ' 128 = 0.5 and 32 / 64 - 1 = -0.5.
        Dim Wheel As New ColorWheelProfessionalTableControl With {.Size = New Size(158, 158)}
        Dim Changes As Integer = 0
        AddHandler Wheel.Changed, Sub() Changes += 1
        Raise(Wheel, "OnMouseDown", Mouse(84, 42, MouseButtons.Left))
        Assert.Equal(0.5, Wheel.Hue)
        Assert.Equal(-0.5D, Wheel.StretchFactor)
        Assert.Equal(1, Changes)
        Raise(Wheel, "OnMouseUp", Mouse(84, 42, MouseButtons.Left))
        ' Beside the bitmap a press does nothing; a drag started on it is clamped to its edges.
        Raise(Wheel, "OnMouseDown", Mouse(5, 5, MouseButtons.Left))
        ' (5, 5) lies outside the bitmap, so Changed is not raised.
        Assert.Equal(1, Changes)
        ' (20, 10) is the bitmap's top left corner, which gives hue 0 and stretch -1 and raises
        ' the second Changed.
        Raise(Wheel, "OnMouseDown", Mouse(20, 10, MouseButtons.Left))
        ' (300, 300) is clamped to the bottom right corner, which gives hue 1 and stretch 1 and
        ' raises the third Changed.
        Raise(Wheel, "OnMouseMove", Mouse(300, 300, MouseButtons.Left))
        Assert.Equal(1.0, Wheel.Hue)
        Assert.Equal(1D, Wheel.StretchFactor)
        Assert.Equal(3, Changes)
    End Sub

    ''' <summary>
    ''' Each call is written into the shared log, so the test sees which of RunFirst, Undo and Redo
    ''' the manager calls, and in which order.
    ''' </summary>
    Private Class LogCommand
        Inherits Command
        Private m_Name As String
        Private m_Log As List(Of String)
        Public Sub New(ByVal Name As String, ByVal Log As List(Of String))
            m_Name = Name
            m_Log = Log
        End Sub
        Public Overrides ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property
        Public Overrides Sub RunFirst()
            m_Log.Add("run " & m_Name)
        End Sub
        Public Overrides Sub Undo()
            m_Log.Add("undo " & m_Name)
        End Sub
        Public Overrides Sub Redo()
            m_Log.Add("redo " & m_Name)
        End Sub
    End Class

    <Fact> Public Sub UndoManagerKeepsItsCapacityAndDropsRedoOnPush()
        Dim Log As New List(Of String)
        ' With a capacity of 2, pushing a third command drops the oldest one, a.
        Dim Manager As New UndoManager(2)
        Dim States As Integer = 0
        AddHandler Manager.StateChanged, Sub(s, e) States += 1
        For Each Name As String In {"a", "b", "c"}
            Manager.Push(New LogCommand(Name, Log))
        Next
        ' Peek returns the command to be undone next, and Current returns the one to be redone
        ' next.
        Assert.Equal("c", Manager.Peek.Name)
        Manager.Undo()
        Manager.Undo()
        Assert.False(Manager.CanUndo)
        ' Only b and c were kept, so two undos empty the undo side.
        Assert.Null(Manager.Peek)
        Assert.Equal("b", Manager.Current.Name)
        ' An Undo with nothing to undo neither logs nor raises StateChanged.
        Manager.Undo()
        Manager.Redo()
        Assert.Equal("c", Manager.Current.Name)
        Assert.Equal("b", Manager.Peek.Name)
        ' Pushing drops the redo side, so c is gone and Current is Nothing.
        Manager.Push(New LogCommand("d", Log))
        Assert.False(Manager.CanRedo)
        Assert.Null(Manager.Current)
        Assert.Equal({"run a", "run b", "run c", "undo c", "undo b", "redo b", "run d"}, Log)
        ' 3 pushes, 2 undos, 1 redo and 1 more push make 7 state changes; the empty Undo adds
        ' none.
        Assert.Equal(7, States)
    End Sub

    <Fact> Public Sub ColourHelpersConvertAndBlend()
        For Each Col As Color In {Color.FromArgb(255, 128, 0), Color.FromArgb(10, 200, 90), Color.FromArgb(70, 70, 240), Color.Gray}
            Assert.Equal(Col.ToArgb, New HSLColor(Col).ToRGB.ToArgb)
        Next
        Dim Gradient As New GradientCollection(Color.Black, Color.FromArgb(200, 200, 200))
        ' The gradient has 20 entries, 0 to 19, ending at the end colour. Entry 1 is 200 × 1 / 19
        ' = 10.5, cut to 10, and index 20 throws.
        Assert.Equal(Color.FromArgb(10, 10, 10).ToArgb, Gradient(1).ToArgb)
        Assert.Equal(Color.FromArgb(200, 200, 200).ToArgb, Gradient(19).ToArgb)
        ' xUnit's Assert.Throws matches the exact type, so an index out of range must raise a
        ' plain Exception.
        Assert.Throws(Of Exception)(Function() Gradient(20))
        ' Each channel is averaged and halves go to the even neighbour: alpha 127.5 becomes 128
        ' and red 10.5 becomes 10.
        Assert.Equal(Color.FromArgb(128, 10, 10, 10), SharedFunctions.MidColor(Color.FromArgb(255, 10, 10, 10), Color.FromArgb(0, 11, 10, 10)))
        ' The 400 by 100 source, scaled to the full width of 200, becomes 50 high and is centred
        ' at (100 - 50) / 2 = 25.
        Assert.Equal(New Rectangle(0, 25, 200, 50), Rect.GetMatchRect(200, 100, 400, 100))
        ' The 41 pixel width comes back as 40, placed at (100 - 40) / 2 = 30 and (50 - 20) / 2 =
        ' 15.
        Assert.Equal(New Rectangle(30, 15, 40, 20), Rect.GetCenterRect(100, 50, 41, 20))
    End Sub
End Class
