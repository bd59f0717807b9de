' Draws a scrollable vertical list of IconImage rows, 56 pixels each, with a GlassScrollBar on the
' right that is shown only when the rows overflow the height. Only rows inside the scrolled view
' get a PaintItem in m_KnownItems. ReSetVisibleItems rebuilds that set and its rectangles after
' scrolling, resizing or list changes, and OnPaint and the mouse hit tests use only that set.
' Selection is held by the IconImageList: clicks and the Up and Down keys set it there, and its
' SelectedItemChanged handler scrolls the row into view and flags its PaintItem.
' m_ScrollBarEventsEnabled is cleared around programmatic scroll changes so that the Scroll
' handler ignores them.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Ctls
Imports System.Drawing.Imaging

Partial Public Class IconListControl
    Inherits Ctls.ColorWheelControl

    Private WithEvents m_ScrollBar As GlassScrollBar
    ''' <summary>
    ''' Last scroll position reached by the user or by selection; ChangeHeight restores it, clamped,
    ''' after a resize.
    ''' </summary>
    Private m_LastScrolledValue As Integer = 0
    ''' <summary>
    ''' While False, m_ScrollBar_Scroll returns at once.
    ''' </summary>
    Private m_ScrollBarEventsEnabled As Boolean = True

    Private WithEvents m_Items As IconImageList
    ''' <summary>
    ''' Rows that intersect the view, in list order; the first entry's list index fixes the pixel
    ''' offset of every row.
    ''' </summary>
    Private m_VisibleItems As New List(Of IconImage)
    ''' <summary>
    ''' Holds a PaintItem only for rows currently in view. Rows leaving the view have their bitmap
    ''' disposed and are removed, so painting and hit testing never see off-screen rows.
    ''' </summary>
    Private m_KnownItems As New Dictionary(Of IconImage, Ctls.PaintItem)
    ''' <summary>
    ''' Size last handled by ChangeHeight; it stays 0 until the first Resize.
    ''' </summary>
    Private m_Height As Integer = 0
    Private m_Width As Integer = 0
    ''' <summary>
    ''' Row height in pixels; the constructor also derives SmallChange from it.
    ''' </summary>
    Private m_ItemHeight As Integer = 56
    ''' <summary>
    ''' Row width: the control width minus the scroll bar width minus 2 while the bar shows,
    ''' otherwise the width minus 1, which keeps the right border line clear.
    ''' </summary>
    Private m_ItemWidth As Integer = 0
    ''' <summary>
    ''' Selected, hovered and pressed rows; each is mirrored to the matching flag of its PaintItem
    ''' when it has one.
    ''' </summary>
    Private m_SelectedItem As IconImage
    Private m_HooveredItem As IconImage
    Private m_MouseDownItem As IconImage

    Private WithEvents m_Renderer As ColorWheelToolStripRenderer
    Private m_LeftGradientBrush As LinearGradientBrush
    Private m_RightGradientBrush As LinearGradientBrush
    Private m_LeftGradientRect As RectangleF
    Private m_RightGradientRect As RectangleF


    Public Sub New()
        MyBase.New()
        m_Items = New IconImageList
        m_Renderer = New ColorWheelToolStripRenderer(New ColorWheelProfessionalTable)


        Me.m_ScrollBar = New GlassScrollBar
        m_ScrollBar.Renderer = m_Renderer
        m_Renderer.ControlHue = 0.4

        ' 56 \ 4 gives 14 pixels per small scroll step.
        Me.m_ScrollBar.SmallChange = m_ItemHeight \ 4
        Me.Controls.Add(Me.m_ScrollBar)
        ' OnPaint clears and draws the whole surface itself, so background erasing is left off and
        ' drawing goes through a back buffer.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)


        ' Runs once with m_Height still 0, so any non-empty list shows the scroll bar until the
        ' first Resize sets the real height.
        OnItemsChanged()
    End Sub

    Public Overrides Property Renderer() As ColorWheelToolStripRenderer
        Get
            Return m_Renderer
        End Get
        Set(ByVal value As ColorWheelToolStripRenderer)
            ' Nothing is ignored; otherwise brushes and row colours are rebuilt from the new
            ' colour table before the repaint.
            If value Is Nothing = False Then
                m_Renderer = value
                Me.GetBackgroundBrushes()
                Me.RefreshItemColors()
                m_ScrollBar.Renderer = value

                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property Items() As IconImageList
        Get
            Return m_Items
        End Get
        Set(ByVal value As IconImageList)
            ' Assigning the same list or Nothing does nothing.
            If m_Items Is value OrElse value Is Nothing Then Exit Property

            m_Items = value
            ' The scroll position is reset to the top with events off, then OnItemsChanged sizes
            ' the bar for the new list.
            Me.m_ScrollBarEventsEnabled = False
            Me.m_LastScrolledValue = 0
            Me.m_ScrollBar.Value = 0
            Me.m_ScrollBarEventsEnabled = True
            OnItemsChanged()
        End Set
    End Property

    Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
        Me.GetBackgroundBrushes()
        Me.RefreshItemColors()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Only PaintItems of rows in view are refreshed; rows that come into view later get new
    ''' PaintItems.
    ''' </summary>
    Private Sub RefreshItemColors()
        For Each Item In m_KnownItems.Keys
            m_KnownItems(Item).RefreshColors()
        Next
    End Sub

    ''' <summary>
    ''' If the new or old row has no PaintItem because it is off-screen, only the field changes.
    ''' ReSetVisibleItems passes the selected state when it later creates the PaintItem.
    ''' </summary>
    Private Sub SetSelected(ByVal Item As IconImage)
        If m_SelectedItem Is Item Then Exit Sub

        If Not m_SelectedItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_SelectedItem) Then m_KnownItems(m_SelectedItem).Selected = False
        End If


        m_SelectedItem = Item
        If Not m_SelectedItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_SelectedItem) Then m_KnownItems(m_SelectedItem).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as SetSelected, but a PaintItem created later starts without the hover flag.
    ''' </summary>
    Private Sub SetHoovered(ByVal Item As IconImage)
        If m_HooveredItem Is Item Then Exit Sub

        If Not m_HooveredItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_HooveredItem) Then m_KnownItems(m_HooveredItem).Hoovered = False
        End If


        m_HooveredItem = Item
        If Not m_HooveredItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_HooveredItem) Then m_KnownItems(m_HooveredItem).Hoovered = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the pressed row.
    ''' </summary>
    Private Sub SetMouseDown(ByVal Item As IconImage)
        If m_MouseDownItem Is Item Then Exit Sub

        If Not m_MouseDownItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_MouseDownItem) Then m_KnownItems(m_MouseDownItem).MouseDown = False
        End If


        m_MouseDownItem = Item
        If Not m_MouseDownItem Is Nothing Then
            If m_KnownItems.ContainsKey(m_MouseDownItem) Then m_KnownItems(m_MouseDownItem).MouseDown = True
        End If
    End Sub

    Private Sub m_Items_Changed() Handles m_Items.Changed
        Me.OnItemsChanged()
    End Sub
    ''' <summary>
    ''' Recomputes scroll bar visibility, range, row width and position for the current list,
    ''' keeping the selected row in view, then rebuilds the visible rows.
    ''' </summary>
    Private Sub OnItemsChanged()
        Me.m_ScrollBarEventsEnabled = False

        ' For example, 10 items in a 200-pixel view: ItemsTotalHeight is 560 and MaxValue is 360.
        Dim ItemsTotalHeight As Integer = m_Items.Count * m_ItemHeight
        If ItemsTotalHeight > m_Height Then
            Me.m_ScrollBar.Visible = True
            Me.m_ItemWidth = Me.Width - Me.m_ScrollBar.Width - 2
            Me.m_ScrollBar.Maximum = ItemsTotalHeight - 1
            ' Largest scroll value that still fills the view with rows.
            Dim MaxValue = ItemsTotalHeight - m_Height
            ' Starts from the current position, kept between 0 and the total height minus the
            ' control height.
            Dim Value As Integer = Math.Max(Math.Min(m_ScrollBar.Value, ItemsTotalHeight - Me.Height), 0)
            If m_Items.SelectedItem Is Nothing = False Then
                Dim SelectedIndex = m_Items.IndexOf(m_Items.SelectedItem)
                Dim SelectedTop = SelectedIndex * m_ItemHeight
                ' A selected row above the view is aligned to the top. One below it is aligned to
                ' the bottom. For example, index 7 gives SelectedTop 392 and Value 392 + 56 - 200 =
                ' 248.
                If SelectedTop < Value Then
                    Value = SelectedTop
                ElseIf SelectedTop + m_ItemHeight > Value + m_Height Then
                    Value = Math.Max(SelectedTop + m_ItemHeight - m_Height, 0)
                End If
            End If
            ' Final clamp into 0..MaxValue after the selection adjustment.
            Me.m_ScrollBar.Value = Math.Min(Math.Max(Value, 0), MaxValue)
            Me.m_ScrollBar.LargeChange = m_Height
        Else
            ' All rows fit, so the view is pinned to the top.
            Me.m_ScrollBar.Visible = False
            Me.m_ItemWidth = Me.Width - 1
            Me.m_ScrollBar.Value = 0
        End If

        ' Rows are rebuilt first, so a newly visible selected row already has its PaintItem when
        ' SetSelected sets the flag.
        ReSetVisibleItems()
        SetSelected(m_Items.SelectedItem)

        Me.m_ScrollBarEventsEnabled = True
        ' Recorded as the position a later resize returns to.
        Me.m_LastScrolledValue = Me.m_ScrollBar.Value
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Compares the new visible rows with the old ones by reference and position, and rebuilds
    ''' PaintItems only when the set differs.
    ''' </summary>
    Private Sub ReSetVisibleItems()
        Dim NewVisibleItems = GetVisibleItems()
        Dim ItemsChanged = False
        If Me.m_VisibleItems.Count <> NewVisibleItems.Count Then
            ItemsChanged = True
        ElseIf Me.m_VisibleItems.Count > 0 Then
            For i = 0 To Me.m_VisibleItems.Count - 1
                If Not (Me.m_VisibleItems(i) Is NewVisibleItems(i)) Then
                    ItemsChanged = True
                    Exit For
                End If
            Next
        End If
        If ItemsChanged Then
            Me.m_VisibleItems = NewVisibleItems

            ' Removals are collected first because changing the dictionary while enumerating its
            ' Keys throws.
            Dim KnownItemsToRemove As New List(Of IconImage)
            For Each Item In Me.m_KnownItems.Keys
                If Not Me.m_VisibleItems.Contains(Item) Then KnownItemsToRemove.Add(Item)
            Next
            For Each Item In Me.m_VisibleItems
                If Not Me.m_KnownItems.ContainsKey(Item) Then
                    ' A new PaintItem starts selected when its row is the list's selected item.
                    Dim NewItem = Item.CreatePaintItem(m_Items.SelectedItem Is Item)
                    NewItem.Control = Me
                    Me.m_KnownItems.Add(Item, NewItem)
                End If
            Next

            For Each Item In KnownItemsToRemove
                ' The bitmap is disposed before the PaintItem is dropped.
                Me.m_KnownItems(Item).DisposeBitmap()
                Me.m_KnownItems.Remove(Item)
            Next
        End If

        ' Rectangles are laid out again even when the row set is unchanged, because a scroll of
        ' less than one row still moves every row.
        If Me.m_VisibleItems.Count > 0 Then
            Dim FirstItem = Me.m_VisibleItems(0)
            ' For example, index 3 at scroll value 150 gives RowTop 18, so the top row may be partly
            ' hidden.
            Dim RowTop = m_Items.IndexOf(FirstItem) * m_ItemHeight - Me.m_ScrollBar.Value
            For i = 0 To Me.m_VisibleItems.Count - 1
                m_KnownItems(Me.m_VisibleItems(i)).Rectangle = New Rectangle(0, RowTop, m_ItemWidth, m_ItemHeight)
                RowTop += m_ItemHeight
            Next
        End If
    End Sub
    ''' <summary>
    ''' For example, scroll value 150 and height 200 give FirstIndex 150 \ 56 = 2 and LastIndex 350
    ''' \ 56 = 6, so rows 2 to 6 (pixels 112 to 392) cover the view from 150 to 350. LastIndex is
    ''' capped at the last row.
    ''' </summary>
    Private Function GetVisibleItems() As List(Of IconImage)
        Dim result As New List(Of IconImage)
        If m_Items.Count > 0 Then
            Dim FirstIndex = Me.m_ScrollBar.Value \ Me.m_ItemHeight
            Dim LastIndex = Math.Min((Me.m_ScrollBar.Value + Me.m_Height) \ Me.m_ItemHeight, m_Items.Count - 1)
            Dim Count = LastIndex - FirstIndex + 1
            result.AddRange(m_Items.GetRange(FirstIndex, Count))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only scrolls made while events are enabled rebuild rows and update m_LastScrolledValue here.
    ''' </summary>
    Private Sub m_ScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles m_ScrollBar.Scroll
        If Me.m_ScrollBarEventsEnabled = False Then Exit Sub
        ReSetVisibleItems()
        Me.m_LastScrolledValue = Me.m_ScrollBar.Value
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Hit testing checks only rows in view, and the first rectangle containing the point wins; a
    ''' press on empty space clears the pressed row.
    ''' </summary>
    Private Sub IconListControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim NewMouseDownItem As IconImage = Nothing
        For Each Item In m_KnownItems.Keys
            If m_KnownItems(Item).Rectangle.Contains(e.Location) Then
                NewMouseDownItem = Item
                Exit For
            End If
        Next
        SetMouseDown(NewMouseDownItem)
    End Sub

    Private Sub IconListControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        SetHoovered(Nothing)
    End Sub

    Private Sub IconListControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Hover is frozen while a button is held, so it keeps naming the row the press started on;
        ' MouseUp depends on this.
        If e.Button <> Windows.Forms.MouseButtons.None Then Exit Sub

        Dim NewHoovered As IconImage = Nothing
        For Each Item In m_KnownItems.Keys
            If m_KnownItems(Item).Rectangle.Contains(e.Location) Then
                NewHoovered = Item
                Exit For
            End If
        Next
        SetHoovered(NewHoovered)
    End Sub

    Private Sub IconListControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        SetMouseDown(Nothing)

        Dim NewSelectedItem As IconImage = Nothing
        For Each Item In m_KnownItems.Keys
            If m_KnownItems(Item).Rectangle.Contains(e.Location) Then
                NewSelectedItem = Item
                Exit For
            End If
        Next
        ' Selects only when the release lands on a row that is also the hovered row. A press on
        ' row 2 that is dragged to row 4 and released there leaves hover on row 2, so nothing is
        ' selected.
        If Not (NewSelectedItem Is Nothing OrElse Not NewSelectedItem Is m_HooveredItem) Then m_Items.SelectedItem = NewSelectedItem
    End Sub

    ''' <summary>
    ''' The scroll bar is kept 1 pixel in from the right and top edges, and scroll events are off
    ''' while ChangeHeight adjusts its value.
    ''' </summary>
    Private Sub IconListControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.m_ScrollBar.Location = New Point(Me.Width - Me.m_ScrollBar.Width - 1, 1)
        Me.m_ScrollBarEventsEnabled = False
        ChangeHeight(Me.Height)
        GetBackgroundBrushes()
        Me.m_ScrollBarEventsEnabled = True
        Me.Invalidate()
    End Sub

    Private Sub ChangeHeight(ByVal NewHeight As Integer)
        ' Returns here only when neither the height nor the width changed.
        If m_Height = NewHeight AndAlso m_Width = Me.Width Then Exit Sub

        m_Height = NewHeight
        m_Width = Me.Width
        ' Leaves a 1-pixel margin above and below the bar.
        Me.m_ScrollBar.Height = m_Height - 2

        Dim ItemsTotalHeight As Integer = m_Items.Count * m_ItemHeight
        If ItemsTotalHeight > m_Height Then
            Me.m_ScrollBar.Visible = True
            Me.m_ItemWidth = Me.Width - Me.m_ScrollBar.Width - 2
            Me.m_ScrollBar.Maximum = ItemsTotalHeight - 1
            Me.m_ScrollBar.LargeChange = m_Height
            Dim MaxValue = ItemsTotalHeight - m_Height
            ' m_LastScrolledValue is not updated here. If it is 300 and a taller view caps the
            ' value at 200, shrinking back restores 300.
            Me.m_ScrollBar.Value = Math.Min(Me.m_LastScrolledValue, MaxValue)
        Else
            Me.m_ScrollBar.Visible = False
            Me.m_ItemWidth = Me.Width - 1
            Me.m_ScrollBar.Value = 0
        End If
        ReSetVisibleItems()
    End Sub

    ''' <summary>
    ''' Drawing order: background, the two gradients, the right border line, the rows, then the
    ''' bottom border last so that no row covers it.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g = e.Graphics
        g.Clear(m_Renderer.ControlBackColor)

        g.FillRectangle(m_LeftGradientBrush, m_LeftGradientRect)
        g.FillRectangle(m_RightGradientBrush, m_RightGradientRect)

        g.DrawLine(m_Renderer.ToolStripBorderPen, Me.Width - 1, 0, Me.Width - 1, Me.Height)

        For Each Item In m_KnownItems.Keys
            m_KnownItems(Item).OnPaint(e)
        Next

        g.DrawLine(m_Renderer.MenuBorderPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Me.m_ScrollBar.Visible Then
            ' Scrolls by the wheel delta in pixels, up for positive deltas, clamped between
            ' Minimum and the total row height minus the control height.
            Dim NewValue = Math.Max(Me.m_ScrollBar.Minimum, Math.Min(Me.m_ScrollBar.Maximum + 1 - Me.Height, Me.m_ScrollBar.Value - e.Delta))
            Me.m_ScrollBar.Value = NewValue
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection one row within the list bounds; the view reacts only through the list's
    ''' SelectedItemChanged handler.
    ''' </summary>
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

    ''' <summary>
    ''' Up and Down are reported as input keys so that they reach OnKeyDown instead of moving focus.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Down, Keys.Up
                Return True
            Case Else
                Return MyBase.IsInputKey(keyData)
        End Select
    End Function

    ''' <summary>
    ''' Scrolls before flagging, so that EnsureVisible's rebuild gives the row a PaintItem. The new
    ''' position is stored so that a resize keeps the row where it is.
    ''' </summary>
    Private Sub m_Items_SelectedItemChanged() Handles m_Items.SelectedItemChanged
        If Not m_Items.SelectedItem Is Nothing Then
            EnsureVisible(m_Items.SelectedItem)
            m_LastScrolledValue = m_ScrollBar.Value
        End If
        SetSelected(m_Items.SelectedItem)
    End Sub

    ''' <summary>
    ''' Does nothing when all rows fit. For example, height 200, value 0 and index 5 give RowTop
    ''' 280; since 200 &lt; 336, the new value is 136, which aligns the row to the bottom.
    ''' </summary>
    Private Sub EnsureVisible(ByVal Item As IconImage)
        If Me.m_ScrollBar.Visible = False Then Exit Sub
        Dim NewValue = Me.m_ScrollBar.Value
        Dim RowTop = m_Items.IndexOf(Item) * m_ItemHeight
        If Me.m_ScrollBar.Value > RowTop Then
            NewValue = RowTop
        ElseIf Me.m_ScrollBar.Value + m_Height < RowTop + m_ItemHeight Then
            NewValue = RowTop + m_ItemHeight - m_Height
        End If
        ' Rows are rebuilt and repainted only when the position actually changes, with scroll
        ' events off during the update.
        If NewValue <> Me.m_ScrollBar.Value Then
            Me.m_ScrollBarEventsEnabled = False
            Me.m_ScrollBar.Value = NewValue
            ReSetVisibleItems()
            Me.Invalidate()
            Me.m_ScrollBarEventsEnabled = True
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
        ' The right strip covers the rest of the width, including the area behind the scroll bar.
        m_RightGradientRect = New RectangleF(BandWidth, 0, Math.Max(Me.Width - BandWidth, 0), Me.Height)
        m_LeftGradientBrush = New LinearGradientBrush(New RectangleF(0, 0, Math.Max(BandWidth, 1), 1), m_Renderer.ColorTable.ToolStripGradientBegin, m_Renderer.ColorTable.ToolStripGradientMiddle, LinearGradientMode.Horizontal)
        m_RightGradientBrush = New LinearGradientBrush(New RectangleF(BandWidth, 0, Math.Max(m_RightGradientRect.Width, 1), 1), m_Renderer.ColorTable.ToolStripGradientMiddle, m_Renderer.ColorTable.ToolStripGradientEnd, LinearGradientMode.Horizontal)
    End Sub

    ''' <summary>
    ''' Showing or hiding the bar changes the row width, which moves the split between the two
    ''' gradients, so the brushes are rebuilt.
    ''' </summary>
    Private Sub m_ScrollBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ScrollBar.VisibleChanged
        If m_ScrollBar.Visible Then
            m_ItemWidth = Me.Width - Me.m_ScrollBar.Width - 2
        Else
            m_ItemWidth = Me.Width - 1
        End If
        GetBackgroundBrushes()
    End Sub

End Class
