''' <summary>
''' A selection list of PaintableItem in which items match only by reference identity.
''' </summary>
Public Class ListItemListe
  Inherits AddRemoveSelectionList(Of PaintableItem)
  Public Overrides Function IsSame(ByVal Value1 As PaintableItem, ByVal Value2 As PaintableItem) As Boolean
    Return Value1 Is Value2
  End Function

End Class
