' Keeps local XML copies of ski-resort snow regions and snow reports for five countries, each
' saved as a schema and data file pair in the program's directory with a country-code prefix.
' getSchneeRegionen downloads each country's region list from the sync service and writes it to
' disk, and loadSchneeRegionen reads those files back once into allSnowRegionDS, which holds one
' table per country code. saveSchneeRegionSync turns a chosen list of display names into the
' country's sync file and keeps those rows in memory, so getSchneeDaten() must follow it on the
' same instance to download one report per ufi into the snowdaten file. getSchneeDaten(name),
' delOfflineSchneeRegion and FastDetailViewWriter then read or prune that file, where each report
' table is keyed by the text "name (name_snow)". The loop counters i and j are fields shared by
' several methods, and saveSchneeRegionSync, getSchneeDaten() and delOfflineSchneeRegion take the
' current country from gdata.skiland(gdata.skilandIndex).
Imports syncDLL
Imports System.IO
Imports System.Reflection
Imports pellaDex
Public Class syncSnow
    ''' <summary>
    ''' Country region list from the most recent download; its table is detached and moved into
    ''' allSnowRegionDS.
    ''' </summary>
    Private schneeRegionDT As DataTable
    Private schneeRegionDS As DataSet
    ''' <summary>
    ''' One table per country, named by its code (for example "DE"), with the columns name,
    ''' name_snow, ufi and country_code that the lookups below read.
    ''' </summary>
    Private allSnowRegionDS As DataSet
    Private allSnowDatenDS As DataSet
    Private schneeDatenDT As DataTable
    ''' <summary>
    ''' Downloaded snow reports, one table per resort named "name (name_snow)", written as the
    ''' current country's snowdaten file.
    ''' </summary>
    Private schneeDatenDS As DataSet
    Private downSchneeRegionDT As DataTable
    ''' <summary>
    ''' Resorts chosen for syncing, built by saveSchneeRegionSync and read by getSchneeDaten(), so
    ''' it stays Nothing until the first of these has run.
    ''' </summary>
    Private downSchneeRegionDS As DataSet
    ''' <summary>
    ''' GetDirectoryName returns the folder without a trailing separator, so the constructor appends
    ''' one before any file name is joined on.
    ''' </summary>
    Private pfad As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location)
    Dim sy As New Sync.Service1
    ''' <summary>
    ''' Shared loop counters; a method that calls another one inside its loop has its counter reset,
    ''' which is why FastDetailViewWriter uses a local.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Public Sub New()
        pfad &= "\"
    End Sub
    ''' <summary>
    ''' Finds the country whose region table has a row matching both parts of the display name, then
    ''' loads that resort's report table. With no match, it returns an empty table.
    ''' </summary>
    Public Function getSchneeDaten(ByVal name As String) As DataTable
        Dim snoData As New DataTable
        loadSchneeRegionen()

        Dim land As String
        Dim ort As String
        Dim regionSnow As String
        ' The name is expected in the "name (name_snow)" form, which is also the report's table
        ' name passed on below.
        Dim nameOrt As String = helper.getSchneeNameOrt(name)
        Dim nameRegion As String = helper.getSchneeNameRegion(name)
        land = ""
        For i = 0 To allSnowRegionDS.Tables.Count - 1
            For j = 0 To allSnowRegionDS.Tables(i).Rows.Count - 1
                ort = allSnowRegionDS.Tables(i).Rows(j).Item("name")
                regionSnow = allSnowRegionDS.Tables(i).Rows(j).Item("name_snow")
                If ort = nameOrt And regionSnow = nameRegion Then
                    land = allSnowRegionDS.Tables(i).Rows(j).Item("country_code")
                    ' This only leaves the inner loop; the check on land afterwards stops the
                    ' outer loop as well.
                    Exit For
                End If
            Next
            If land <> "" Then Exit For
        Next
        If land <> "" Then
            snoData = readSchneeDatenRegion(land, name)
            Return snoData
        End If
        Return snoData
    End Function
    ''' <summary>
    ''' Reads the country's snowdaten file again on each call and returns one resort table detached
    ''' from its DataSet, so the caller can add it to a DataSet of its own. If the table is missing,
    ''' dt is already Nothing when Remove throws, and Nothing is returned. If a file cannot be read,
    ''' the empty table is returned.
    ''' </summary>
    Public Function readSchneeDatenRegion(ByVal land As String, ByVal region As String) As DataTable
        Dim ds As New DataSet
        Dim dt As New DataTable
        Try
            ds.ReadXmlSchema(pfad & land & "snowdaten.xsd")
            ds.ReadXml(pfad & land & "snowdaten.xml")
            dt = ds.Tables(region)
            ds.Tables.Remove(region)
        Catch ex As Exception
            Return dt
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Rebuilds allSnowRegionDS from scratch and tries all five countries even after one fails. The
    ''' result is False if any country failed.
    ''' </summary>
    Public Function getSchneeRegionen() As Boolean
        Dim result As Boolean = True
        allSnowRegionDS = New DataSet
        allSnowRegionDS.DataSetName = "Alle"
        If getSchneeRegion("DE") = False Then result = False
        If getSchneeRegion("AT") = False Then result = False
        If getSchneeRegion("CH") = False Then result = False
        If getSchneeRegion("FR") = False Then result = False
        If getSchneeRegion("IT") = False Then result = False
        Return result
    End Function
    ''' <summary>
    ''' Relies on allSnowRegionDS already existing, as getSchneeRegionen sets it up. A failed call
    ''' or a reply that is not named "ok" returns False and adds no table.
    ''' </summary>
    Public Function getSchneeRegion(Optional ByVal land As String = "") As Boolean
        schneeRegionDS = New DataSet
        schneeRegionDT = New DataTable

        Try
            schneeRegionDS = sy.getSchneeRegionen(secure.comId, land)
        Catch ex As Exception
            MsgBox("Schneeregionen " & land & " nicht geladen ", MsgBoxStyle.Information)
            Return False
        End Try
        ' The service marks a successful reply by naming the DataSet "ok".
        If schneeRegionDS.DataSetName = "ok" Then
            schneeRegionDS.DataSetName = land & "DS"
            schneeRegionDS.Tables(0).TableName = land
            For i = 0 To schneeRegionDS.Tables(0).Rows.Count - 1
                ' Dashes become slashes and outer spaces are trimmed, so " A-B" is stored as
                ' "A/B". The helper lookups compare against these stored forms.
                schneeRegionDS.Tables(0).Rows(i).Item("name") = schneeRegionDS.Tables(0).Rows(i).Item("name").ToString().Replace("-", "/").Trim
                schneeRegionDS.Tables(0).Rows(i).Item("name_snow") = schneeRegionDS.Tables(0).Rows(i).Item("name_snow").ToString().Replace("-", "/").Trim
            Next
            ' Accepting the edits first means the file holds only the current values.
            schneeRegionDS.AcceptChanges()
            schneeRegionDS.WriteXmlSchema(pfad & land & "snowregion.xsd")
            schneeRegionDS.WriteXml(pfad & land & "snowregion.xml")
            schneeRegionDT = schneeRegionDS.Tables(0)
            ' A DataTable can belong to only one DataSet, so it is detached before being added to
            ' the combined set.
            schneeRegionDS.Tables.RemoveAt(0)
            allSnowRegionDS.Tables.Add(schneeRegionDT)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reads all five country files in one pass. If any one is missing or broken, the whole set is
    ''' dropped and False is returned.
    ''' </summary>
    Public Function loadSchneeRegionen() As Boolean
        Dim result As Boolean = True
        Dim ds As New DataSet
        Dim dt As New DataTable
        ' The files are read only once per instance, and later calls reuse what is in memory. A
        ' failed read keeps nothing, so the next call reads them again.
        If allSnowRegionDS Is Nothing Then
            allSnowRegionDS = New DataSet
            Try
                ds.ReadXmlSchema(pfad & "DE" & "snowregion.xsd")
                ds.ReadXml(pfad & "DE" & "snowregion.xml")
                dt = ds.Tables(0)
                ' Removing the table empties ds, so the next country's schema gives a new table at
                ' index 0. Its name is the country code set when the file was written.
                ds.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(dt)
                ds.ReadXmlSchema(pfad & "AT" & "snowregion.xsd")
                ds.ReadXml(pfad & "AT" & "snowregion.xml")
                dt = ds.Tables(0)
                ds.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(dt)
                ds.ReadXmlSchema(pfad & "CH" & "snowregion.xsd")
                ds.ReadXml(pfad & "CH" & "snowregion.xml")
                dt = ds.Tables(0)
                ds.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(dt)
                ds.ReadXmlSchema(pfad & "FR" & "snowregion.xsd")
                ds.ReadXml(pfad & "FR" & "snowregion.xml")
                dt = ds.Tables(0)
                ds.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(dt)
                ds.ReadXmlSchema(pfad & "IT" & "snowregion.xsd")
                ds.ReadXml(pfad & "IT" & "snowregion.xml")
                dt = ds.Tables(0)
                ds.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(dt)
                Return True
            Catch ex As Exception
                allSnowRegionDS = Nothing
                MsgBox("SchneeRegionen konnten nicht geladen werden", MsgBoxStyle.Critical)
                Return False
            End Try
        End If
        Return result
    End Function
    ''' <summary>
    ''' Downloads one report per resort in downSchneeRegionDS and writes them together. A thrown
    ''' download skips that resort, sets the result to False and continues. A reply not named "ok"
    ''' aborts at once, before anything is written.
    ''' </summary>
    Public Function getSchneeDaten() As Boolean
        Dim schneeDaten As New DataSet

        Dim snoData As DataTable
        Dim result As Boolean = True

        Dim ufi As String
        Dim err As Boolean = False
        result = True
        downSchneeRegionDT = downSchneeRegionDS.Tables(0)
        schneeDatenDS = New DataSet
        For i = 0 To downSchneeRegionDT.Rows.Count - 1
            err = False
            ufi = downSchneeRegionDT.Rows(i).Item("ufi").ToString
            Try
                schneeDaten = sy.getSchneeDaten(secure.comId, ufi)
            Catch ex As Exception
                helper.warten(1)
                helper.warten(1)
                result = False
                err = True
            End Try
            If Not err Then
                If schneeDaten.DataSetName = "ok" Then
                    ' This name, for example "Ort (Region)", is the key that getSchneeDaten(name)
                    ' and delOfflineSchneeRegion later look for.
                    schneeDaten.Tables(0).TableName = downSchneeRegionDT.Rows(i).Item("name").ToString & " (" & downSchneeRegionDT.Rows(i).Item("name_snow").ToString & ")"
                    snoData = schneeDaten.Tables(0)
                    ' Clearing detaches the table so it can join schneeDatenDS.
                    schneeDaten.Tables.Clear()
                    schneeDatenDS.Tables.Add(snoData)
                Else
                    MsgBox("Fehler bei der Übertragung", MsgBoxStyle.Critical)
                    Return False
                End If
            End If
        Next
        Try
            ' The file is written even when some downloads failed, so it can hold fewer resorts
            ' than were chosen.
            schneeDatenDS.DataSetName = gdata.skiland(gdata.skilandIndex) & "SchneeDatenDS"
            schneeDatenDS.AcceptChanges()
            schneeDatenDS.WriteXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xml")
            schneeDatenDS.WriteXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xsd")
        Catch ex As Exception
            MsgBox("Fehler beim schreiben der Wetterdaten", MsgBoxStyle.Information)
            Return False
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Matches each server row of the current country against the chosen display names and
    ''' overwrites the sync file with the matches and their ufi. It relies on the region files
    ''' loading, because the current country's table is read directly.
    ''' </summary>
    Public Sub saveSchneeRegionSync(ByVal aL As ArrayList)
        Dim ort As String
        Dim region As String
        Dim name As String
        Dim dnewRow As DataRow
        Dim name_snow As String
        Dim ufi As String
        Dim anz As Integer = 0
        downSchneeRegionDS = New DataSet
        downSchneeRegionDT = New DataTable
        loadSchneeRegionen()
        makeTableDownRegion()
        For i = 0 To allSnowRegionDS.Tables(gdata.skiland(gdata.skilandIndex)).Rows.Count - 1
            name = allSnowRegionDS.Tables(gdata.skiland(gdata.skilandIndex)).Rows(i).Item("name").ToString
            name_snow = allSnowRegionDS.Tables(gdata.skiland(gdata.skilandIndex)).Rows(i).Item("name_snow").ToString
            ufi = allSnowRegionDS.Tables(gdata.skiland(gdata.skilandIndex)).Rows(i).Item("ufi").ToString
            For j = 0 To aL.Count - 1
                ort = helper.getSchneeNameOrt(aL(j).ToString)
                region = helper.getSchneeNameRegion(aL(j).ToString)
                If name = ort And name_snow = region Then
                    dnewRow = downSchneeRegionDT.NewRow
                    dnewRow.Item("name") = name
                    dnewRow.Item("name_snow") = name_snow
                    dnewRow.Item("ufi") = ufi
                    downSchneeRegionDT.Rows.Add(dnewRow)
                    ' anz counts matches. Once it equals the list size, the remaining server rows
                    ' are skipped. An empty list gives 0 = 0 after the first row, so an empty
                    ' table is written.
                    anz += 1
                    Exit For
                End If
            Next
            If anz = aL.Count Then Exit For
        Next
        downSchneeRegionDT.TableName = gdata.skiland(gdata.skilandIndex)
        downSchneeRegionDS.Tables.Add(downSchneeRegionDT)
        downSchneeRegionDS.DataSetName = gdata.skiland(gdata.skilandIndex) & "DS"
        downSchneeRegionDS.AcceptChanges()
        downSchneeRegionDS.WriteXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xsd")
        downSchneeRegionDS.WriteXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xml")
    End Sub
    ''' <summary>
    ''' Called on a freshly created table each time, so the columns never already exist.
    ''' </summary>
    Private Sub makeTableDownRegion()
        Try
            downSchneeRegionDT.Columns.Add("name", Type.GetType("System.String"))
            downSchneeRegionDT.Columns.Add("ufi", Type.GetType("System.String"))
            downSchneeRegionDT.Columns.Add("name_snow", Type.GetType("System.String"))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds display strings from memory only, so loadSchneeRegionen or getSchneeRegionen must run
    ''' first. With a country code, the list keeps file order. Without one, all countries are merged
    ''' and sorted. An unknown code throws inside the Try, shows the message and returns an empty
    ''' list.
    ''' </summary>
    Public Function readSchneeRegion(Optional ByVal land As String = "") As ArrayList
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim snow As String
        Dim aL As New ArrayList
        Try
            If allSnowRegionDS Is Nothing Then
                MsgBox("Daten nicht vorhanden")
                Return aL
            End If
            If land <> "" Then
                For i = 0 To allSnowRegionDS.Tables(land).Rows.Count - 1
                    snow = allSnowRegionDS.Tables(land).Rows(i).Item("name").ToString & " (" & allSnowRegionDS.Tables(land).Rows(i).Item("name_snow").ToString & ")" & " - auf Server"
                    aL.Add(snow)
                Next
            Else
                For j = 0 To allSnowRegionDS.Tables.Count - 1
                    For i = 0 To allSnowRegionDS.Tables(j).Rows.Count - 1
                        snow = allSnowRegionDS.Tables(j).Rows(i).Item("name").ToString & " (" & allSnowRegionDS.Tables(j).Rows(i).Item("name_snow").ToString & ")" & " - auf Server"
                        aL.Add(snow)

                    Next
                Next
                aL.Sort()
            End If
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden", MsgBoxStyle.Critical)
        End Try
        Return aL
    End Function
    ''' <summary>
    ''' Returns the saved selection as "name (name_snow)", without the server suffix. A missing
    ''' schema or data file gives an empty list with no message. The default empty code reads an
    ''' unprefixed file name.
    ''' </summary>
    Public Function readSchneeRegionSync(Optional ByVal land As String = "") As ArrayList
        Dim ds As New DataSet
        Dim snow As String
        Dim aL As New ArrayList
        Try
            If helper.fileExist(pfad & land & "snowregionsync.xsd") Then
                ds.ReadXmlSchema(pfad & land & "snowregionsync.xsd")
            Else
                Return aL
            End If
            If helper.fileExist(pfad & land & "snowregionsync.xml") Then
                ds.ReadXml(pfad & land & "snowregionsync.xml")
            Else
                Return aL
            End If
            For i = 0 To ds.Tables(0).Rows.Count - 1
                snow = ds.Tables(0).Rows(i).Item("name").ToString & " (" & ds.Tables(0).Rows(i).Item("name_snow").ToString & ")"
                aL.Add(snow)
            Next
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden, Fehler readSchneeRegionSync", MsgBoxStyle.Critical)
        End Try
        Return aL
    End Function
    ''' <summary>
    ''' True as soon as any of the five region data files is missing. Only the .xml files are
    ''' checked.
    ''' </summary>
    Public Function noData() As Boolean
        If helper.fileExist(pfad & "DE" & "snowregion.xml") = False Then Return True
        If helper.fileExist(pfad & "AT" & "snowregion.xml") = False Then Return True
        If helper.fileExist(pfad & "CH" & "snowregion.xml") = False Then Return True
        If helper.fileExist(pfad & "FR" & "snowregion.xml") = False Then Return True
        If helper.fileExist(pfad & "IT" & "snowregion.xml") = False Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Removes the named resorts from the sync file and then from the snowdaten file. The two parts
    ''' have separate Try blocks, so the second runs even if the first fails.
    ''' </summary>
    Public Sub delOfflineSchneeRegion(ByVal aLSki As ArrayList)
        Dim ds As New DataSet
        Dim dsd As New DataSet
        Dim dt As New DataTable
        Dim columnNr As Boolean = False
        Dim vergleich As Boolean = False
        Dim name As String
        Try
            ds.ReadXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xsd")
            ds.ReadXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xml")
            i = 0
            j = 0
            ' j counts deleted rows, and the scan stops once j equals the number of names or i
            ' reaches the row count. After each deletion, i starts again at 0.
            While columnNr = False
                name = ds.Tables(0).Rows(i).Item("name") + " (" + ds.Tables(0).Rows(i).Item("name_snow") + ")"
                vergleich = False
                If aLSki.Contains(name) Then
                    ds.Tables(0).Rows(i).Delete()
                    j += 1
                    vergleich = True
                End If
                If j = aLSki.Count Then columnNr = True
                i += 1
                If vergleich Then
                    i = 0
                End If
                If i = ds.Tables(0).Rows.Count Then columnNr = True
            End While
            ' Deleted rows stay in the collection until changes are accepted, and only then do
            ' they vanish from the written file.
            ds.Tables(0).AcceptChanges()
            ds.AcceptChanges()
            ds.WriteXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xml")
            ds.WriteXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowregionsync.xsd")
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler Modul OfflinedelSchnee", MsgBoxStyle.Critical)
        End Try
        Try
            dsd.ReadXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xsd")
            dsd.ReadXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xml")
            For i = 0 To aLSki.Count - 1
                ' A name without a table, such as a resort whose download failed, has nothing to
                ' remove.
                If dsd.Tables.Contains(aLSki(i).ToString) Then dsd.Tables.Remove(aLSki(i).ToString)
            Next
            dsd.AcceptChanges()
            dsd.WriteXml(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xml")
            dsd.WriteXmlSchema(pfad & gdata.skiland(gdata.skilandIndex) & "snowdaten.xsd")

        Catch exc As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler Modul OfflinedelSchnee 02", MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' For each display name, loads the report, reformats the first row's two date fields and four
    ''' condition texts, and writes it to the fdv1 folder as a numbered file. Any exception ends the
    ''' loop, and files already written stay.
    ''' </summary>
    Public Sub FastDetailViewWriter(ByVal aL As ArrayList)
        Dim ds As DataSet
        Dim s As String
        ' A local counter on purpose: getSchneeDaten(name) runs the shared field i, which
        ' would otherwise reset this loop on every pass.
        Dim i As Integer
        Try
            For i = 0 To aL.Count - 1
                Dim snoData As DataTable
                ds = New DataSet
                snoData = getSchneeDaten(aL(i).ToString)
                snoData.Rows(0).Item("snow_lastfall") = helper.getAnzeigeDateSnow(snoData.Rows(0).Item("snow_lastfall").ToString)
                snoData.Rows(0).Item("update_date_local") = helper.getAnzeigeDateSnow(snoData.Rows(0).Item("update_date_local").ToString)
                s = helper.textVerbessern(snoData.Rows(0).Item("snow_cond").ToString)
                snoData.Rows(0).Item("snow_cond") = s
                s = helper.textVerbessern(snoData.Rows(0).Item("runs_cond").ToString)
                snoData.Rows(0).Item("runs_cond") = s
                s = helper.textVerbessern(snoData.Rows(0).Item("loipen_skating_cond").ToString)
                snoData.Rows(0).Item("loipen_skating_cond") = s
                s = helper.textVerbessern(snoData.Rows(0).Item("loipen_classic_cond").ToString)
                snoData.Rows(0).Item("loipen_classic_cond") = s
                ds.Tables.Add(snoData)
                ' The DataSet name is zero-based while the file number is one-based: the third
                ' entry gets name "2" and file "3.xml".
                ds.DataSetName = i.ToString
                ds.AcceptChanges()
                ds.WriteXml(pfad & "fdv1\" & (i + 1).ToString & ".xml")
                ' Detaching the table means that, if the same table object comes back later, it is
                ' not still owned by this DataSet.
                ds.Tables.RemoveAt(0)
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben von FDV1" & vbNewLine & ex.ToString)
        End Try
        ' Only the first file is checked. Its absence shows that not even the first entry was
        ' written.
        If Not helper.fileExist(pfad & "fdv1\" & "1.xml") Then
            MsgBox("Fehler bei Detailberechnung(Snow1): Datei 1.xml fehlt")
            Exit Sub
        End If
    End Sub

End Class
