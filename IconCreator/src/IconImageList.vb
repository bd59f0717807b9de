' Keeps icon images in a list that is re-sorted in IconImageFormat order after every addition, and
' tracks one selected item. Add, AddRange, Remove, RemoveAt and Clear raise Changed and move the
' selection themselves. Only the SelectedItem and SelectedIndex setters raise SelectedItemChanged.
' These members are Overloads, so calls made through a List(Of IconImage) reference reach the base
' methods and skip the sorting, selection and events.
Imports System.Collections.Generic

Public Class IconImageList
    Inherits List(Of IconImage)
    Public Event Changed()
    Public Event SelectedItemChanged()

    Private m_SelectedItem As IconImage = Nothing
    Private m_Comparer As New IconImageComparer

    Public Overloads Sub Add(ByVal item As IconImage)
        MyBase.Add(item)
        m_SelectedItem = item
        ' The selection is set before sorting, so it follows the item to wherever it lands.
        MyBase.Sort(m_Comparer)
        RaiseEvent Changed()
    End Sub


    Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of IconImage))
        Dim NewItems As New List(Of IconImage)
        NewItems.AddRange(collection)
        ' Sorting the new items first makes the selected item the first of them in sort order, not
        ' in input order.
        NewItems.Sort(m_Comparer)
        MyBase.AddRange(NewItems)
        MyBase.Sort(m_Comparer)
        If NewItems.Count > 0 Then
            m_SelectedItem = NewItems.Item(0)
            RaiseEvent Changed()
        End If
    End Sub

    Public Overloads Sub Clear()
        MyBase.Clear()
        m_SelectedItem = Nothing
        RaiseEvent Changed()
    End Sub

    ''' <summary>
    ''' The index is ignored because the sort decides the position.
    ''' </summary>
    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As IconImage)
        Add(item)
    End Sub

    Public Overloads Sub InsertRange(ByVal index As Integer, ByVal collection As IEnumerable(Of IconImage))
        AddRange(collection)
    End Sub

    Public Overloads Function Remove(ByVal item As IconImage) As Boolean
        Dim Index As Integer = IndexOf(item)
        If Index > -1 Then
            Remove = MyBase.Remove(item)
            ' Selects the neighbour before the removed position, or the new first item when the
            ' first item was removed.
            If Index > 0 Then
                m_SelectedItem = Me.Item(Index - 1)
            ElseIf Count > 0 Then
                m_SelectedItem = Me.Item(0)
            Else
                m_SelectedItem = Nothing
            End If
            RaiseEvent Changed()
        Else
            Return False
        End If
    End Function

    Public Overloads Sub RemoveAt(ByVal index As Integer)
        MyBase.RemoveAt(index)
        If index > 0 Then
            m_SelectedItem = Item(index - 1)
        ElseIf Count > 0 Then
            m_SelectedItem = Item(0)
        Else
            m_SelectedItem = Nothing
        End If
        RaiseEvent Changed()
    End Sub

    Public Property SelectedItem() As IconImage
        Get
            Return m_SelectedItem
        End Get
        Set(ByVal value As IconImage)
            ' Values not in the list are ignored, and setting the current item again raises no
            ' event.
            If m_SelectedItem Is value Then Exit Property
            If value Is Nothing OrElse Contains(value) Then
                m_SelectedItem = value
                RaiseEvent SelectedItemChanged()
            End If
        End Set
    End Property


    Public Property SelectedIndex() As Integer
        Get
            Return If(m_SelectedItem Is Nothing, -1, IndexOf(m_SelectedItem))
        End Get
        Set(ByVal value As Integer)
            Dim Item As IconImage = Nothing
            ' An out-of-range index, including -1, clears the selection.
            If value > -1 AndAlso value < Count Then Item = Me.Item(value)
            SelectedItem = Item
        End Set
    End Property

    Friend Class IconImageComparer
        Implements IComparer(Of IconImage)

        Public Function Compare(ByVal x As IconImage, ByVal y As IconImage) As Integer Implements IComparer(Of IconImage).Compare
            Return x.CompareTo(y)
        End Function

    End Class

End Class
