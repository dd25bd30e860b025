' Finds directories holding weather data, turns the weather bitmap file names in them into city
' records, and hands those records out as an array. sucher first fills its directory list, either
' by a recursive scan from the root that is saved through ConfigSave or by loading the saved list.
' Building then walks that list, fills three parallel lists per directory, and writes one stadt
' per city into the fixed array ci. The shared field stadt.anzahl holds the index of the last
' filled slot, not a count, so consumers loop from 0 to it inclusive. Because each build empties
' the directory list, the paths must be searched or loaded again before the next build.
Imports System.IO


''' <summary>
''' One city record: name and land taken from the file name, the directory it came from, the newest
''' file time as DateTime ticks, and precomputed weekday labels in indexer slots 1 to 5.
''' </summary>
Public Class stadt

    ''' <summary>
    ''' Index of the last valid slot in sucher's city array, rewritten by each build; it is 0 both
    ''' for one city and for the empty placeholder record.
    ''' </summary>
    Public Shared anzahl As Integer

    ''' <summary>
    ''' Ticks of the newest write time; 0 means no date and makes both date functions return an
    ''' empty string.
    ''' </summary>
    Private datumVal As Long
    Private pfadVal As String
    Private nameVal As String
    Private landVal As String
    ''' <summary>
    ''' Upper bound 5 gives six slots, 0 to 5; sucher fills only 1 to 5, so slot 0 stays Nothing.
    ''' </summary>
    Private datumValW(5) As String
    Private datumValStr As String


    ''' <summary>
    ''' Result is the weekday abbreviation, a comma and the short date in the current culture's
    ''' format, for example "Mi, " followed by the date when datum falls on a Wednesday.
    ''' </summary>
    Public Function getHeuteDatum() As String

        Dim dateTimeH As New DateTime(datumVal)
        Dim str As String = ""
        If datumVal > 0 Then
            str = getWochentag(dateTimeH.DayOfWeek)
            str = str & ", " & dateTimeH.ToShortDateString
        End If
        getHeuteDatum = str
    End Function

    ''' <summary>
    ''' Only the weekday of the date tagePlus days after datum is returned, with no date part; a
    ''' Friday with tagePlus 2 gives "So".
    ''' </summary>
    Public Function getVorschauDatum(ByVal tagePlus As Integer) As String
        Dim dateTimeH As New DateTime(datumVal)
        Dim str As String = ""
        If datumVal > 0 Then
            dateTimeH = dateTimeH.AddDays(tagePlus)
            str = getWochentag(dateTimeH.DayOfWeek)
        End If
        getVorschauDatum = str
    End Function

    ''' <summary>
    ''' Maps DayOfWeek values 0 (Sunday) to 6 (Saturday) to German two-letter abbreviations; any
    ''' other value leaves the result Nothing.
    ''' </summary>
    Private Function getWochentag(ByVal tag As Integer) As String
        Select Case tag
            Case 0
                getWochentag = "So"
            Case 1
                getWochentag = "Mo"
            Case 2
                getWochentag = "Di"
            Case 3
                getWochentag = "Mi"
            Case 4
                getWochentag = "Do"
            Case 5
                getWochentag = "Fr"
            Case 6
                getWochentag = "Sa"
        End Select
    End Function

    Public Sub New()
    End Sub

    Public Property datum() As Long
        Get
            Return datumVal
        End Get
        Set(ByVal Value As Long)
            datumVal = Value
        End Set
    End Property
    Public Property pfad() As String
        Get
            Return pfadVal
        End Get
        Set(ByVal Value As String)
            pfadVal = Value
        End Set
    End Property

    Public Property name() As String
        Get
            Return nameVal
        End Get
        Set(ByVal Value As String)
            nameVal = Value
        End Set
    End Property
    Public Property land() As String
        Get
            Return landVal
        End Get
        Set(ByVal Value As String)
            landVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer over the six label slots; an index outside 0 to 5 raises
    ''' IndexOutOfRangeException from the array.
    ''' </summary>
    Default Public Property datumW(ByVal index As Integer) As String
        Get
            Return datumValW(index)
        End Get
        Set(ByVal Value As String)
            datumValW(index) = Value
        End Set
    End Property

End Class

Public Class stadtWork

    ''' <summary>
    ''' Compares the trimmed name of every slot from 0 to stadt.anzahl inclusive with the first
    ''' space-separated word of name, so ci must hold objects up to that index; a match combines the
    ''' record's pfad and name into one path string.
    ''' </summary>
    Public Sub deleteStadt(ByVal name As String, ByVal ci As stadt())

        Dim zz As Integer

        'Trim entfernt alle leadings an den Enden des übergebenen Strings
        Dim suchbegriff() As String = name.Split(" ")
        'nur der erste Teil des Strings wird verwendet
        Dim suchName As String = Trim(suchbegriff(0))

        Dim stadtdateiPfadName As String

        For zz = 0 To stadt.anzahl

            If Trim(ci(zz).name) = suchName Then
                stadtdateiPfadName = ci(zz).pfad & ci(zz).name
            End If

        Next

    End Sub

