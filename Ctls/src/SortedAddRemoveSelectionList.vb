' Keeps the selection list ordered by a comparer given at construction, and sorts again after
' every addition. Insert and InsertRange ignore their index and add items in sorted position
' instead. Removal selects the item before the removed one in sorted order. Each change ends with
' OnChanged, since only the base class can raise Changed.
Option Strict On
Option Explicit On
Imports System.Collections.Generic

Public MustInherit Class SortedAddRemoveSelectionList(Of T)
  Inherits AddRemoveSelectionList(Of T)

  Dim m_Comparer As IComparer(Of T)
  Public Sub New(ByVal Comparer As IComparer(Of T))
    m_Comparer = Comparer
  End Sub

  Public Shadows Sub Add(ByVal item As T)
    ' The base Add already raises Changed once, before sorting, and OnChanged below raises it
    ' again once the list is sorted.
    MyBase.Add(item)
    m_SelectedItem = item
    Sort(m_Comparer)
    OnChanged()
  End Sub

  Public Overloads Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of T))
    Dim NewItems As New List(Of T)
    NewItems.AddRange(collection)
    ' Sorting the new items first makes the smallest of them the selected one, so with an
    ' alphabetical comparer, adding {c, a} selects a.
    NewItems.Sort(m_Comparer)
    MyBase.AddRange(NewItems)
    Sort(m_Comparer)
    If NewItems.Count > 0 Then
      m_SelectedItem = NewItems(0)
      OnChanged()
    End If
  End Sub

  Public Shadows Sub Clear()
    MyBase.Clear()
    m_SelectedItem = Nothing
    OnChanged()
  End Sub

  Public Shadows Sub Insert(ByVal index As Integer, ByVal item As T)
    Add(item)
  End Sub

  Public Shadows Sub InsertRange(ByVal index As Integer, ByVal collection As System.Collections.Generic.IEnumerable(Of T))
    AddRange(collection)
  End Sub

  Public Shadows Function Remove(ByVal item As T) As Boolean
    Dim Ind As Integer = IndexOf(item)
    If Ind > -1 Then
      Dim E As Boolean = MyBase.Remove(item)
      If Ind > 0 Then
        m_SelectedItem = Me(Ind - 1)
      ElseIf Count > 0 Then
        m_SelectedItem = Me(0)
      Else
        m_SelectedItem = Nothing
      End If
      OnChanged()
      Return E
    End If
  End Function

  Public Shadows Sub RemoveAt(ByVal index As Integer)
    MyBase.RemoveAt(index)
    If index > 0 Then
      m_SelectedItem = Me(index - 1)
    ElseIf Count > 0 Then
      m_SelectedItem = Me(0)
    Else
      m_SelectedItem = Nothing
    End If
    OnChanged()
  End Sub

End Class
