' Downloads a city list and per-city weather tables from a remote sync service, and mirrors the
' user's selection and the downloaded data into XML files beside the executable. getCity fills the
' shared cityDT, and saveCities turns the selected names into downCityDT and dcitys.xml.
' getCityDaten then fetches one table per selected city into cityDatenDS and ddcitys.xml, and
' getCityIcons downloads the icon files those tables name, so these calls must run in that order.
' readStadt, readSyncStadt, isSync, delOfflineCities and FastDetailViewWriter work on the saved
' files afterwards. xmlWork separately loads a coordinate table from stadtcoord.xml.
Imports System.Math
Imports System.IO
Imports syncDLL


Public Class syncStadt

    'Alle Stadtdaten und xml Daten in eine DataTable verpack werden

    Public Shared cityDS As DataSet
    Public Shared cityDT As DataTable
    Public Shared cityDatenDS As DataSet
    Public Shared cityDatenDT As DataTable
    Public Shared downCityDT As DataTable
    ''' <summary>
    ''' Folder of the executing assembly with a trailing backslash, set once in the constructor and
    ''' put in front of every file name in this class.
    ''' </summary>
    Dim pfad As String
    Dim sy As Sync.Service1
    ''' <summary>
    ''' i and j are class-level loop counters reused by most methods; a method that uses them must
    ''' not be called from inside another method's loop over them, or that loop's position would be
    ''' overwritten.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer

    Sub New()
        pfad = Path.GetDirectoryName( _
                      System.Reflection.Assembly.GetExecutingAssembly().Location)
        pfad = pfad & "\"
        sy = New Sync.Service1
    End Sub
    ''' <summary>
    ''' Declared without a return type, so the path string comes back as Object.
    ''' </summary>
    Public Function getPfad()
        Return pfad
    End Function



    ''' <summary>
    ''' Reads the shared cityDT, so getCity must have got past its download first; while cityDT is
    ''' Nothing this throws a NullReferenceException, and after a reply whose DataSetName is not
    ''' "ok" the count is 0.
    ''' </summary>
    Public Function getAnzahlStadtServer() As Integer
        Return cityDT.Rows.Count
    End Function

    ''' <summary>
    ''' Returns False only when the connection check or the service call fails, and in both cases
    ''' cityDT keeps its earlier value.
    ''' </summary>
    Public Function getCity() As Boolean
        If checkOnlineZwischen() = False Then
            MsgBox("Keine Verbindung zum Internet, Stadtliste nicht geladen", MsgBoxStyle.Information)
            Return False
        End If
        Try
            cityDS = sy.getCities(secure.comId)
        Catch ex As Exception
            MsgBox("Stadtliste nicht geladen", MsgBoxStyle.Information)
            Return False
        End Try
        ' A reply not named "ok" still returns True and leaves cityDT as an empty table without
        ' columns.
        cityDT = New DataTable
        If cityDS.DataSetName = "ok" Then
            cityDT = cityDS.Tables(0)
            ' The sort only orders DefaultView; cityDT.Rows keeps the service's order, and that is
            ' the order saveCities iterates.
            cityDT.DefaultView.Sort = "Stadttext"
            cityDT.AcceptChanges()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads downCityDT, so saveCities must have run first. For each selected city it calls the
    ''' service with the city's id, renames the returned table to the city name and collects it in a
    ''' fresh cityDatenDS, which is then written to ddcitys.xml and ddcitys.xs. A failed call only
    ''' clears ok and moves on, so the file still holds every city that did load. A reply not named
    ''' "ok" ends the method with False before anything is written.
    ''' </summary>
    Public Function getCityDaten(ByRef label As Label) As Boolean
        Dim dstmp As DataSet
        Dim ok As Boolean
        Dim id As String
        Dim dt As DataTable
        Dim weiter As Boolean = False

        ok = True
        cityDatenDS = New DataSet
        For i = 0 To downCityDT.Rows.Count - 1
            weiter = False
            id = downCityDT.Rows(i)("id").ToString
            Try
                ' The id is stored as text and converted with CInt here, inside the Try, so a
                ' non-numeric id is handled like a transfer failure.
                dstmp = sy.getWetterdaten(secure.comId, CInt(id), "")
            Catch ex As Exception
                ' Example: if the second of five cities fails, the label shows "2/5 Fehler bei
                ' Übertragung" and then the city name.
                label.Text = (i + 1).ToString + "/" + downCityDT.Rows.Count.ToString + " Fehler bei Übertragung"
                label.Update()
                warten(1)
                label.Text = downCityDT.Rows(i)("name").ToString + " nicht geladen"
                label.Update()
                warten(1)
                If checkOnlineZwischen() = False Then
                    label.Text = "Keine Verbindung zum Internet"
                    label.Update()
                End If
                ok = False
                weiter = True

            End Try
            If Not weiter Then
                label.Text = (i + 1).ToString + "/" + downCityDT.Rows.Count.ToString + " Wetterdaten geladen"
                label.Update()
                If dstmp.DataSetName = "ok" Then
                    ' Table names are city names, so two selected cities with the same name would
                    ' make Tables.Add throw a DuplicateNameException; readStadt, delOfflineCities
                    ' and FastDetailViewWriter later find the tables by these names.
                    dstmp.Tables(0).TableName = downCityDT.Rows(i)("name").ToString
                    dt = dstmp.Tables(0)
                    ' A DataTable can belong to only one DataSet, so clearing dstmp's collection
                    ' detaches the table before it is added to cityDatenDS.
                    dstmp.Tables.Clear()
                    cityDatenDS.Tables.Add(dt)
                Else
                    MsgBox("Fehler bei der Übertragung", MsgBoxStyle.Critical)
                    Return False
                End If
            End If

        Next i
        Try
            cityDatenDS.DataSetName = "cityDatenDS"
            cityDatenDS.AcceptChanges()
            cityDatenDS.WriteXml(pfad & "ddcitys.xml")
            cityDatenDS.WriteXmlSchema(pfad & "ddcitys.xs")

        Catch ex As Exception
            ' Only the writing is guarded, and a write failure returns False even when every
            ' download worked.
            MsgBox("Fehler beim schreiben der Wetterdaten", MsgBoxStyle.Information)

            Return False

        End Try
        Return ok
    End Function


    ''' <summary>
    ''' Walks the tables in cityDatenDS, so getCityDaten or readStadt must have filled it first. Row
    ''' 0 of each table supplies three icon paths and every later row only icon_nachmittag. Each
    ''' path gets backslashes, is checked with istRelativerPfad, and is downloaded and saved under
    ''' pfad only when the file is not there yet, so icons that are already present are not fetched
    ''' again.
    ''' </summary>
    Public Function getCityIcons(ByRef label As Label) As Boolean

        Dim b() As Byte
        Dim weiter As Boolean
        Dim fileIcon As IO.FileInfo
        Dim IconPfad As String
        Dim ok As Boolean

        ok = True

        For i = 0 To cityDatenDS.Tables.Count - 1

            ' Counts seven per table: with two tables the label reads "7/14" and then "14/14".
            label.Text = ((i + 1) * 7).ToString + "/" + (cityDatenDS.Tables.Count * 7).ToString + " Icons gesamt geladen..."
            label.Update()
            For j = 0 To cityDatenDS.Tables(i).Rows.Count - 1

                If (j = 0) Then ''2 icons zu übertragen
                    IconPfad = CStr(cityDatenDS.Tables(i).Rows(j).Item("icon_vormittag"))
                    IconPfad = IconPfad.Replace("/", "\")
                    fileIcon = New IO.FileInfo(pfad & IconPfad)

                    ' A rooted path or one with a dot-only segment is not downloaded at all and
                    ' only clears ok.
                    If Not istRelativerPfad(IconPfad) Then
                        ok = False
                    ElseIf Not fileIcon.Exists Then
                        weiter = False
                        Try
                            b = sy.getFile(secure.comId, IconPfad)
                        Catch ex As Exception
                            label.Text = "Fehler bei Übertragung vom Icon"
                            label.Update()
                            warten(1)
                            label.Text = "Icon: " & IconPfad & " nicht gespeichert"
                            label.Update()
                            warten(1)
                            If checkOnlineZwischen() = False Then
                                label.Text = "Keine Verbindung zum Internet"
                                label.Update()
                            End If
                            weiter = True
                            ok = False
                        End Try
                        If Not weiter Then
                            IconPfad = pfad & IconPfad
                            ' A rejected path, a failed download or a failed save clears ok.
                            If Not saveFile(IconPfad, b) Then ok = False
                        End If

                    End If

                End If
                IconPfad = CStr(cityDatenDS.Tables(i).Rows(j).Item("icon_nachmittag"))
                IconPfad = IconPfad.Replace("/", "\")
                fileIcon = New IO.FileInfo(pfad & IconPfad)
                If Not istRelativerPfad(IconPfad) Then
                    ok = False
                ElseIf Not fileIcon.Exists Then
                    weiter = False
                    Try
                        b = sy.getFile(secure.comId, IconPfad)
                    Catch ex As Exception
                        label.Text = "Fehler bei Übertragung vom Icon"
                        label.Update()
                        warten(1)
                        label.Text = "Icon: " & IconPfad & " nicht gespeichert"
                        label.Update()
                        warten(1)
                        If checkOnlineZwischen() = False Then
                            label.Text = "Keine Verbindung zum Internet"
                            label.Update()
                        End If
                        weiter = True
                        ok = False
                    End Try
                    If Not weiter Then
                        IconPfad = pfad & IconPfad
                        If Not saveFile(IconPfad, b) Then ok = False
                    End If

                End If

                If (j = 0) Then
                    IconPfad = CStr(cityDatenDS.Tables(i).Rows(j).Item("icon_nacht"))
                    IconPfad = IconPfad.Replace("/", "\")
                    fileIcon = New IO.FileInfo(pfad & IconPfad)

                    If Not istRelativerPfad(IconPfad) Then
                        ok = False
                    ElseIf Not fileIcon.Exists Then
                        weiter = False
                        Try
                            b = sy.getFile(secure.comId, IconPfad)

                        Catch ex As Exception
                            label.Text = "Fehler bei Übertragung vom Icon"
                            label.Update()
                            warten(1)
                            label.Text = "Icon: " & IconPfad & " nicht gespeichert"
                            label.Update()
                            warten(1)
                            If checkOnlineZwischen() = False Then
                                label.Text = "Keine Verbindung zum Internet"
                                label.Update()
                            End If
                            weiter = True
                            ok = False
                        End Try
                        If Not weiter Then
                            IconPfad = pfad & IconPfad
                            If Not saveFile(IconPfad, b) Then ok = False
                        End If

                    End If

                End If
                ' Counts three per row against a fixed total of 15: row 0 shows "3/15", row 4
                ' shows "15/15", and a sixth row would show "18/15".
                label.Text = ((j + 1) * 3).ToString + "/" & "15" & " Icons  geladen..."
                label.Update()

            Next j

        Next i
        Return ok


    End Function

    ''' <summary>
    ''' Accepts a path only if it is not rooted and none of its backslash-separated segments
    ''' consists only of spaces and dots. Example: "icons\sun.gif" passes, while "icons\..\sun.gif"
    ''' fails because ".." trims to an empty string. Empty segments from a doubled backslash pass,
    ''' since their length is 0.
    ''' </summary>
    Private Function istRelativerPfad(ByVal relPfad As String) As Boolean
        Dim teil As String
        If Path.IsPathRooted(relPfad) Then
            Return False
        End If
        For Each teil In relPfad.Split("\"c)
            If teil.Length > 0 AndAlso teil.Trim(" "c, "."c).Length = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' FileMode.Create creates or truncates the file, and FileShare.ReadWrite lets others open it
    ''' meanwhile. Any exception, including a missing subfolder in filename, closes the stream and
    ''' returns False, so the target directory must already exist.
    ''' </summary>
    Private Function saveFile(ByVal filename As String, ByVal filedaten() As Byte) As Boolean
        Dim fs As IO.FileStream = Nothing
        Try
            fs = New IO.FileStream(filename, IO.FileMode.Create _
                   , IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Dim bw As New IO.BinaryWriter(fs)
            bw.Write(filedaten)

            bw.Flush()
            bw.Close()
            fs.Close()
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Builds downCityDT from the cityDT rows whose Stadttext equals one of the selected entries,
    ''' in cityDT's row order, and saves it as dcitys.xs and dcitys.xml. When cityDT is Nothing it
    ''' instead reloads the previous selection from those files, and a missing file then throws out
    ''' of this method.
    ''' </summary>
    Public Sub saveCities(ByVal ausgew As ListBox.ObjectCollection)
        Dim stringtmp As String
        Dim new_row As DataRow
        Dim ds As New DataSet
        downCityDT = New DataTable

        If Not cityDT Is Nothing Then
            If downCityDT.Rows.Count > 0 Then
                downCityDT.Rows.Clear()
            Else
                makeTableDownCity()
            End If
            ' A DataRow can be added to a table only once, so a fresh row is created after every
            ' add; the last one is never added.
            new_row = downCityDT.NewRow()

            For i = 0 To cityDT.Rows.Count - 1
                stringtmp = cityDT.Rows(i).Item("Stadttext").ToString
                ' Each match adds a row, so a name selected twice, or a Stadttext found in two
                ' cityDT rows, gives two rows in downCityDT.
                For j = 0 To ausgew.Count - 1
                    If stringtmp = ausgew(j).ToString Then
                        new_row("name") = cityDT.Rows(i).Item("Stadttext")
                        new_row("id") = cityDT.Rows(i).Item("Stadtnr")

                        downCityDT.Rows.Add(new_row)
                        new_row = downCityDT.NewRow
                    End If
                Next j
            Next i
            downCityDT.AcceptChanges()

            ''wirt in xmlDatei fürs Programm
            ds.Tables.Add(downCityDT)
            ds.AcceptChanges()
            ds.WriteXmlSchema(pfad & "dcitys.xs")
            ds.WriteXml(pfad & "dcitys.xml")
        Else
            ds.ReadXmlSchema(pfad & "dcitys.xs")
            ds.ReadXml(pfad & "dcitys.xml")
            downCityDT = ds.Tables(0)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the ListBox overload, for a selection held in an ArrayList.
    ''' </summary>
    Public Sub saveCities(ByVal ausgew As ArrayList)
        Dim stringtmp As String
        Dim new_row As DataRow
        Dim ds As New DataSet
        downCityDT = New DataTable

        If Not cityDT Is Nothing Then
            If downCityDT.Rows.Count > 0 Then
                downCityDT.Rows.Clear()
            Else
                makeTableDownCity()
            End If
            new_row = downCityDT.NewRow()
            For i = 0 To cityDT.Rows.Count - 1
                stringtmp = cityDT.Rows(i).Item("Stadttext").ToString
                For j = 0 To ausgew.Count - 1
                    If stringtmp = ausgew(j).ToString Then
                        new_row("name") = cityDT.Rows(i).Item("Stadttext")
                        new_row("id") = cityDT.Rows(i).Item("Stadtnr")

                        downCityDT.Rows.Add(new_row)
                        new_row = downCityDT.NewRow
                    End If
                Next j
            Next i
            downCityDT.AcceptChanges()

            ''wirt in xmlDatei fürs Programm
            ds.Tables.Add(downCityDT)
            ds.AcceptChanges()

            ds.WriteXmlSchema(pfad & "dcitys.xs")
            ds.WriteXml(pfad & "dcitys.xml")
        Else
            ds.ReadXmlSchema(pfad & "dcitys.xs")
            ds.ReadXml(pfad & "dcitys.xml")
            downCityDT = ds.Tables(0)
        End If
    End Sub
    ''' <summary>
    ''' Both columns are strings, so Stadtnr values are stored as text and getCityDaten converts
    ''' them back with CInt. Any exception, such as a column that already exists, is ignored.
    ''' </summary>
    Private Sub makeTableDownCity()
        Try
            downCityDT.Columns.Add("name", Type.GetType("System.String"))
            downCityDT.Columns.Add("id", Type.GetType("System.String"))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds a single string column "name" to the given table, and errors are ignored.
    ''' </summary>
    Private Sub makeTableDownCityDaten(ByVal dt As DataTable)
        Try
            dt.Columns.Add("name", Type.GetType("System.String"))
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Loads ddcitys.xml into a new DataSet, makes it the shared cityDatenDS and returns one entry
    ''' per table, made of the table name, " - " and Actualized from its first row. A missing file
    ''' or an empty table throws, which shows a message and returns the entries gathered so far.
    ''' </summary>
    Public Function readStadt() As ArrayList
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim aL As New ArrayList
        Dim datumsstring As String
        Try
            ds.ReadXmlSchema(pfad & "ddcitys.xs")
            ds.ReadXml(pfad & "ddcitys.xml")

            ' cityDatenDS is replaced before the loop, so it holds the loaded data even if a later
            ' row fails.
            cityDatenDS = ds
            For i = 0 To ds.Tables.Count - 1
                datumsstring = ds.Tables(i).TableName + " - " + ds.Tables(i).Rows(0).Item("Actualized")
                aL.Add(datumsstring)
            Next
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden", MsgBoxStyle.Critical)
        End Try
        Return aL

    End Function


    ''' <summary>
    ''' Returns the "name" column of dcitys.xml, the saved selection; a missing file gives a message
    ''' and an empty list.
    ''' </summary>
    Public Function readSyncStadt() As ArrayList
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim aL As New ArrayList
        Dim datumsstring As String
        Try
            ds.ReadXmlSchema(pfad & "dcitys.xs")
            ds.ReadXml(pfad & "dcitys.xml")

            For i = 0 To ds.Tables(0).Rows.Count - 1
                datumsstring = ds.Tables(0).Rows(i).Item("name")
                aL.Add(datumsstring)
            Next
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden SYNC", MsgBoxStyle.Critical)
        End Try
        Return aL

    End Function
    ''' <summary>
    ''' True only when ddcitys.xml, dcitys.xml and sonnendaten.xml all exist; the .xs schema files
    ''' that readStadt and FastDetailViewWriter also read are not checked.
    ''' </summary>
    Public Function isSync() As Boolean
        Dim vorhanden As Integer
        Dim fileddcitys As IO.FileInfo
        Dim filedcitys As IO.FileInfo
        Dim filesonnendaten As IO.FileInfo
        vorhanden = 0
        fileddcitys = New IO.FileInfo(pfad & "ddcitys.xml")
        filedcitys = New IO.FileInfo(pfad & "dcitys.xml")
        filesonnendaten = New IO.FileInfo(pfad & "sonnendaten.xml")

        If fileddcitys.Exists Then
            vorhanden = vorhanden + 1
        End If
        If filedcitys.Exists Then
            vorhanden = vorhanden + 1
        End If
        If filesonnendaten.Exists Then
            vorhanden = vorhanden + 1
        End If

        If vorhanden = 3 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Removes the given city names from the selection file dcitys.xml and from the weather file
    ''' ddcitys.xml, and rewrites each file with its schema. The two files are handled in separate
    ''' Try blocks, so a failure on one still lets the other be updated.
    ''' </summary>
    Public Sub delOfflineCities(ByVal aLStadte As ArrayList)
        Dim ds As New DataSet
        Dim ds2 As New DataSet
        Dim dt As New DataTable
        Dim bFertig As Boolean = False
        Dim bDelete As Boolean = False
        Dim stadt As String


        Try
            ds.ReadXmlSchema(pfad & "dcitys.xs")
            ds.ReadXml(pfad & "dcitys.xml")

            i = 0
            j = 0
            ' Ends once as many rows are deleted as names were given, or when the scan reaches the
            ' end. Example with rows X, A, B and names A, B: A is deleted at i=1 (j=1), the scan
            ' restarts, B is deleted at i=1 (j=2), and the loop stops. A name found in two rows
            ' counts twice toward j, so a later name may not be reached.
            While (bFertig = False)

                ' An empty table makes Rows(0) throw, which is caught below and leaves dcitys.xml
                ' unchanged.
                stadt = CStr(ds.Tables(0).Rows(i).Item("name"))
                bDelete = False
                If aLStadte.Contains(stadt) Then
                    ' Rows loaded by ReadXml are in the Added state, so Delete removes them at
                    ' once and shifts later rows. The scan restarts at 0 after each deletion.
                    ds.Tables(0).Rows(i).Delete()
                    j = j + 1
                    bDelete = True
                End If
                If j = aLStadte.Count Then
                    bFertig = True
                End If
                i = i + 1
                If bDelete Then
                    i = 0
                End If
                If i = ds.Tables(0).Rows.Count Then
                    bFertig = True
                End If

            End While

            ds.Tables(0).AcceptChanges()
            ds.AcceptChanges()
            ds.WriteXml(pfad & "dcitys.xml")
            ds.WriteXmlSchema(pfad & "dcitys.xs")

        Catch ex As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler", MsgBoxStyle.Critical)

        End Try
        Try
            ds2.ReadXmlSchema(pfad & "ddcitys.xs")
            ds2.ReadXml(pfad & "ddcitys.xml")

            For i = 0 To aLStadte.Count - 1
                ' A name without a table, such as a city whose download failed, has nothing to
                ' remove.
                If ds2.Tables.Contains(aLStadte(i).ToString) Then ds2.Tables.Remove(aLStadte(i).ToString)
            Next
            ds2.AcceptChanges()
            ds2.WriteXml(pfad & "ddcitys.xml")
            ds2.WriteXmlSchema(pfad & "ddcitys.xs")
        Catch ex As Exception
            MsgBox("Daten nicht vorhanden oder anderer Fehler", MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' For each city in al and each row of its weather table, writes one XML file into the fdv
    ''' subfolder with that row plus sunrise and sunset from the same row index of the city's table
    ''' in sonnendaten.xml. The file name joins the 1-based city position and the 0-based row index,
    ''' so the first city's rows become 10.xml, 11.xml, 12.xml and so on. The four source files are
    ''' checked first, but reading them is outside the Try, so a malformed file throws out of this
    ''' method.
    ''' </summary>
    Public Sub FastDetailViewWriter(ByVal al As ArrayList)
        Dim daten As DataSet
        Dim ds2 As New DataSet
        Dim ds As New DataSet
        Dim tmpDT As New DataTable
        Dim cityDC As DataColumn
        Dim ort As String

        If Not fileExist(pfad & "ddcitys.xs") Then
            MsgBox("Fehler bei Detailberechnung(1): Datei ddcitys.xs fehlt")
            Return
        End If
        If Not fileExist(pfad & "ddcitys.xml") Then
            MsgBox("Fehler bei Detailberechnung(2): Datei ddcitys.xml fehlt")
            Return
        End If
        If Not fileExist(pfad & "sonnendaten.xs") Then
            MsgBox("Fehler bei Detailberechnung(3): Datei sonnendaten.xs fehlt")
            Return
        End If
        If Not fileExist(pfad & "sonnendaten.xml") Then
            MsgBox("Fehler bei Detailberechnung(4): Datei sonnendaten.xml fehlt")
            Return
        End If

        ds.ReadXmlSchema(pfad & "ddcitys.xs")
        ds.ReadXml(pfad & "ddcitys.xml")
        ds2.ReadXmlSchema(pfad & "sonnendaten.xs")
        ds2.ReadXml(pfad & "sonnendaten.xml")

        Try
            ' Column names come from the first table only, and Columns.Add with just a name
            ' creates string columns, so the imported values are stored as text.
            For i = 0 To ds.Tables(0).Columns.Count - 1
                cityDC = ds.Tables(0).Columns(i)
                tmpDT.Columns.Add(cityDC.ColumnName)
            Next
            tmpDT.Columns.Add("sunrise")
            tmpDT.Columns.Add("sunset")

            For i = 0 To al.Count - 1
                ort = al(i).ToString

                ' tmpDT is emptied at the end of each pass, so Rows(0) is always the row just
                ' imported.
                For j = 0 To ds.Tables(ort).Rows.Count - 1
                    tmpDT.ImportRow(ds.Tables(ort).Rows(j))
                    Dim tmp() As String
                    Dim tmp2() As String
                    Dim tage() As String

                    ' Only hours and minutes are kept, so "06:45:12" becomes "06:45"; a value
                    ' without a colon makes tmp(1) fail, which jumps to error (5) and stops the
                    ' remaining cities.
                    tmp = ds2.Tables(ort).Rows(j).Item("sunrise").ToString.Split(":"c)
                    tmpDT.Rows(0).Item("sunrise") = tmp(0) + ":" + tmp(1)
                    tmp2 = ds2.Tables(ort).Rows(j).Item("sunset").ToString.Split(":"c)
                    tmpDT.Rows(0).Item("sunset") = tmp2(0) + ":" + tmp2(1)
                    ' Datum keeps only its text before the first space, with the getWochentag
                    ' result for that text and ", " in front of it.
                    tage = tmpDT.Rows(0).Item("Datum").ToString.Split(" "c)
                    tage(0) = getWochentag(tage(0)) + ", " + tage(0)
                    tmpDT.Rows(0).Item("Datum") = tage(0)
                    tmpDT.Rows(0).Item("icon_vormittag") = tmpDT.Rows(0).Item("icon_vormittag").ToString.Replace("/", "\")
                    tmpDT.Rows(0).Item("icon_nachmittag") = tmpDT.Rows(0).Item("icon_nachmittag").ToString.Replace("/", "\")
                    tmpDT.Rows(0).Item("icon_nacht") = tmpDT.Rows(0).Item("icon_nacht").ToString.Replace("/", "\")

                    daten = New DataSet
                    ' DataSetName is "fdv" plus the same digits as the file name, for example
                    ' "fdv12" for the first city's third row.
                    daten.DataSetName = "fdv" & (i + 1).ToString & j.ToString
                    tmpDT.TableName = ort
                    daten.Tables.Add(tmpDT)
                    daten.AcceptChanges()
                    ' The fdv folder must exist beside the executable, otherwise WriteXml throws
                    ' and the Catch reports error (5).
                    daten.WriteXml(pfad + "fdv\" & (i + 1).ToString & j.ToString & ".xml")
                    ' The row is removed and the table detached from daten so that tmpDT is empty
                    ' again and can join the next DataSet, since a table belongs to only one
                    ' DataSet at a time.
                    tmpDT.Rows(0).Delete()
                    tmpDT.AcceptChanges()
                    daten.Tables.RemoveAt(0)
                Next
            Next

        Catch ex As Exception

            MsgBox("Fehler bei Detailberechnung(5): " + vbCrLf + ex.Message)
        End Try

        ' Only the first three rows of the first city are checked; files for later cities are not.
        If Not fileExist(pfad & "fdv\" & "10.xml") Then
            MsgBox("Fehler bei Detailberechnung(21): Datei 10.xml fehlt")
            Return
        End If
        If Not fileExist(pfad & "fdv\" & "11.xml") Then
            MsgBox("Fehler bei Detailberechnung(22): Datei 11.xml fehlt")
            Return
        End If
        If Not fileExist(pfad & "fdv\" & "12.xml") Then
            MsgBox("Fehler bei Detailberechnung(23): Datei 12.xml fehlt")
            Return
        End If

    End Sub

End Class

Public Class xmlWork
    Dim xmls As System.Xml.XmlTextWriter
    Dim xmlr As System.Xml.XmlTextReader
    Dim pfad As String

    Sub New()
        pfad = Path.GetDirectoryName( _
                     System.Reflection.Assembly.GetExecutingAssembly().Location)
        pfad = pfad & "\"
    End Sub
    Private Function testFile(ByVal file As String) As Boolean
        Dim testfileInfo As IO.FileInfo

        testfileInfo = New IO.FileInfo(pfad & file)
        Return testfileInfo.Exists
    End Function
    ''' <summary>
    ''' Returns the first table of stadtcoord.xml renamed to "ok", or an empty table named "fehler"
    ''' when the file is missing or cannot be read, so callers can tell the cases apart by
    ''' TableName. If the file loads but holds no table, Tables(0) throws inside the Try and the
    ''' result is likewise "fehler".
    ''' </summary>
    Public Function readStadtCoord() As DataTable
        Dim ds As New DataSet
        Try
            If testFile("stadtcoord.xml") Then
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
