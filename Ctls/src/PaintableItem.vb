' Base type for items that produce a PaintItem given their initial selection.
Option Strict On
Option Explicit On
Public MustInherit Class PaintableItem
  Public MustOverride Function CreatePaintItem(ByVal Selected As Boolean) As PaintItem

End Class
