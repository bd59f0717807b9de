''' <summary>
''' An empty class with no members of its own.
''' </summary>
Public Class Form1

End Class