End Class

'Hier wird das Suchergebnis gehalten und zurückgeliefert
Public Class sucher

    ''' <summary>
    ''' Parallel lists for one directory: the same index refers to one city's name, its newest ticks
    ''' and its land.
    ''' </summary>
    Dim dateiListeBMP As ArrayList
    ''' <summary>
    ''' Filled by the scan or the config load and emptied at the end of every build.
    ''' </summary>
    Dim pfadListe As ArrayList
    Dim datumListe As ArrayList
    Dim landListe As ArrayList
    Dim ciListe As ArrayList
    ''' <summary>
    ''' The same array object is returned by both getters and overwritten on each build; slots past
    ''' stadt.anzahl keep records from earlier builds.
    ''' </summary>
    Dim ci() As stadt

    Public Sub New()
        ReDim ci(0 To 999) 'max. 1000 städte sind möglich
        ciListe = New ArrayList
        dateiListeBMP = New ArrayList
        pfadListe = New ArrayList
        datumListe = New ArrayList
        landListe = New ArrayList

    End Sub

    ''' <summary>
    ''' Accepts a bitmap only if a file with the same base name and extension asc or ov2 lies beside
    ''' it, then records its directory once. True means the directory was newly added, so the caller
    ''' stops scanning it; a known directory or a missing companion gives False and the next bitmap
    ''' is tried.
    ''' </summary>
    Private Function insertFiles(ByVal file As String) As Boolean
        Dim relFileName, relFileName1 As String
        Dim fInfo, fInfoO, fInfoA As System.IO.FileInfo

        fInfoO = New FileInfo(file)
        Try
            ' Cutting three characters keeps the dot: x.bmp becomes "x." and the companions
            ' checked are x.asc and x.ov2.
            relFileName = fInfoO.FullName.Substring(0, fInfoO.FullName.Length - 3) 'alles bis auf die Dateiendung
            relFileName1 = relFileName & "asc"
            Dim relFileName2 As String = relFileName & "ov2"
            fInfo = New System.IO.FileInfo(relFileName1)
            fInfoA = New System.IO.FileInfo(relFileName2)
            If fInfoA.Exists Or fInfo.Exists Then
                fInfoO = New FileInfo(file)
                Dim pfadNeu As String = fInfoO.DirectoryName
                If Not pfadListe.Contains(pfadNeu) Then
                    pfadListe.Add(pfadNeu)
                    Return True
                End If

            End If
        Catch
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Depth-first walk: each subdirectory's bitmaps are tested before recursing into it; an
    ''' exception such as denied access skips that subdirectory and its whole subtree.
    ''' </summary>
    Private Sub searchWetterFilesPfad(ByVal sdir As String)
        Dim dirArr() As String
        Dim files() As String
        dirArr = System.IO.Directory.GetDirectories(sdir)
        For Each d As String In dirArr
            Try
                ' Exact string comparison, so only the top-level \Windows folder of the root scan
                ' is skipped.
                If d <> "\Windows" Then
                    files = System.IO.Directory.GetFiles(d, "*°Wetter°*.bmp")
                    Try
                        For Each f As String In files
                            If insertFiles(f) Then Exit For
                        Next
                    Catch
                    End Try
                    searchWetterFilesPfad(d)
                End If
            Catch
                'exception, zugriff verweigert o.ä., einfach ignorieren
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Scans from the root, saves the found directories through ConfigSave, then returns their
    ''' count.
    ''' </summary>
    Public Function WetterDateienPfadSuchen() As Integer
        Dim configS As New ConfigSave
        Dim fileStr As String = "\"
        searchWetterFilesPfad(fileStr)

        configS.writeToConfigXML(pfadListe)
        Return pfadListe.Count
    End Function

    ''' <summary>
    ''' Replaces the directory list with the saved one instead of scanning.
    ''' </summary>
    Public Function wetterDateienPfadLaden() As Integer
        Dim configS As New ConfigSave
        pfadListe = configS.readFromConfigXML
        Return pfadListe.Count
    End Function

    Public Function wetterStadteAnzeigeLaden() As ArrayList
        Dim configS As New ConfigSave
        wetterStadteAnzeigeLaden = New ArrayList
        wetterStadteAnzeigeLaden = configS.readFromStadtXML
    End Function

    ''' <summary>
    ''' Writes the cities of all directories back to back into ci. After the inner For, j equals
    ''' that directory's city count, so cZ advances by exactly it: 3 cities fill slots 0 to 2 and cZ
    ''' becomes 3, then 2 more fill slots 3 and 4 and stadt.anzahl ends at 4. More than 1000 cities
    ''' end in the error message.
    ''' </summary>
    Private Sub makeStadtDaten()
        Dim pfadSearch As String
        Dim k, j, cZ As Integer

        j = 0
        cZ = 0
        k = 0

        Try
            For Each pfadSearch In pfadListe
                searchWetterFilesDaten(pfadSearch)
                For j = 0 To dateiListeBMP.Count - 1
                    ci(j + cZ) = New stadt
                    k = k + 1
                    ci(j + cZ).name = dateiListeBMP(j)
                    ci(j + cZ).land = landListe(j)
                    ci(j + cZ).datum = datumListe(j)
                    ci(j + cZ).pfad = pfadSearch
                    ' Slot 1 gets today's weekday and date, slots 2 to 5 the weekdays of the
                    ' following four days.
                    ci(j + cZ).datumW(1) = ci(j + cZ).getHeuteDatum
                    ci(j + cZ).datumW(2) = ci(j + cZ).getVorschauDatum(1)
                    ci(j + cZ).datumW(3) = ci(j + cZ).getVorschauDatum(2)
                    ci(j + cZ).datumW(4) = ci(j + cZ).getVorschauDatum(3)
                    ci(j + cZ).datumW(5) = ci(j + cZ).getVorschauDatum(4)
                    stadt.anzahl = j + cZ
                Next
                cZ = cZ + j
            Next
            ' With no city at all, slot 0 becomes an empty record so loops from 0 to stadt.anzahl
            ' still find an object.
            If k = 0 Then
                ci(0) = New stadt
                stadt.anzahl = 0
            End If
        Catch
            MsgBox("Fehler beim Aufbereiten der Stadtdaten. 01")
        End Try

        dateiListeBMP.Clear()
        landListe.Clear()
        datumListe.Clear()
        ' Emptying pfadListe is why the paths must be loaded again before the next build.
        pfadListe.Clear()
    End Sub

    ''' <summary>
    ''' Keeps one record per name and land pair, the one with the newest datum, and copies the
    ''' survivors to the front of ci. Example: Nord/AA with ticks 100 from directory P and Nord/AA
    ''' with ticks 200 from Q leave one entry with pfad Q, and stadt.anzahl becomes 0.
    ''' </summary>
    Private Sub makeStadtDatenOD()
        Dim ciK(0 To 999) As stadt

        Dim key As Boolean = True
        Dim i, c, g As Integer
        Dim istIndex As Integer = -1

        i = 0
        c = 0
        g = 0

        'in ci() befinden sich alle vorhandenen städte daten
        makeStadtDaten()
        'daher ist jetzt nur noch Ordnung notwendig
        Try
            For i = 0 To stadt.anzahl 'alle vorhandenen werden durchlaufen

                ' A match with a newer date sets istIndex for replacement; a match with an equal
                ' or older date sets key False and drops the record, so the first of equal dates
                ' wins.
                For c = 0 To g - 1 'gehe durch die neuen städte, die durch Ordnung herauskommen sollen und prüfe ob der abgearbeitete datensatz,
                    'bereits vorhanden ist. Wenn er bereits vorhanden ist setze das key-flag = false damit er nicht erneut eingefügt wird
                    istIndex = -1
                    If ci(i).name = ciK(c).name And ci(i).land = ciK(c).land Then
                        key = False
                        If ci(i).datum > ciK(c).datum Then 'True wenn neues datum größer
                            key = True
                            istIndex = c 'der schon vorhandene wird an dieser stelle überschrieben
                            Exit For
                        Else
                            key = False
                            Exit For
                        End If
                    Else
                        key = True 'bis jetzt immer eindeutig
                    End If
                Next
                ' Appends only when nothing matched; with g at 0 the inner loop is skipped and key
                ' still holds its initial True.
                If key And istIndex = -1 Then
                    ciK(g) = New stadt
                    ciK(g).name = ci(i).name
                    ciK(g).land = ci(i).land
                    ciK(g).datum = ci(i).datum
                    ciK(g).pfad = ci(i).pfad
                    ciK(g).datumW(1) = ci(i).datumW(1)
                    ciK(g).datumW(2) = ci(i).datumW(2)
                    ciK(g).datumW(3) = ci(i).datumW(3)
                    ciK(g).datumW(4) = ci(i).datumW(4)
                    ciK(g).datumW(5) = ci(i).datumW(5)
                    g = g + 1
                ElseIf istIndex > -1 Then
                    ciK(istIndex).datum = ci(i).datum
                    ciK(istIndex).pfad = ci(i).pfad
                    ciK(istIndex).datumW(1) = ci(i).datumW(1)
                    ciK(istIndex).datumW(2) = ci(i).datumW(2)
                    ciK(istIndex).datumW(3) = ci(i).datumW(3)
                    ciK(istIndex).datumW(4) = ci(i).datumW(4)
                    ciK(istIndex).datumW(5) = ci(i).datumW(5)

                End If
            Next

            ' Overwrites the fields of the objects already in ci(0) to ci(g - 1) instead of
            ' placing new objects there.
            For i = 0 To g - 1
                ci(i).name = ciK(i).name
                ci(i).land = ciK(i).land
                ci(i).datum = ciK(i).datum
                ci(i).pfad = ciK(i).pfad
                ci(i).datumW(1) = ciK(i).datumW(1)
                ci(i).datumW(2) = ciK(i).datumW(2)
                ci(i).datumW(3) = ciK(i).datumW(3)
                ci(i).datumW(4) = ciK(i).datumW(4)
                ci(i).datumW(5) = ciK(i).datumW(5)
            Next
            stadt.anzahl = g - 1
        Catch
            MsgBox("Fehler beim Aufbereiten der Stadtdaten. 02")
        End Try
    End Sub

    ''' <summary>
    ''' Each call rebuilds from pfadListe, so a reference returned earlier sees the new contents.
    ''' </summary>
    Public Function getCityDaten() As stadt()
        makeStadtDaten()
        Return ci
    End Function


    Public Function getCityDatenOD() As stadt()
        makeStadtDatenOD()
        Return ci
    End Function

    ''' <summary>
    ''' Two passes over one directory: first one entry per distinct city name from the weather
    ''' bitmaps, with ticks 0 and the land from the file name; then, for each city, the newest
    ''' LastWriteTime among files of any extension named with °Wetter°, the city and °.
    ''' </summary>
    Private Sub searchWetterFilesDaten(ByVal sdir As String)
        Dim files() As String
        Dim datei, stadtStr As String
        Dim dFile As System.IO.FileInfo
        dateiListeBMP.Clear()
        datumListe.Clear()

        landListe.Clear()

        Try
            'erzeuge die städtenamen über die bilddateien
            files = System.IO.Directory.GetFiles(sdir, "*°Wetter°*.bmp")
            For Each f As String In files
                datei = f
                dFile = New System.IO.FileInfo(datei)
                stadtStr = getCityName(dFile.Name)
                If Not dateiListeBMP.Contains(stadtStr) Then

                    dateiListeBMP.Add(stadtStr)
                    datumListe.Add(0)
                    landListe.Add(getLandName(dFile.Name))
                End If
            Next
            'jetzt wird nach dem neuesten datei datum gesucht

            Dim lLong As Long
            Dim j As Integer = 0
            Dim rT As DateTime
            For Each s As String In dateiListeBMP
                stadtStr = s
                ' Spaces go back to ° to match file names; the trailing ° in the pattern also
                ' matches names where °in° follows the city.
                stadtStr = stadtStr.Replace(" ", "°")
                files = System.IO.Directory.GetFiles(sdir, "*°Wetter°" & stadtStr & "°*.*")
                For Each f As String In files
                    datei = f
                    dFile = New System.IO.FileInfo(datei)
                    rT = dFile.LastWriteTime
                    lLong = rT.Ticks
                    If datumListe(j) < lLong Then
                        datumListe(j) = lLong
                    End If
                Next
                j = j + 1
            Next
        Catch
            ' The lists keep what was collected before the error, and the caller still builds
            ' records from them.
            MsgBox("Fehler beim Zugriff auf Städte. Setup neu ausführen oder Speicherkarte wieder einlegen.")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the part before the first °; AA°Wetter°Nord°1.bmp gives AA.
    ''' </summary>
    Private Function getLandName(ByVal dateiname As String) As String
        Dim s As Integer
        s = dateiname.IndexOf("°")
        s = s + 1
        Return dateiname.Substring(0, s - 1)
    End Function

    ''' <summary>
    ''' Drops everything up to the second °, then the last ° and what follows, cuts at °in° and
    ''' turns the remaining ° into spaces. AA°Wetter°Neu°Stadt°1.bmp gives Neu°Stadt, then Neu
    ''' Stadt; AA°Wetter°Nord°in°Ost°1.bmp gives Nord°in°Ost, then Nord|Ost, then Nord.
    ''' </summary>
    Private Function getCityName(ByVal dateiname As String) As String
        Dim s As Integer
        s = dateiname.IndexOf("°")
        s = s + 1
        dateiname = dateiname.Substring(s, dateiname.Length - s)

        s = dateiname.IndexOf("°")
        s = s + 1
        dateiname = dateiname.Substring(s, dateiname.Length - s)

        s = dateiname.LastIndexOf("°")
        dateiname = dateiname.Substring(0, s)
        dateiname = dateiname.Replace("°in°", "|")
        s = dateiname.IndexOf("|")
        Dim sStr As String
        If s <> -1 Then
            sStr = dateiname.Substring(0, s)
        Else
            sStr = dateiname
        End If
        'hier werden die "°" wieder durch spaces ersetzt
        sStr = sStr.Replace("°", " ")
        Return sStr
    End Function
End Class
