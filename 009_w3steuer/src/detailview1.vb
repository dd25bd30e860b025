''' <summary>
''' Declares the class with an empty body, so it has no members here.
''' </summary>
Public Class detailview1

End Class
