' Downloads ski-resort region lists and snow reports from the Sync.Service1 web service, caches
' them as XML and XSD files in the program folder, and reads them back for the user interface.
' getSchneeRegionen fetches five country lists through getSchneeRegion into allSnowRegionDS and
' the <code>snowregion files, and loadSchneeRegionen fills the same DataSet from those files when
' it is still Nothing. saveSchneeRegionSync keeps the resorts the user selected for
' skiland(skilandIndex) in downSchneeRegionDS and the <code>snowregionsync files.
' getSchneeDaten(label) then downloads one report per selected resort into <code>snowdaten, which
' getSchneeDaten(name), FastDetailViewWriter and delOfflineSchneeRegion read. The fields i and j
' are loop counters that many of these methods reuse.
Imports syncDLL

Public Class syncSnow
    Private schneeRegionDT As DataTable
    Private schneeRegionDS As DataSet
    ''' <summary>
    ''' Holds one table per country code, named by the code passed to getSchneeRegion. Nothing means
    ''' the lists are not loaded yet, and loadSchneeRegionen tests exactly that.
    ''' </summary>
    Private allSnowRegionDS As DataSet
    Private allSnowDatenDS As DataSet
    Private schneeDatenDT As DataTable
    Private schneeDatenDS As DataSet
    Private downSchneeRegionDT As DataTable
    ''' <summary>
    ''' Built by saveSchneeRegionSync. getSchneeDaten(label) reads its first table, so
    ''' saveSchneeRegionSync must run first on the same instance.
    ''' </summary>
    Private downSchneeRegionDS As DataSet

    Private pfad As String
    Private sy As Sync.Service1
    ''' <summary>
    ''' Instance counters that several methods use for their loops; each method sets them again in
    ''' its own For or before its While.
    ''' </summary>
    Private i As Integer
    Private j As Integer

    Sub New()
        ' Every cache file lives in the folder of the running assembly, with the country code in
        ' front of the file name, so "DE" gives pfad & "DEsnowregion.xml".
        pfad = System.IO.Path.GetDirectoryName( _
                    System.Reflection.Assembly.GetExecutingAssembly().Location)
        pfad = pfad & "\"
        sy = New Sync.Service1
    End Sub

    ''' <summary>
    ''' The whole name is also the table name looked up in the country's snowdaten file, so it has
    ''' the "name (name_snow)" form that getSchneeDaten(label) gives its tables. When no resort
    ''' matches, the result is an empty table.
    ''' </summary>
    Function getSchneeDaten(ByVal name As String) As DataTable
        Dim target As New DataTable
        'Holt Schneedaten für name

        loadSchneeRegionen()

        Dim land As String
        Dim ort As String
        Dim regionSnow As String

        Dim nameOrt As String = helper.getSchneeNameOrt(name)
        Dim nameRegion As String = helper.getSchneeNameRegion(name)

        land = ""
        ' The first resort whose place and region both match decides the country. Exit For leaves
        ' only the inner loop, so the outer loop stops once land is set.
        For i = 0 To allSnowRegionDS.Tables.Count - 1
            For j = 0 To allSnowRegionDS.Tables(i).Rows.Count - 1
                ort = allSnowRegionDS.Tables(i).Rows(j).Item("name")
                regionSnow = allSnowRegionDS.Tables(i).Rows(j).Item("name_snow")
                If ort = nameOrt And regionSnow = nameRegion Then
                    land = allSnowRegionDS.Tables(i).Rows(j).Item("country_code")
                    Exit For
                End If
            Next
            If land <> "" Then Exit For
        Next
        ' With no matching country there is no file to open, so the new empty table is returned.
        If land <> "" Then
            target = readSchneeDatenRegion(land, name)
        End If
        Return target
    End Function

    ''' <summary>
    ''' The local DataSet and DataTable hide the fields of the same names. A missing or unreadable
    ''' file returns the empty table. A missing table leaves Tables(region) as Nothing, so Remove
    ''' throws and Nothing is returned.
    ''' </summary>
    Function readSchneeDatenRegion(ByVal land As String, ByVal region As String) As DataTable
        Dim schneeDatenDS As New DataSet
        Dim schneeDatenDT As New DataTable
        Try
            schneeDatenDS.ReadXmlSchema(pfad & land & "snowdaten.xsd")
            schneeDatenDS.ReadXml(pfad & land & "snowdaten.xml")

            schneeDatenDT = schneeDatenDS.Tables(region)
            ' A DataTable can belong to only one DataSet, so the table is detached here before the
            ' caller adds it elsewhere.
            schneeDatenDS.Tables.Remove(region)
        Catch ex As Exception
            Return schneeDatenDT
            Exit Function
        End Try
        Return schneeDatenDT
    End Function

    Function getSchneeRegionen(ByRef label As System.Windows.Forms.Label) As Boolean
        'Holt alle Regionen
        Dim target As Boolean = True
        ' Reloads from the server only while newSchneeRegion is set. The flag is cleared even when
        ' a country fails, and the other countries are still tried. When every country has a
        ' stored list, the lists are then read from the files again, where a failed country keeps
        ' its earlier one.
        If newSchneeRegion Then
            ' A fresh DataSet makes sure that only the tables fetched in this run are collected,
            ' because getSchneeRegion adds to it.
            allSnowRegionDS = New DataSet
            allSnowRegionDS.DataSetName = "Alle"
            '----------------------------------------------------------
            label.Text = "Lade Regionen DE"
            ' Update repaints the label at once, so the progress text shows while the blocking
            ' server call runs.
            label.Update()
            If Not getSchneeRegion("DE") Then
                target = False
            End If
            '----------------------------------------------------------
            label.Text = "Lade Regionen AT"
            label.Update()
            If Not getSchneeRegion("AT") Then
                target = False
            End If
            '----------------------------------------------------------
            label.Text = "Lade Regionen CH"
            label.Update()
            If Not getSchneeRegion("CH") Then
                target = False
            End If
            '----------------------------------------------------------
            label.Text = "Lade Regionen FR"
            label.Update()
            If Not getSchneeRegion("FR") Then
                target = False
            End If
            '----------------------------------------------------------
            label.Text = "Lade Regionen IT"
            label.Update()
            If Not getSchneeRegion("IT") Then
                target = False
            End If
            '----------------------------------------------------------
            If Not target AndAlso Not noData() Then allSnowRegionDS = Nothing
            newSchneeRegion = False
            label.Text = "Lade Regionen geladen"
            label.Update()
        End If
        Return target
    End Function

    ''' <summary>
    ''' Needs allSnowRegionDS to exist because it adds to it, so it only runs from getSchneeRegionen
    ''' after that DataSet was created. It returns False when there is no connection, when the call
    ''' throws, or when the server's DataSetName is not "ok".
    ''' </summary>
    Function getSchneeRegion(Optional ByVal land As String = "") As Boolean
        'hohlt Regionen von Server
        schneeRegionDS = New DataSet
        schneeRegionDT = New DataTable
        If Not checkOnlineZwischen() Then
            MsgBox("Keine Verbindung zum Internet, SchneeRegionen " & land & " nicht geladen", MsgBoxStyle.Information)
            Return False
            Exit Function
        End If
        Try
            schneeRegionDS = sy.getSchneeRegionen(secure.comId, land)
        Catch ex As Exception
            MsgBox("Schneeregionen " & land & " nicht geladen ", MsgBoxStyle.Information)
            Return False
            Exit Function
        End Try
        If schneeRegionDS.DataSetName = "ok" Then
            schneeRegionDS.DataSetName = land & "DS"
            schneeRegionDS.Tables(0).TableName = land
            For i = 0 To schneeRegionDS.Tables(0).Rows.Count - 1
                ' Names are made to match the place and region strings used for lookups. For
                ' example, " A-B " becomes "A/B".
                schneeRegionDS.Tables(0).Rows(i).Item("name") = schneeRegionDS.Tables(0).Rows(i).Item("name").ToString.Replace("-", "/").Trim
                schneeRegionDS.Tables(0).Rows(i).Item("name_snow") = schneeRegionDS.Tables(0).Rows(i).Item("name_snow").ToString.Replace("-", "/").Trim
            Next
            schneeRegionDS.AcceptChanges()
            ' The files are written while the table still belongs to this DataSet.
            ' loadSchneeRegionen reads them back later.
            schneeRegionDS.WriteXmlSchema(pfad & land & "snowregion.xsd")
            schneeRegionDS.WriteXml(pfad & land & "snowregion.xml")
            schneeRegionDT = schneeRegionDS.Tables(0)
            ' The table is detached first because it cannot join allSnowRegionDS while it still
            ' belongs to schneeRegionDS.
            schneeRegionDS.Tables.RemoveAt(0)
            allSnowRegionDS.Tables.Add(schneeRegionDT)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the five stored lists once per instance, only while allSnowRegionDS is Nothing. After
    ''' a server reload nothing is read from disk, but for one where a country failed while every
    ''' country had a stored list.
    ''' </summary>
    Function loadSchneeRegionen() As Boolean
        'Wird nur einmal geladen - speichert alle Regionen in allSnowRegionDS
        Dim target As Boolean = True
        Dim tempDS As New DataSet
        Dim tempDT As New DataTable
        'Laden der schneeRegionen von Platte
        If allSnowRegionDS Is Nothing Then
            allSnowRegionDS = New DataSet
            ' All five countries share one Try, so a failure in any file ends the load there.
            ' allSnowRegionDS keeps the tables read so far and, no longer being Nothing, is not
            ' read again.
            Try
                tempDS.ReadXmlSchema(pfad & "DE" & "snowregion.xsd")
                tempDS.ReadXml(pfad & "DE" & "snowregion.xml")
                tempDT = tempDS.Tables(0)
                ' Removing the table leaves tempDS without tables, so after the next read
                ' Tables(0) is the next country's table.
                tempDS.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(tempDT)
                '------------------------------------------------------------
                tempDS.ReadXmlSchema(pfad & "AT" & "snowregion.xsd")
                tempDS.ReadXml(pfad & "AT" & "snowregion.xml")
                tempDT = tempDS.Tables(0)
                tempDS.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(tempDT)
                '------------------------------------------------------------
                tempDS.ReadXmlSchema(pfad & "CH" & "snowregion.xsd")
                tempDS.ReadXml(pfad & "CH" & "snowregion.xml")
                tempDT = tempDS.Tables(0)
                tempDS.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(tempDT)
                '------------------------------------------------------------
                tempDS.ReadXmlSchema(pfad & "FR" & "snowregion.xsd")
                tempDS.ReadXml(pfad & "FR" & "snowregion.xml")
                tempDT = tempDS.Tables(0)
                tempDS.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(tempDT)
                '------------------------------------------------------------
                tempDS.ReadXmlSchema(pfad & "IT" & "snowregion.xsd")
                tempDS.ReadXml(pfad & "IT" & "snowregion.xml")
                tempDT = tempDS.Tables(0)
                tempDS.Tables.RemoveAt(0)
                allSnowRegionDS.Tables.Add(tempDT)
                '------------------------------------------------------------
                loadSchneeRegionen = True
            Catch ex As Exception
                MsgBox("SchneeRegionen konnten nicht geladen werden", MsgBoxStyle.Critical)
                loadSchneeRegionen = False
            End Try
        Else
            ' The lists are already in memory, so True comes back without reading any file.
            loadSchneeRegionen = target
        End If
    End Function
    '
    Function getSchneeDaten(ByRef label As System.Windows.Forms.Label) As Boolean
        Dim startZeit As Date = Date.Now
        Dim schneeDaten As DataSet
        Dim onlyDaten As DataTable
        Dim onlyPartEr As Boolean = False
        Dim target As Boolean = True

        ' Throws when saveSchneeRegionSync has not filled downSchneeRegionDS on this instance.
        downSchneeRegionDT = downSchneeRegionDS.Tables(0)

        schneeDatenDS = New DataSet
        'Alle Daten der einzelnen Skigebiete laden (Basis ist die EFC_Schnee_land Region)
        For i = 0 To downSchneeRegionDT.Rows.Count - 1
            Dim ufi As String
            ' Reset for each resort so that one failed transfer skips only its own row.
            onlyPartEr = False
            ufi = downSchneeRegionDT.Rows(i).Item("ufi").ToString

            'Those versuchen
            Try
                'Label
                label.Text = (i + 1).ToString & "/" & downSchneeRegionDT.Rows.Count.ToString & " " & "Lade " & downSchneeRegionDT.Rows(i).Item("name").ToString
                label.Update()
                'Daten holen
                schneeDaten = sy.getSchneeDaten(secure.comId, ufi)
            Catch ex As Exception
                label.Text = "Fehler bei Übertragung!"
                label.Update()
                helper.warten(1)
                label.Text = downSchneeRegionDT.Rows(i).Item("name").ToString & " nicht geladen"
                label.Update()
                helper.warten(1)
                ' The connection is checked only to pick the message; the loop continues either
                ' way.
                If Not checkOnlineZwischen() Then
                    label.Text = "Keine Verbindung zum Internet"
                    label.Update()
                End If
                target = False
                onlyPartEr = True
            End Try
            'Diese Datei hat nicht geklappt - Ausgabe fehler und als nicht erledigt
            If Not onlyPartEr Then
                label.Text = downSchneeRegionDT.Rows(i).Item("name").ToString & " geladen"
                label.Update()
                If schneeDaten.DataSetName = "ok" Then
                    ' Table names take the "name (name_snow)" form. For example, name "A" and
                    ' name_snow "B" give "A (B)", which matches what readSchneeRegionSync lists
                    ' and what getSchneeDaten(name) and delOfflineSchneeRegion look up.
                    schneeDaten.Tables(0).TableName = downSchneeRegionDT.Rows(i).Item("name").ToString & " (" & downSchneeRegionDT.Rows(i).Item("name_snow").ToString & ")"
                    onlyDaten = schneeDaten.Tables(0)
                    ' Clearing detaches the table from the reply, so it can be added to
                    ' schneeDatenDS.
                    schneeDaten.Tables.Clear()
                    schneeDatenDS.Tables.Add(onlyDaten)
                Else
                    MsgBox("Fehler bei der Übertragung", MsgBoxStyle.Critical)
                    Return False
                    Exit Function
                End If
            End If
        Next
        Try
            label.Text = "Verarbeite Daten"
            label.Update()

            ' The file prefix comes from the selected country, the same one saveSchneeRegionSync
            ' used for the sync list.
            schneeDatenDS.DataSetName = skiland(skilandIndex) & "SchneeDatenDS"
            schneeDatenDS.AcceptChanges()
            schneeDatenDS.WriteXml(pfad & skiland(skilandIndex) & "snowdaten.xml")
            schneeDatenDS.WriteXmlSchema(pfad & skiland(skilandIndex) & "snowdaten.xsd")
        Catch ex As Exception
            MsgBox("Fehler beim schreiben der Wetterdaten", MsgBoxStyle.Information)
            Return False
            Exit Function
        End Try
        Return target
    End Function

    ''' <summary>
    ''' Each aL entry is split by the helper into place and region. A country row is copied when
    ''' some entry matches both values. The scan stops once the count of copied rows equals
    ''' aL.Count. For example, with two entries it ends at the second match instead of reading the
    ''' rest of the table.
    ''' </summary>
    Sub saveSchneeRegionSync(ByVal aL As ArrayList)
        Dim sName As String
        Dim imGefunden As Integer = 0
        downSchneeRegionDS = New DataSet
        downSchneeRegionDT = New DataTable

        loadSchneeRegionen()
        ' Adds the columns to the new table created just above. Its empty Catch ignores an error
        ' such as a duplicate column.
        makeTableDownRegion()
        For i = 0 To allSnowRegionDS.Tables(skiland(skilandIndex)).Rows.Count - 1
            Dim sRegion As String
            Dim name As String
            Dim nameSnow As String
            Dim ufi As String
            Dim neueZ As DataRow

            name = allSnowRegionDS.Tables(skiland(skilandIndex)).Rows(i).Item("name").ToString
            nameSnow = allSnowRegionDS.Tables(skiland(skilandIndex)).Rows(i).Item("name_snow").ToString
            ufi = allSnowRegionDS.Tables(skiland(skilandIndex)).Rows(i).Item("ufi").ToString

            For j = 0 To aL.Count - 1
                sName = helper.getSchneeNameOrt(aL(j).ToString)
                sRegion = helper.getSchneeNameRegion(aL(j).ToString)
                If name = sName And nameSnow = sRegion Then
                    neueZ = downSchneeRegionDT.NewRow
                    neueZ("name") = name
                    neueZ("name_snow") = nameSnow
                    neueZ("ufi") = ufi
                    downSchneeRegionDT.Rows.Add(neueZ)
                    imGefunden += 1
                    Exit For
                End If
            Next
            ' A selection entry that matches no row keeps the count below aL.Count, so the whole
            ' country table is scanned.
            If imGefunden = aL.Count Then Exit For
        Next
        ' The table and DataSet names match the form getSchneeRegion gives the country lists.
        downSchneeRegionDT.TableName = skiland(skilandIndex)
        downSchneeRegionDS.Tables.Add(downSchneeRegionDT)
        downSchneeRegionDS.DataSetName = skiland(skilandIndex) & "DS"
        downSchneeRegionDS.AcceptChanges()
        downSchneeRegionDS.WriteXmlSchema(pfad & skiland(skilandIndex) & "snowregionsync.xsd")
        downSchneeRegionDS.WriteXml(pfad & skiland(skilandIndex) & "snowregionsync.xml")
    End Sub

    Private Sub makeTableDownRegion()
        Try
            downSchneeRegionDT.Columns.Add("name", System.Type.GetType("System.String"))
            downSchneeRegionDT.Columns.Add("ufi", System.Type.GetType("System.String"))
            downSchneeRegionDT.Columns.Add("name_snow", System.Type.GetType("System.String"))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entries read "name (name_snow) - auf Server". With a land, only that country's rows come
    ''' back, in table order. Without one, all countries are merged and sorted. A land with no table
    ''' throws inside the Try, and the list read so far is returned.
    ''' </summary>
    Function readSchneeRegion(Optional ByVal land As String = "") As ArrayList
        'Holt alle vorhandenen Skiorte aus alle aus einzelnen DataSets ausliest
        Dim temp As New DataSet
        Dim tempT As New DataTable
        Dim aL As New ArrayList
        Dim region As String

        Try
            If allSnowRegionDS Is Nothing Then
                MsgBox("Daten nicht vorhanden")
                ' Leaves the Try without an error, so an empty list is returned after the message.
                Exit Try
            End If

            If land <> "" Then
                For i = 0 To allSnowRegionDS.Tables(land).Rows.Count - 1
                    region = allSnowRegionDS.Tables(land).Rows(i).Item("name").ToString _
                                & " (" & allSnowRegionDS.Tables(land).Rows(i).Item("name_snow").ToString _
                                        & ") - auf Server"
                    aL.Add(region)
                Next
            Else
                For j = 0 To allSnowRegionDS.Tables.Count - 1
                    For i = 0 To allSnowRegionDS.Tables(j).Rows.Count - 1
                        region = allSnowRegionDS.Tables(j).Rows(i).Item("name").ToString _
                                    & " (" & allSnowRegionDS.Tables(j).Rows(i).Item("name_snow").ToString _
                                            & ") - auf Server"
                        aL.Add(region)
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
    ''' Entries read "name (name_snow)" without the suffix, the same strings used as table names in
    ''' snowdaten. A missing schema or data file leaves the Try quietly and returns an empty list.
    ''' The default land adds no prefix to the file names.
    ''' </summary>
    Function readSchneeRegionSync(Optional ByVal land As String = "") As ArrayList
        'Holt alle vorhandenen Skiorte aus alle aus einzelnen DataSets ausliest
        Dim temp As New DataSet
        Dim aL As New ArrayList
        Dim region As String

        Try
            If FileExist(pfad & land & "snowregionsync.xsd") Then
                temp.ReadXmlSchema(pfad & land & "snowregionsync.xsd")
            Else
                Exit Try
            End If
            If FileExist(pfad & land & "snowregionsync.xml") Then
                temp.ReadXml(pfad & land & "snowregionsync.xml")
            Else
                Exit Try
            End If

            For i = 0 To temp.Tables(0).Rows.Count - 1
                region = temp.Tables(0).Rows(i).Item("name").ToString _
                            & " (" & temp.Tables(0).Rows(i).Item("name_snow").ToString _
                                    & ")"

                aL.Add(region)
            Next
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden, Fehler readSchneeRegionSync", MsgBoxStyle.Critical)
        End Try
        Return aL
    End Function

    ''' <summary>
    ''' Returns True when any of the five stored region lists is missing. Only the .xml files are
    ''' checked, not the .xsd files.
    ''' </summary>
    Function noData() As Boolean
        'Bei Programmstart aufrufen
        If Not helper.FileExist(pfad & "DE" & "snowregion.xml") Then Return True
        If Not helper.FileExist(pfad & "AT" & "snowregion.xml") Then Return True
        If Not helper.FileExist(pfad & "CH" & "snowregion.xml") Then Return True
        If Not helper.FileExist(pfad & "FR" & "snowregion.xml") Then Return True
        If Not helper.FileExist(pfad & "IT" & "snowregion.xml") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Each aLSki entry is a "name (name_snow)" string. It is removed from the selected country's
    ''' sync list and from its snowdaten file. The two steps have separate Try blocks, so the second
    ''' one still runs when the first fails.
    ''' </summary>
    Sub delOfflineSchneeRegion(ByVal aLSki As ArrayList)
        Dim tmpDS As New DataSet
        Dim schneeDS As New DataSet
        Dim tmpDT As New DataTable
        Dim fertig As Boolean = False
        Dim hierGefunden As Boolean = False
        Dim name As String

        Try
            tmpDS.ReadXmlSchema(pfad & skiland(skilandIndex) & "snowregionsync.xsd")
            tmpDS.ReadXml(pfad & skiland(skilandIndex) & "snowregionsync.xml")
            i = 0
            j = 0
            ' The scan ends when j, the count of removed entries, reaches aLSki.Count, or when i
            ' passes the last row.
            While Not fertig
                name = tmpDS.Tables(0).Rows(i).Item("name") + " (" + tmpDS.Tables(0).Rows(i).Item("name_snow") + ")"
                hierGefunden = False
                If aLSki.Contains(name) Then
                    ' Delete only marks the row. Rows.Count stays the same until AcceptChanges
                    ' below.
                    tmpDS.Tables(0).Rows(i).Delete()
                    j += 1
                    hierGefunden = True
                End If
                If j = aLSki.Count Then fertig = True
                i += 1
                If hierGefunden Then
                    i = 0
                End If
                If i = tmpDS.Tables(0).Rows.Count Then
                    fertig = True
                End If
            End While
            ' AcceptChanges drops the rows marked by Delete, so the written file no longer has
            ' them.
            tmpDS.Tables(0).AcceptChanges()
            tmpDS.AcceptChanges()
            tmpDS.WriteXml(pfad & skiland(skilandIndex) & "snowregionsync.xml")
            tmpDS.WriteXmlSchema(pfad & skiland(skilandIndex) & "snowregionsync.xsd")
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler Modul OfflinedelSchnee", MsgBoxStyle.Critical)
        End Try

        Try
            'Zweiter Die Daten löschen
            schneeDS.ReadXmlSchema(pfad & skiland(skilandIndex) & "snowdaten.xsd")
            schneeDS.ReadXml(pfad & skiland(skilandIndex) & "snowdaten.xml")
            For i = 0 To aLSki.Count - 1
                ' A name without a table, such as a resort whose download failed, has nothing to
                ' remove.
                If schneeDS.Tables.Contains(aLSki(i).ToString) Then schneeDS.Tables.Remove(aLSki(i).ToString)
            Next
            schneeDS.AcceptChanges()
            schneeDS.WriteXml(pfad & skiland(skilandIndex) & "snowdaten.xml")
            schneeDS.WriteXmlSchema(pfad & skiland(skilandIndex) & "snowdaten.xsd")
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler Modul OfflinedelSchnee 02", MsgBoxStyle.Critical)
        End Try
    End Sub

    'machen wir hier beim Start des Syncs und in der GUI noch
    Sub FastDetailViewWriter(ByVal aL As ArrayList)
        'Die FDV1-Daten werden gesammelt und gesichert
        Dim tmpTDS As DataSet
        Dim tmpTDT As DataTable
        Dim wert As String
        Try
            For i As Integer = 0 To aL.Count - 1
                tmpTDS = New DataSet
                'Daten holen
                tmpTDT = getSchneeDaten(aL(i).ToString)

                tmpTDT.Rows(0).Item("snow_lastfall") = helper.getAnzeigeDateSnow(tmpTDT.Rows(0).Item("snow_lastfall").ToString)
                tmpTDT.Rows(0).Item("update_date_local") = helper.getAnzeigeDateSnow(tmpTDT.Rows(0).Item("update_date_local").ToString)

                wert = helper.textVerbessern(tmpTDT.Rows(0).Item("snow_cond").ToString)
                tmpTDT.Rows(0).Item("snow_cond") = wert

                wert = helper.textVerbessern(tmpTDT.Rows(0).Item("runs_cond").ToString)
                tmpTDT.Rows(0).Item("runs_cond") = wert

                wert = helper.textVerbessern(tmpTDT.Rows(0).Item("loipen_skating_cond").ToString)
                tmpTDT.Rows(0).Item("loipen_skating_cond") = wert

                wert = helper.textVerbessern(tmpTDT.Rows(0).Item("loipen_classic_cond").ToString)
                tmpTDT.Rows(0).Item("loipen_classic_cond") = wert

                tmpTDS.Tables.Add(tmpTDT)
                ' The DataSetName is the zero-based index, while the file name below starts at 1.
                tmpTDS.DataSetName = i.ToString
                tmpTDS.AcceptChanges()
                tmpTDS.WriteXml(pfad & "fdv1\" & (i + 1).ToString & ".xml")
                tmpTDS.Tables.RemoveAt(0)
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben von FDV1" & vbCrLf & ex.ToString)
        End Try
        ' Only the first file is checked, because FastDetailViewWriter writes it first for any
        ' non-empty list.
        If Not helper.FileExist(pfad & "fdv1\" & "1.xml") Then
            MsgBox("Fehler bei Detailberechnung(Snow1): Datei 1.xml fehlt")
            Exit Sub
        End If
    End Sub
End Class
