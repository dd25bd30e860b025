''' <summary>
''' Returns first-row DataTable values as strings by column name; the table's name serves as the ski
''' region heading.
''' </summary>
Public Class WetterDataReader
    Private pfad As String
    Private dt As DataTable

    Public Sub New(ByVal udt As DataTable)
        dt = udt
    End Sub

    Public Function getDaten(ByVal itemName As String) As String
        Return CStr(dt.Rows(0).Item(itemName))
    End Function

    Public Function getSkiRegion() As String
        Return dt.TableName
    End Function
End Class
