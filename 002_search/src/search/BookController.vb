' Creates and holds a DBController per instance, exposing nothing else.
Namespace search

Public Class BookController

	Dim obj As New DBController

	Public Sub New()

	End Sub

End Class

End Namespace
