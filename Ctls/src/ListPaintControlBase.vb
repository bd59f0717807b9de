' Scrollable, owner-drawn list of fixed 56-pixel rows over an AddRemoveSelectionList model. The
' scroll bar's Value is the pixel offset of the viewport into the whole list. From that offset,
' ReSetVisibleItems derives the rows in view and maintains m_KnownItems, which maps each visible
' model item to a PaintItem that is created on entry and has DisposeBitmap called on exit. Model
' changes, resizes, scrolling and selection changes all lead into that method.
' m_ScrollBarEventsEnabled keeps the Scroll handler out while code sets the scroll bar itself.
' Mouse handlers hit-test only the existing PaintItems, and selection, hover and press states are
' mirrored onto them.
Partial Public MustInherit Class ListPaintControlBase
    Inherits ColorWheelControl

    Private WithEvents m_ScrollBar As GlassScrollBar
    ''' <summary>
    ''' Last settled scroll offset. ChangeHeight restores it after a resize, clamped to the new
    ''' maximum.
    ''' </summary>
    Private m_LastScrolledValue As Int32 = 0
    Private m_ScrollBarEventsEnabled As Boolean = True
    Private WithEvents m_Items As AddRemoveSelectionList(Of PaintableItem)
    Private m_VisibleItems As New List(Of PaintableItem)
    ''' <summary>
    ''' Holds entries only for visible model items. Painting, colour refresh and hit-testing walk
    ''' this map, not m_Items.
    ''' </summary>
    Private m_KnownItems As New Dictionary(Of PaintableItem, PaintItem)
    ''' <summary>
    ''' Viewport height as of the last ChangeHeight, which stays 0 until the first resize. The
    ''' scroll arithmetic works from it.
    ''' </summary>
    Private m_Height As Integer = 0
    Private m_Width As Integer = 0
    Private m_ItemHeight As Integer = 56
    ''' <summary>
    ''' Row width: the control width minus 1, or minus the scroll bar and 2 more pixels when the bar
    ''' shows. It is also the width of the left background band.
    ''' </summary>
    Private m_ItemWidth As Integer = 0
    ''' <summary>
    ''' These hold model items rather than PaintItems, so a state survives its row scrolling away.
    ''' The Set methods flag the matching PaintItem only while one exists.
    ''' </summary>
    Private m_SelectedItem As PaintableItem
    Private m_HooveredItem As PaintableItem
    Private m_MouseDownItem As PaintableItem
    Private WithEvents m_Renderer As ColorWheelToolStripRenderer
    Private m_LeftGradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private m_RightGradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private m_LeftGradientRect As System.Drawing.RectangleF
    Private m_RightGradientRect As System.Drawing.RectangleF

    Public Sub New(ByVal Items As AddRemoveSelectionList(Of PaintableItem))
        MyBase.New()
        m_Items = Items
        m_Renderer = New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)
        m_ScrollBar = New GlassScrollBar
        m_ScrollBar.Renderer = m_Renderer
        m_Renderer.ControlHue = 0.6
        ' A quarter of a row.
        m_ScrollBar.SmallChange = m_ItemHeight \ 4
        Me.Controls.Add(m_ScrollBar)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        ' m_Height is still 0 here, so any non-empty list counts as overflowing and shows the
        ' scroll bar until the first Resize runs ChangeHeight.
        OnItemsChanged()
    End Sub

    Public Overrides Property Renderer() As ColorWheelToolStripRenderer
        Get
            Return m_Renderer
        End Get
        Set(ByVal Value As ColorWheelToolStripRenderer)
            ' Assigning the same renderer again still rebuilds the brushes and item colours;
            ' Nothing is ignored.
            If Value IsNot Nothing Then
                m_Renderer = Value
                GetBackgroundBrushes()
                RefreshItemColors()
                m_ScrollBar.Renderer = Value
                Invalidate()
            End If
        End Set
    End Property

    Public Property Items() As AddRemoveSelectionList(Of PaintableItem)
        Get
            Return m_Items
        End Get
        Set(ByVal Value As AddRemoveSelectionList(Of PaintableItem))
            If m_Items IsNot Value AndAlso Value IsNot Nothing Then
                m_Items = Value
                ' The return to the top happens under the guard; OnItemsChanged then lays out the
                ' new list once.
                m_ScrollBarEventsEnabled = False
                m_LastScrolledValue = 0
                m_ScrollBar.Value = 0
                m_ScrollBarEventsEnabled = True
                OnItemsChanged()
            End If
        End Set
    End Property

    Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
        GetBackgroundBrushes()
        RefreshItemColors()
        Invalidate()
    End Sub

    Private Sub RefreshItemColors()
        For Each PI As PaintableItem In m_KnownItems.Keys
            m_KnownItems(PI).RefreshColors()
        Next
    End Sub

    Private Sub SetSelected(ByVal Item As PaintableItem)
        If m_SelectedItem IsNot Item Then
            If m_SelectedItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_SelectedItem) Then m_KnownItems(m_SelectedItem).Selected = False
            m_SelectedItem = Item
            If m_SelectedItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_SelectedItem) Then m_KnownItems(m_SelectedItem).Selected = True
        End If
    End Sub

    Private Sub SetHoovered(ByVal Item As PaintableItem)
        If m_HooveredItem IsNot Item Then
            If m_HooveredItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_HooveredItem) Then m_KnownItems(m_HooveredItem).Hoovered = False
            m_HooveredItem = Item
            If m_HooveredItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_HooveredItem) Then m_KnownItems(m_HooveredItem).Hoovered = True
        End If
    End Sub

    Private Sub SetMouseDown(ByVal Item As PaintableItem)
        If m_MouseDownItem IsNot Item Then
            If m_MouseDownItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_MouseDownItem) Then m_KnownItems(m_MouseDownItem).MouseDown = False
            m_MouseDownItem = Item
            If m_MouseDownItem IsNot Nothing AndAlso m_KnownItems.ContainsKey(m_MouseDownItem) Then m_KnownItems(m_MouseDownItem).MouseDown = True
        End If
    End Sub

    Private Sub m_Items_Changed() Handles m_Items.Changed
        OnItemsChanged()
    End Sub

    Private Sub OnItemsChanged()
        m_ScrollBarEventsEnabled = False
        ' The scroll range is in pixels: 10 rows give 560, and the bar shows when that exceeds the
        ' viewport height.
        Dim ItemsTotalHeight As Integer = m_Items.Count * m_ItemHeight
        If ItemsTotalHeight > m_Height Then
            m_ScrollBar.Visible = True
            m_ItemWidth = Me.Width - m_ScrollBar.Width - 2
            m_ScrollBar.Maximum = ItemsTotalHeight - 1
            Dim MaxValue As Integer = ItemsTotalHeight - m_Height
            ' The current offset is kept where possible, then moved as little as needed to show
            ' the whole selected row. Example: 10 rows, viewport 200, offset 0, selected index 6.
            ' Its top is 336, and 336 + 56 passes 200, so the offset becomes 392 − 200 = 192,
            ' which is within MaxValue 360.
            Dim Value As Integer = Math.Max(Math.Min(m_ScrollBar.Value, ItemsTotalHeight - Me.Height), 0)
            If m_Items.SelectedItem IsNot Nothing Then
                Dim SelectedIndex As Integer = m_Items.IndexOf(m_Items.SelectedItem)
                Dim SelectedTop As Integer = SelectedIndex * m_ItemHeight
                If SelectedTop < Value Then
                    Value = SelectedTop
                ElseIf SelectedTop + m_ItemHeight > Value + m_Height Then
                    Value = Math.Max((SelectedTop + m_ItemHeight) - m_Height, 0)
                End If
            End If
            m_ScrollBar.Value = Math.Min(Math.Max(Value, 0), MaxValue)
            m_ScrollBar.LargeChange = m_Height
        Else
            m_ScrollBar.Visible = False
            m_ItemWidth = Me.Width - 1
            m_ScrollBar.Value = 0
        End If
        ' Rows are rebuilt before SetSelected, because it can flag only items that already have a
        ' PaintItem.
        ReSetVisibleItems()
        SetSelected(m_Items.SelectedItem)
        m_ScrollBarEventsEnabled = True
        m_LastScrolledValue = m_ScrollBar.Value
        Invalidate()
    End Sub

    Private Sub ReSetVisibleItems()
        Dim NewVisibleItems As List(Of PaintableItem) = GetVisibleItems()
        Dim ItemsChanged As Boolean = False
        ' The map is rebuilt only when the new visible list differs in length or, position by
        ' position, in any item by reference.
        If m_VisibleItems.Count <> NewVisibleItems.Count Then
            ItemsChanged = True
        ElseIf m_VisibleItems.Count > 0 Then
            For Count As Integer = 0 To m_VisibleItems.Count - 1
                If m_VisibleItems(Count) IsNot NewVisibleItems(Count) Then
                    ItemsChanged = True
                    Exit For
                End If
            Next
        End If
        If ItemsChanged = True Then
            m_VisibleItems = NewVisibleItems
            Dim KnownItemsToRemove As New List(Of PaintableItem)
            ' Leaving items are collected first because a Dictionary cannot be modified while its
            ' keys are being enumerated.
            For Each PI As PaintableItem In m_KnownItems.Keys
                If Not m_VisibleItems.Contains(PI) Then KnownItemsToRemove.Add(PI)
            Next
            For Each PI As PaintableItem In m_VisibleItems
                If m_KnownItems.ContainsKey(PI) = False Then
                    ' A new view starts with the model's current selection state.
                    Dim NewItem As PaintItem = PI.CreatePaintItem(m_Items.SelectedItem Is PI)
                    NewItem.Control = Me
                    m_KnownItems.Add(PI, NewItem)
                End If
            Next
            For Each PI As PaintableItem In KnownItemsToRemove
                m_KnownItems(PI).DisposeBitmap()
                m_KnownItems.Remove(PI)
            Next
        End If
        ' Rectangles are recomputed on every call, since scrolling or resizing moves rows without
        ' changing which ones are visible. Top is row index × 56 minus the offset. With offset
        ' 192, the first visible row, index 3, starts at 168 − 192 = −24 and is partly clipped.
        If m_VisibleItems.Count > 0 Then
            Dim FirstItem As PaintableItem = m_VisibleItems(0)
            Dim Top As Integer = m_Items.IndexOf(FirstItem) * m_ItemHeight - m_ScrollBar.Value
            For Count As Integer = 0 To m_VisibleItems.Count - 1
                Dim PI As PaintItem = m_KnownItems(m_VisibleItems(Count))
                PI.Rectangle = New Rectangle(0, Top, m_ItemWidth, m_ItemHeight)
                Top += m_ItemHeight
            Next
        End If
    End Sub

    Private Function GetVisibleItems() As List(Of PaintableItem)
        Dim Result As New List(Of PaintableItem)
        If m_Items.Count > 0 Then
            ' Example: offset 192 and viewport 200 give a first index of 192 \ 56 = 3 and a last
            ' index of 392 \ 56 = 7, capped at the last item. The offset has to stay within the
            ' total height minus the viewport height for FirstIndex to be a valid index.
            Dim FirstIndex As Integer = m_ScrollBar.Value \ m_ItemHeight
            Dim LastIndex As Integer = Math.Min((m_ScrollBar.Value + m_Height) \ m_ItemHeight, m_Items.Count - 1)
            Dim Count As Integer = LastIndex - FirstIndex + 1
            Result.AddRange(m_Items.GetRange(FirstIndex, Count))
        End If
        Return Result
    End Function

    Private Sub m_ScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles m_ScrollBar.Scroll
        ' Ignored while code sets the scroll bar itself; those paths lay out the rows on their
        ' own.
        If m_ScrollBarEventsEnabled = False Then Exit Sub
        ReSetVisibleItems()
        m_LastScrolledValue = m_ScrollBar.Value
        Invalidate()
    End Sub

    Private Sub ListPaintControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim NewMouseDownItem As PaintableItem = Nothing
        For Each PI As PaintableItem In m_KnownItems.Keys
            Dim Rect As Rectangle = m_KnownItems(PI).Rectangle
            If Rect.Contains(e.Location) Then
                NewMouseDownItem = PI
                Exit For
            End If
        Next
        SetMouseDown(NewMouseDownItem)
    End Sub

    Private Sub ListPaintControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        SetHoovered(Nothing)
    End Sub

    Private Sub ListPaintControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Hover is frozen while any button is held, so it stays on the row that was under the
        ' pointer when the press began.
        If e.Button <> Windows.Forms.MouseButtons.None Then Exit Sub
        Dim NewHoovered As PaintableItem = Nothing
        For Each PI As PaintableItem In m_KnownItems.Keys
            Dim Rect As Rectangle = m_KnownItems(PI).Rectangle
            If Rect.Contains(e.Location) Then
                NewHoovered = PI
                Exit For
            End If
        Next
        SetHoovered(NewHoovered)
    End Sub

    Private Sub ListPaintControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        SetMouseDown(Nothing)
        Dim NewSelectedItem As PaintableItem = Nothing
        For Each PI As PaintableItem In m_KnownItems.Keys
            Dim Rect As Rectangle = m_KnownItems(PI).Rectangle
            If Rect.Contains(e.Location) Then
                NewSelectedItem = PI
                Exit For
            End If
        Next
        ' A row is selected only when the release lands on that frozen hover row. Pressing on one
        ' row and releasing on another selects nothing.
        If NewSelectedItem IsNot Nothing AndAlso NewSelectedItem Is m_HooveredItem Then m_Items.SelectedItem = NewSelectedItem
    End Sub

    Private Sub ListPaintControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The bar sits 1 pixel inside the right edge, and ChangeHeight makes it 2 pixels shorter
        ' than the control.
        m_ScrollBar.Location = New Point(Me.Width - m_ScrollBar.Width - 1, 1)
        m_ScrollBarEventsEnabled = False
        ChangeHeight(Me.Height)
        ' Brushes are rebuilt after ChangeHeight because it may have changed m_ItemWidth.
        GetBackgroundBrushes()
        m_ScrollBarEventsEnabled = True
        Invalidate()
    End Sub

    Private Sub ChangeHeight(ByVal NewHeight As Integer)
        ' Runs only on a real size change. Example: 10 rows (560 pixels) at offset 300. Growing
        ' the viewport to 400 clamps the offset to 160, but m_LastScrolledValue stays 300, so
        ' shrinking back to 200 restores 300.
        If m_Height <> NewHeight OrElse m_Width <> Me.Width Then
            m_Height = NewHeight
            m_Width = Me.Width
            m_ScrollBar.Height = m_Height - 2
            Dim ItemsTotalHeight As Integer = m_Items.Count * m_ItemHeight
            If ItemsTotalHeight > m_Height Then
                m_ScrollBar.Visible = True
                m_ItemWidth = Me.Width - m_ScrollBar.Width - 2
                m_ScrollBar.Maximum = ItemsTotalHeight - 1
                m_ScrollBar.LargeChange = m_Height
                Dim MaxValue As Integer = ItemsTotalHeight - m_Height
                m_ScrollBar.Value = Math.Min(m_LastScrolledValue, MaxValue)
            Else
                m_ScrollBar.Visible = False
                m_ItemWidth = Me.Width - 1
                m_ScrollBar.Value = 0
            End If
            ReSetVisibleItems()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim G As Graphics = e.Graphics
        G.Clear(m_Renderer.ControlBackColor)
        G.FillRectangle(m_LeftGradientBrush, m_LeftGradientRect)
        G.FillRectangle(m_RightGradientBrush, m_RightGradientRect)
        G.DrawLine(m_Renderer.ToolStripBorderPen, Me.Width - 1, 0, Me.Width - 1, Me.Height)
        ' Rows paint in map order over the background. The bottom border is drawn afterwards so a
        ' partly scrolled row cannot cover it.
        For Each PI As PaintableItem In m_KnownItems.Keys
            m_KnownItems(PI).OnPaint(e)
        Next
        G.DrawLine(m_Renderer.MenuBorderPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If m_ScrollBar.Visible = True Then
            ' Delta is applied as pixels with its sign reversed, so one standard notch of 120
            ' moves 120 pixels. The upper bound, Maximum + 1 − Height, is the total height minus
            ' the control height. The guard stays on here, so any Scroll event raised for this
            ' change runs m_ScrollBar_Scroll.
            Dim NewValue As Integer = Math.Max(m_ScrollBar.Minimum, Math.Min(m_ScrollBar.Maximum + 1 - Me.Height, m_ScrollBar.Value - e.Delta))
            m_ScrollBar.Value = NewValue
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Down Then
            If m_Items.SelectedIndex < m_Items.Count - 1 Then
                m_Items.SelectedIndex += 1
            End If
        ElseIf e.KeyCode = Keys.Up Then
            If m_Items.SelectedIndex > 0 Then
                m_Items.SelectedIndex -= 1
            End If
        End If
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Claiming the arrow keys stops WinForms from using them for focus navigation, so they
        ' reach OnKeyDown.
        If keyData = Windows.Forms.Keys.Down OrElse keyData = Windows.Forms.Keys.Up Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    Private Sub m_Items_SelectedItemChanged() Handles m_Items.SelectedItemChanged
        If m_Items.SelectedItem IsNot Nothing Then
            EnsureVisible(m_Items.SelectedItem)
            ' Recorded so that a later resize keeps the selected row's position rather than an
            ' older offset.
            m_LastScrolledValue = m_ScrollBar.Value
        End If
        SetSelected(m_Items.SelectedItem)
    End Sub

    Private Sub EnsureVisible(ByVal Item As PaintableItem)
        If m_ScrollBar.Visible Then
            Dim newValue As Integer = m_ScrollBar.Value
            Dim top As Integer = m_Items.IndexOf(Item) * m_ItemHeight
            ' Scrolls as little as possible: up to the row's top, or down until the row's bottom
            ' meets the viewport's bottom. Example: index 6, offset 0, viewport 200 gives 336 + 56
            ' > 200, so the offset becomes 392 − 200 = 192.
            If m_ScrollBar.Value > top Then
                newValue = top
            ElseIf m_ScrollBar.Value + m_Height < top + m_ItemHeight Then
                newValue = (top + m_ItemHeight - m_Height)
            End If
            If newValue <> m_ScrollBar.Value Then
                ' Under the guard, so the rows are laid out once here and not again by the Scroll
                ' handler.
                m_ScrollBarEventsEnabled = False
                m_ScrollBar.Value = newValue
                ReSetVisibleItems()
                Invalidate()
                m_ScrollBarEventsEnabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The row band (m_ItemWidth wide) fades from the renderer's ToolStripGradientBegin to its
    ''' middle colour, the strip beside it from the middle colour to ToolStripGradientEnd. The
    ''' brushes are at least 1 pixel wide, so an empty control still gets valid brushes.
    ''' </summary>
    Private Sub GetBackgroundBrushes()
        Dim BandWidth As Integer = Math.Max(m_ItemWidth, 0)
        m_LeftGradientRect = New RectangleF(0, 0, BandWidth, Me.Height)
        m_RightGradientRect = New RectangleF(BandWidth, 0, Math.Max(Me.Width - BandWidth, 0), Me.Height)
        ' The brush rectangles are 1 pixel tall because a horizontal gradient varies only along x.
        ' The right brush starts at BandWidth so its colours line up with its strip.
        m_LeftGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New RectangleF(0, 0, Math.Max(BandWidth, 1), 1), m_Renderer.ColorTable.ToolStripGradientBegin, m_Renderer.ColorTable.ToolStripGradientMiddle, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
        m_RightGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New RectangleF(BandWidth, 0, Math.Max(m_RightGradientRect.Width, 1), 1), m_Renderer.ColorTable.ToolStripGradientMiddle, m_Renderer.ColorTable.ToolStripGradientEnd, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
    End Sub

    Private Sub m_ScrollBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ScrollBar.VisibleChanged
        If m_ScrollBar.Visible Then
            ' Keeps the row width and background bands in step with the scroll bar, whichever code
            ' path toggles it.
            m_ItemWidth = Me.Width - m_ScrollBar.Width - 2
        Else
            m_ItemWidth = Me.Width - 1
        End If
        GetBackgroundBrushes()
    End Sub
End Class
