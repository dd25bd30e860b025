' Computes sunrise and sunset times for a list of cities over five days and stores them as
' sonnendaten.xml with its schema. berechneSonneMulti loads the coordinate table once into sdt,
' then calls berechneSonne per city, which looks up and parses that city's coordinates and has
' berechneSonnenXML build a fresh table that is then added to the shared dataset ds. The times
' come from pellaDex.sunCalc, with one argument chosen by its isSommer flag.
Imports System.Data.SqlClient
Imports System.Reflection
Public Class sonne
    Private sun As New pellaDex.sunCalc
    Private sunRise As String
    Private sunSet As String
    Private stadt As String
    Private xm As New xmlWork
    Private ds As New DataSet("SunData")
    Private dt As New DataTable
    Private pfad As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    ''' <summary>
    ''' Coordinate table from xmlWork.readStadtCoord; it must be loaded before berechneSonne runs,
    ''' which berechneSonneMulti does first.
    ''' </summary>
    Private sdt As Data.DataTable


    Public Sub New()
        pfad += "\"
    End Sub
    Public Sub berechneSonneMulti(ByVal sAl As ArrayList)
        Try
            sdt = xm.readStadtCoord
            For i = 0 To sAl.Count - 1
                ' City numbers are 1-based: the third list entry is stored with stadtnr 3.
                berechneSonne(sAl(i).ToString, i + 1)
            Next
            ds.AcceptChanges()
            ' Written once after the loop, so the file holds one table per city processed in this
            ' call.
            ds.WriteXml(pfad + "sonnendaten.xml")
            ds.WriteXmlSchema(pfad + "sonnendaten.xs")
        Catch ex As Exception
            MsgBox("Schwerer Fehler bei der Sonnenberechnung", MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub berechneSonne(ByVal stadt As String, ByVal stadtNR As Int32)
        Dim ddX As Double = -1
        Dim ddY As Double = -1
        Try
            Dim dX As String = "0.0"
            Dim dY As String = "0.0"
            ' A city missing from sdt keeps the "0.0" defaults, so its times are computed for
            ' latitude and longitude 0.
            For x = 0 To sdt.Rows.Count - 1
                If sdt.Rows(x)("Stadtname").ToString = stadt Then
                    dX = sdt.Rows(x)("gps_x").ToString
                    dY = sdt.Rows(x)("gps_y").ToString
                    Exit For
                End If
            Next
            ' The comma form is parsed first, as a decimal mark only, never as a thousands
            ' separator. The dot form is tried only if that throws.
            dX = dX.Replace(".", ",")
            dY = dY.Replace(".", ",")
            Try
                ddX = Double.Parse(dX, Globalization.NumberStyles.Float)
                ddY = Double.Parse(dY, Globalization.NumberStyles.Float)
            Catch ex As Exception
                dX = dX.Replace(",", ".")
                dY = dY.Replace(",", ".")
                ddX = Double.Parse(dX)
                ddY = Double.Parse(dY)
            End Try
            ' gps_y is passed as the latitude and gps_x as the longitude.
            berechneSonnenXML(ddY, ddX, stadt, stadtNR)
            ' dt is the table just built for this city; a city name already present in ds makes
            ' Add throw, which shows the error box and keeps the earlier table.
            ds.Tables.Add(dt)
        Catch ex As Exception
            MsgBox("Fehler im Modul BerechneSonne" & vbCrLf & ddX.ToString & vbCrLf & ddY.ToString & vbCrLf & stadt, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub berechneSonnenXML(ByVal lat As Double, ByVal lon As Double, ByVal stadt As String, ByVal stadtNr As String)
        Dim d As DateTime = DateTime.Now
        Try
            makeTableSub()
            dt.TableName = stadt
            ' Five rows: today and the next four days, each later step adding one day to the
            ' running date d.
            For i = 0 To 4
                Dim dr As Data.DataRow = dt.NewRow
                If i > 0 Then d = d.AddDays(1)
                dr("stadt") = stadt
                ' stadtNr is declared as String, so the Int32 city number arrives converted
                ' implicitly.
                dr("stadtnr") = stadtNr
                dr("datum") = d.ToShortDateString()
                dr("sunrise") = sunRiseM(lat, lon, d.Day, d.Month, d.Year)
                dr("sunset") = sunSetM(lat, lon, d.Day, d.Month, d.Year)
                dt.Rows.Add(dr)
            Next
        Catch ex As Exception
            MsgBox("Fehler im Modul SonnenXML", MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub makeTableSub()
        ' A new table per call is needed because the previous one now belongs to ds and cannot be
        ' added again.
        dt = New DataTable
        Try
            dt.Columns.Add("stadt", Type.GetType("System.String"))
            dt.Columns.Add("stadtnr", Type.GetType("System.String"))
            dt.Columns.Add("datum", Type.GetType("System.String"))
            dt.Columns.Add("sunrise", Type.GetType("System.String"))
            dt.Columns.Add("sunset", Type.GetType("System.String"))
        Catch ex As Exception

        End Try
    End Sub
    Private Function sunRiseI(ByVal lat As Double, ByVal lon As Double) As String
        Dim d As DateTime = DateTime.Now
        ' Uses today's date; the argument after the coordinates is 2 when isSommer is true and 1
        ' otherwise, and the last argument is always 3.
        If sun.isSommer = True Then
            Return sun.SunRise(d.Year, d.Month, d.Day, lat, lon, 2, 3)
        Else
            Return sun.SunRise(d.Year, d.Month, d.Day, lat, lon, 1, 3)
        End If
    End Function
    Private Function sunSetI(ByVal lat As Double, ByVal lon As Double) As String
        Dim d As DateTime = DateTime.Now
        If sun.isSommer = True Then
            Return sun.SunSet(d.Year, d.Month, d.Day, lat, lon, 2, 3)
        Else
            Return sun.SunSet(d.Year, d.Month, d.Day, lat, lon, 1, 3)
        End If
    End Function
    Private Function sunRiseM(ByVal lat As Double, ByVal lon As Double, ByVal tag As Int32, ByVal monat As Int32, ByVal jahr As Int32) As String
        ' Same choice as sunRiseI but for the given day, month and year, which berechneSonnenXML
        ' supplies for each of its five dates.
        If sun.isSommer = True Then
            Return sun.SunRise(jahr, monat, tag, lat, lon, 2, 3)
        Else
            Return sun.SunRise(jahr, monat, tag, lat, lon, 1, 3)
        End If
    End Function
    Private Function sunSetM(ByVal lat As Double, ByVal lon As Double, ByVal tag As Int32, ByVal monat As Int32, ByVal jahr As Int32) As String
        If sun.isSommer = True Then
            Return sun.SunSet(jahr, monat, tag, lat, lon, 2, 3)
        Else
            Return sun.SunSet(jahr, monat, tag, lat, lon, 1, 3)
        End If
    End Function
End Class
