''' <summary>
''' Holds one RGB colour; the shared status switches colour saving.
''' </summary>
Public Class TextFarben
    Public rot As Integer
    Public gruen As Integer
    Public blau As Integer

    Public Shared status As Boolean

    Public Sub New()
    End Sub

End Class
