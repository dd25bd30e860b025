' Reads the city coordinate file stadtcoord.xml from the assembly folder into a DataTable for the
' sun calculation.
Imports System.Data.SqlClient
Imports System.Reflection
Public Class xmlWork
    Private xmlr As Xml.XmlTextReader
    Private pfad As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    Public Sub New()
        pfad += "\"
    End Sub
    Private Function testFile(ByVal file As String) As Boolean
        Dim fi As New System.IO.FileInfo(pfad & file)
        Return fi.Exists
    End Function
    Public Function readStadtCoord() As DataTable
        Dim ds As New Data.DataSet
        Try
            ' On success the first table is renamed "ok"; a missing file or read error returns an
            ' empty table named "fehler", whose zero rows make berechneSonne fall back to
            ' coordinates 0.
            If testFile("stadtcoord.xml") = True Then
                ds.ReadXml(pfad & "stadtcoord.xml")
                ds.Tables(0).TableName = "ok"
            Else
                ds.Tables.Add("fehler")
            End If
        Catch ex As Exception
            ds.Tables.Add("fehler")
        End Try
        Return ds.Tables(0)
    End Function
End Class
