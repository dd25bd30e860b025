' Downloads city lists, per-city weather data and icon files from the Sync.Service1 web service
' and stores them beside the assembly, then builds one small XML file per city and day for a
' detail view. The shared tables hand data between steps: readSyncStadt loads downCityDT from
' dcitys.xml, getCityDaten fetches weather for each of its rows into cityDatenDS and writes
' ddcitys.xml, and getCityIcons downloads the icons those rows name. FastDetailViewWriter later
' merges ddcitys.xml with sonnendaten.xml, and isSync reports whether all three data files exist.
Imports System.Data.SqlClient
Imports System.Reflection
Imports syncDLL.secure
Public Class syncStadt
    ''' <summary>
    ''' Shared, so the lists outlive any one instance; they are filled by getCity, readSyncStadt and
    ''' getCityDaten.
    ''' </summary>
    Public Shared cityDS As Data.DataSet
    Public Shared cityDT As Data.DataTable
    Public Shared cityDatenDS As Data.DataSet
    Public Shared cityDatenDT As Data.DataTable
    Public Shared downCityDT As Data.DataTable


    Private pfad As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    Private sy As New Sync.Service1
    Private i As Int32
    Private j As Int32

    Public Sub New()
        pfad += "\"
    End Sub

    Public Function getCity() As Boolean
        Try
            ' A failed service call returns False; a reply whose DataSetName is not "ok" still
            ' returns True but leaves cityDT as an empty table.
            cityDS = sy.getCities(comId)
        Catch ex As Exception
            MsgBox("Stadtliste nicht geladen", MsgBoxStyle.Information)
            Return False
        End Try
        cityDT = New DataTable
        If cityDS.DataSetName = "ok" Then
            cityDT = cityDS.Tables(0)
            cityDT.DefaultView.Sort = "Stadttext"
            cityDT.AcceptChanges()
        End If
        Return True
    End Function
    Public Function getCityDaten() As Boolean
        cityDatenDS = New DataSet()
        ' downCityDT must come from readSyncStadt first; if that read failed it is empty, the loop
        ' does nothing and an empty ddcitys.xml is written.
        For i = 0 To downCityDT.Rows.Count - 1
            Dim id As String = downCityDT.Rows(i)("id").ToString
            Dim ds As Data.DataSet
            Try
                ds = sy.getWetterdaten(comId, id, "")
            Catch ex As Exception
                Return False
            End Try
            ' Any failed call or non-"ok" reply aborts the run before anything is written, so an
            ' existing ddcitys.xml stays as it was.
            If ds.DataSetName = "ok" Then
                ' Each table is named after the row's name column, which FastDetailViewWriter
                ' later uses to find it.
                ds.Tables(0).TableName = downCityDT.Rows(i)("name").ToString
                Dim dt As Data.DataTable
                dt = ds.Tables(0)
                ' The table is detached from the reply dataset first, since a DataTable can belong
                ' to only one DataSet and Add would otherwise throw.
                ds.Tables.Clear()
                cityDatenDS.Tables.Add(dt)
            Else
                MsgBox("Fehler bei der Übertragung", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                Return False
            End If

        Next
        Try
            cityDatenDS.DataSetName = "cityDatenDS"
            cityDatenDS.AcceptChanges()
            cityDatenDS.WriteXml(pfad + "ddcitys.xml")
            cityDatenDS.WriteXmlSchema(pfad + "ddcitys.xs")
        Catch ex As Exception
            MsgBox("Fehler beim schreiben der Wetterdaten", MsgBoxStyle.Information)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Needs cityDatenDS from getCityDaten. Morning and night icons are fetched for the first row
    ''' only, afternoon icons for every row. Files already on disk are skipped. The first failed
    ''' download or save returns False and keeps the files saved so far.
    ''' </summary>
    Public Function getCityIcons() As Boolean
        For i = 0 To cityDatenDS.Tables.Count - 1
            For j = 0 To cityDatenDS.Tables(i).Rows.Count - 1
                Dim filename As String
                If j = 0 Then
                    filename = cityDatenDS.Tables(i).Rows(j)("icon_vormittag")
                    ' Service paths use forward slashes; they become a path relative to pfad
                    ' before the existence check and the download.
                    filename = filename.Replace("/", "\")
                    Dim FI As New System.IO.FileInfo(pfad + filename)
                    If isIconPath(filename) AndAlso Not FI.Exists Then
                        Dim filedaten() As Byte
                        Try
                            filedaten = sy.getFile(comId, filename)
                        Catch ex As Exception
                            Return False
                        End Try
                        filename = pfad + filename
                        If Not saveFile(filename, filedaten) Then Return False
                    End If
                End If
                filename = cityDatenDS.Tables(i).Rows(j)("icon_nachmittag")
                filename = filename.Replace("/", "\")
                Dim FI2 As New System.IO.FileInfo(pfad + filename)
                If isIconPath(filename) AndAlso Not FI2.Exists Then

                    Dim filedaten() As Byte
                    Try
                        filedaten = sy.getFile(comId, filename)
                    Catch ex As Exception
                        Return False
                    End Try
                    filename = pfad + filename
                    If Not saveFile(filename, filedaten) Then Return False
                End If
                If j = 0 Then

                    filename = cityDatenDS.Tables(i).Rows(j)("icon_nacht")
                    filename = filename.Replace("/", "\")
                    Dim FI3 As New System.IO.FileInfo(pfad + filename)
                    If isIconPath(filename) AndAlso Not FI3.Exists Then
                        Dim filedaten() As Byte
                        Try
                            filedaten = sy.getFile(comId, filename)
                        Catch ex As Exception
                            Return False
                        End Try
                        filename = pfad + filename
                        If Not saveFile(filename, filedaten) Then Return False
                    End If
                End If


            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Accepts only relative paths: a colon, a leading backslash or a segment made solely of spaces
    ''' and dots rejects the name. For example icons\sun.png passes, while icons\..\x.png fails
    ''' because .. trims to nothing; empty segments from a doubled backslash are allowed.
    ''' </summary>
    Private Function isIconPath(ByVal filename As String) As Boolean
        If String.IsNullOrEmpty(filename) Then Return False
        If filename.Contains(":") OrElse filename.StartsWith("\") Then Return False
        For Each teil As String In filename.Split("\"c)
            If teil.Length > 0 AndAlso teil.Trim(" "c, "."c).Length = 0 Then Return False
        Next
        Return True
    End Function
    Private Function saveFile(ByVal filename As String, ByVal filedaten() As Byte) As Boolean
        Dim newFile As System.IO.FileStream = Nothing
        Try
            Dim binWriter As System.IO.BinaryWriter
            ' FileMode.Create overwrites an existing file; a missing target folder makes the
            ' constructor throw, so saveFile returns False.
            newFile = New System.IO.FileStream(filename, System.IO.FileMode.Create, _
                    System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite)

            binWriter = New System.IO.BinaryWriter(newFile)
            binWriter.Write(filedaten)
            binWriter.Flush()
            binWriter.Close()
            newFile.Close()
        Catch
            If newFile IsNot Nothing Then newFile.Close()
            Return False
        End Try
        Return True
    End Function
    Private Sub makeTableDownCity()
        Try
            downCityDT.Columns.Add("name", Type.GetType("System.String"))
            downCityDT.Columns.Add("id", Type.GetType("System.String"))
        Catch
        End Try
    End Sub
    Private Sub makeTableDownCityDaten(ByVal dt As Data.DataTable)
        Try
            dt.Columns.Add("name", Type.GetType("System.String"))
        Catch
        End Try
    End Sub
    Public Sub readSyncStadt()
        Dim ds As New Data.DataSet
        ' Reset before reading, so a missing or broken dcitys file leaves an empty table rather
        ' than the previous one.
        downCityDT = New Data.DataTable
        Try
            ds.ReadXmlSchema(pfad + "dcitys.xs")
            ds.ReadXml(pfad + "dcitys.xml")
            downCityDT = ds.Tables(0)
        Catch

        End Try
    End Sub
    Public Function isSync() As Boolean
        Dim i = 0
        ' True only when all three files exist: ddcitys.xml from getCityDaten, dcitys.xml read by
        ' readSyncStadt, and sonnendaten.xml written by sonne.
        Dim FI As New System.IO.FileInfo(pfad + "ddcitys.xml")
        Dim FI2 As New System.IO.FileInfo(pfad + "dcitys.xml")
        Dim FI3 As New System.IO.FileInfo(pfad + "sonnendaten.xml")
        If FI.Exists = True Then
            i += 1
        End If
        If FI2.Exists = True Then
            i += 1
        End If
        If FI3.Exists = True Then
            i += 1
        End If
        If i = 3 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub FastDetailViewWriter(ByVal al As ArrayList)
        Dim ds As New Data.DataSet
        Dim dsTest As Data.DataSet
        Dim dsSonnendaten As New Data.DataSet
        Dim dt As New Data.DataTable
        Dim dc As Data.DataColumn

        If Not helper.fileExist(pfad + "ddcitys.xs") Then
            MsgBox("Fehler bei Detailberechnung(1): Datei ddcitys.xs fehlt")
            Exit Sub
        End If
        If Not helper.fileExist(pfad + "ddcitys.xml") Then
            MsgBox("Fehler bei Detailberechnung(2): Datei ddcitys.xml fehlt")
            Exit Sub
        End If
        If Not helper.fileExist(pfad + "sonnendaten.xs") Then
            MsgBox("Fehler bei Detailberechnung(3): Datei sonnendaten.xs fehlt")
            Exit Sub
        End If
        If Not helper.fileExist(pfad + "sonnendaten.xml") Then
            MsgBox("Fehler bei Detailberechnung(4): Datei sonnendaten.xml fehlt")
            Exit Sub
        End If

        ' These reads lie outside the Try, so a malformed file throws to the caller instead of
        ' showing a message.
        ds.ReadXmlSchema(pfad + "ddcitys.xs")
        ds.ReadXml(pfad + "ddcitys.xml")
        dsSonnendaten.ReadXmlSchema(pfad + "sonnendaten.xs")
        dsSonnendaten.ReadXml(pfad + "sonnendaten.xml")

        Try

            ' The output table takes every column name of the first weather table, plus sunrise
            ' and sunset, as untyped string columns.
            For i = 0 To ds.Tables(0).Columns.Count - 1
                dc = ds.Tables(0).Columns(i)
                dt.Columns.Add(dc.ColumnName)
            Next
            dt.Columns.Add("sunrise")
            dt.Columns.Add("sunset")

            For i = 0 To al.Count - 1
                Dim cityName As String = al(i).ToString
                ' ds.Tables(cityName) gives Nothing for an unknown name, and the resulting
                ' exception is caught below, ending the whole run.
                For j = 0 To ds.Tables(cityName).Rows.Count - 1
                    ' dt holds exactly one row at a time: it is imported here, edited through
                    ' Rows(0), written, then deleted and accepted at the end of the iteration.
                    dt.ImportRow(ds.Tables(cityName).Rows(j))
                    Dim s As String
                    Dim a() As String
                    Dim del(0) As Char
                    del(0) = ":"
                    ' Sun data is matched by row index, so row j of the weather table pairs with
                    ' day j of sonnendaten, which has five rows per city.
                    s = dsSonnendaten.Tables(cityName).Rows(j)("sunrise").ToString
                    a = s.Split(del)
                    ' Only hours and minutes are kept: 06:41:00 becomes 06:41; a value without a
                    ' colon makes a(1) throw.
                    dt.Rows(0)("sunrise") = a(0) & ":" & a(1)
                    s = dsSonnendaten.Tables(cityName).Rows(j)("sunset").ToString
                    a = s.Split(del)
                    dt.Rows(0)("sunset") = a(0) & ":" & a(1)

                    s = dt.Rows(0)("Datum").ToString
                    del(0) = " "
                    a = s.Split(del)

                    ' The text before the first space is kept and prefixed with
                    ' helper.getWochentag of that text and a comma.
                    a(0) = helper.getWochentag(a(0)) & ", " & a(0)
                    dt.Rows(0)("Datum") = a(0)

                    dt.Rows(0)("icon_vormittag") = dt.Rows(0)("icon_vormittag").ToString.Replace("/", "\")
                    dt.Rows(0)("icon_nachmittag") = dt.Rows(0)("icon_nachmittag").ToString.Replace("/", "\")
                    dt.Rows(0)("icon_nacht") = dt.Rows(0)("icon_nacht").ToString.Replace("/", "\")

                    dsTest = New Data.DataSet
                    ' The file name joins the 1-based city index and the row index, so city 2, row
                    ' 3 gives fdv\23.xml; the fdv folder must already exist or WriteXml throws.
                    dsTest.DataSetName = "fdv" & (i + 1).ToString & j.ToString
                    dt.TableName = cityName
                    dsTest.Tables.Add(dt)
                    dsTest.AcceptChanges()
                    dsTest.WriteXml(pfad & "fdv\" & (i + 1).ToString & j.ToString & ".xml")
                    dt.Rows(0).Delete()
                    dt.AcceptChanges()
                    ' Removing the table detaches dt, so it can be added to the next dsTest
                    ' without an exception.
                    dsTest.Tables.RemoveAt(0)
                Next
            Next

        Catch ex As Exception
            MsgBox("Fehler bei Detailberechnung(5): " & vbCrLf & ex.Message)
        End Try

    End Sub
End Class
