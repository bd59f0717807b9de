' Keeps a list with one tracked selected item and raises events on changes. Add and Insert select
' the new item, and the range versions select the first new item. Remove and RemoveAt select the
' item before the removed position, or the new first item. Clear selects nothing. These methods
' set m_SelectedItem directly and raise only Changed, while SelectedItemChanged comes only from
' the SelectedItem and SelectedIndex setters.
Option Strict On
Option Explicit On

Imports System.Collections.Generic

Public MustInherit Class AddRemoveSelectionList(Of T)
  Inherits List(Of T)


  Public Event Changed()

  Public Event SelectedItemChanged()

  ''' <summary>
  ''' Friend so derived lists can move the selection without raising SelectedItemChanged.
  ''' </summary>
  Friend m_SelectedItem As T = Nothing
  Public MustOverride Function IsSame(ByVal Value1 As T, ByVal Value2 As T) As Boolean

  Public Property SelectedItem() As T
    Get
      Return m_SelectedItem
    End Get
    Set(ByVal value As T)
      If IsSame(value, m_SelectedItem) Then Exit Property
      ' Nothing passes this check and clears the selection, but a non-null item that is not in the
      ' list is ignored.
      If (CObj(value) IsNot Nothing) AndAlso (Not Contains(value)) Then Exit Property
      m_SelectedItem = value
      RaiseEvent SelectedItemChanged()
    End Set
  End Property

  Public Property SelectedIndex() As Integer
    Get
      If CObj(m_SelectedItem) Is Nothing Then Return -1
      Return IndexOf(m_SelectedItem)
    End Get
    Set(ByVal value As Integer)
      Dim E As T = Nothing
      ' An out-of-range index, such as 5 on a list of three items, yields Nothing and so clears
      ' the selection.
      If (value > -1) AndAlso (value < Count) Then
        E = Me(value)
      End If
      SelectedItem = E
    End Set
  End Property

  Public Sub Add(ByVal item As T)
    MyBase.Add(item)
    m_SelectedItem = item
    RaiseEvent Changed()
  End Sub

  Public Sub AddRange(ByVal collection As System.Collections.Generic.IEnumerable(Of T))
    Dim NewItems As New List(Of T)
    NewItems.AddRange(collection)
    MyBase.AddRange(NewItems)
    If NewItems.Count > 0 Then
      m_SelectedItem = NewItems(0)
      RaiseEvent Changed()
    End If
  End Sub

  Public Sub Clear()
    MyBase.Clear()
    m_SelectedItem = Nothing
    RaiseEvent Changed()
  End Sub

  Public Sub Insert(ByVal index As Integer, ByVal item As T)
    MyBase.Insert(index, item)
    m_SelectedItem = item
    RaiseEvent Changed()
  End Sub

  Public Sub InsertRange(ByVal index As Integer, ByVal collection As System.Collections.Generic.IEnumerable(Of T))
    Dim NewItems As New List(Of T)
    NewItems.AddRange(collection)
    MyBase.InsertRange(index, NewItems)
    If NewItems.Count > 0 Then
      m_SelectedItem = NewItems(0)
      RaiseEvent Changed()
    End If
  End Sub

  Public Function Remove(ByVal item As T) As Boolean
    Dim Ind As Integer = IndexOf(item)
    If Ind > -1 Then
      Dim E As Boolean = MyBase.Remove(item)
      ' Removing c from [a, b, c] (Ind 2) selects b, and removing a (Ind 0) selects b as the new
      ' first item. When the item is not found, the function returns False.
      If Ind > 0 Then
        m_SelectedItem = Me(Ind - 1)
      ElseIf Count > 0 Then
        m_SelectedItem = Me(0)
      Else
        m_SelectedItem = Nothing
      End If
      RaiseEvent Changed()
      Return E
    End If
  End Function

  Public Sub RemoveAt(ByVal index As Integer)
    MyBase.RemoveAt(index)
    If index > 0 Then
      m_SelectedItem = Me(index - 1)
    ElseIf Count > 0 Then
      m_SelectedItem = Me(0)
    Else
      m_SelectedItem = Nothing
    End If
    RaiseEvent Changed()
  End Sub

  Friend Sub OnChanged()
    RaiseEvent Changed()
  End Sub

End Class
