' Formatting and file helpers used by regcom when it writes values to the registry. They turn
' "day.month.year time" stamps into two-letter German weekday abbreviations and shorten German
' wind directions to compass letters. They also pad text with trailing spaces into fixed-width
' columns and build bitmap paths under a static folder. makeCleanIconCache recursively deletes
' stale bitmaps, and warten is a busy-wait delay. Most members are Shared, but getAnzeigeDate and
' makeCleanIconCache need an instance, which is why regcom creates one with New helper.
Imports System.IO

Public Class helper
    '14.07.2004

#Region " Public Funktionen"
    ''' <summary>
    ''' Keeps only the text before the first space and reads it as day.month.year. It returns the
    ''' weekday abbreviation, and when voll is 1 it appends ", " and the short date in the current
    ''' culture. Any other voll value gives the weekday only.
    ''' </summary>
    Public Function getAnzeigeDate(ByVal datum As String, Optional ByVal voll As Int32 = 0) As String
        Dim arr() As String
        ' 03.06.2004 08:43 Uhr 
        'Tag/Monat/jahr
        arr = datum.Split(New Char() {" "c})
        ' A date part with fewer than three dot-separated pieces throws IndexOutOfRangeException
        ' here, and a non-numeric piece throws FormatException in the Parse calls below.
        arr = arr(0).Split(New Char() {"."c})
        Dim jahr As Int32 = Integer.Parse(arr(2))
        Dim monat As Int32 = Integer.Parse(arr(1))
        Dim tag As Int32 = Integer.Parse(arr(0))

        ' The DateTime constructor throws ArgumentOutOfRangeException for impossible combinations,
        ' such as day 31 in a 30-day month.
        Dim tg As DateTime = New DateTime(jahr, monat, tag)
        Dim tgstamp As String
        ' tgstamp  = Wochentag, Datum
        If voll = 1 Then
            tgstamp = getWochentag(tg.DayOfWeek)
            tgstamp = tgstamp & ", " & tg.ToShortDateString()
        Else
            tgstamp = getWochentag(tg.DayOfWeek)
        End If

        Return tgstamp
    End Function
    ''' <summary>
    ''' Only the subdirectories of sdir are scanned, so bitmaps lying directly in sdir are never
    ''' checked. A .bmp file is deleted once its last write time plus five days is at or before the
    ''' moment this call started. Each recursive call takes its own Now.
    ''' </summary>
    Public Sub makeCleanIconCache(ByVal sdir As String)
        ' Es wird im icon Cache Ordner gelöscht!!
        Dim sDirs() As String = System.IO.Directory.GetDirectories(sdir)
        ' The time is captured once per call, so every file in this level is compared against the
        ' same instant even if deleting takes a while.
        Dim jetztzeit As DateTime = Date.Now
        Dim maxlaufzeit As Int32 = 5
        Dim file As FileInfo
        Dim sfile() As String
        Dim modDs As DateTime
        Dim msdate As Long
        Dim jetzt As Long
        For Each subDir As String In sDirs
            Try
                ' zuerst die files in dieser dir löschen
                sfile = System.IO.Directory.GetFiles(subDir, "*.bmp")
                ' If one file fails to delete, the remaining files of that folder are skipped, but
                ' the recursion into its subfolders still runs. The outer Try skips a subfolder
                ' whose file listing fails.
                Try
                    For Each dotBMP As String In sfile
                        file = New FileInfo(dotBMP)
                        modDs = file.LastWriteTime
                        ' Worked example: a file written six days before the call gives a modDs
                        ' one day in the past, so it is deleted. A file written two days before
                        ' gives a modDs three days ahead, so it is kept.
                        modDs = modDs.AddDays(maxlaufzeit)
                        ' maxlaufzeit aufaddieren, datum mit jetzt vergleichen
                        msdate = modDs.Ticks
                        jetzt = jetztzeit.Ticks
                        ' Because the comparison is <=, a file exactly five days old counts as
                        ' expired.
                        If msdate <= jetzt Then
                            ' löschen     
                            file.Delete()
                        End If
                    Next
                Catch
                End Try
                ' Dann die nächste suchebene öffnen
                makeCleanIconCache(subDir)
            Catch
            End Try
        Next subDir
    End Sub
    ''' <summary>
    ''' Maps the numeric DayOfWeek value (0 is Sunday up to 6 is Saturday) to a German abbreviation.
    ''' Any value outside 0 to 6 falls through the Select and returns Nothing.
    ''' </summary>
    Private Function getWochentag(ByVal tag As Int32) As String
        'Sun = 0,
        'Mon = 1,
        'Tue = 2,
        'Wed = 3,
        'Thu = 4,
        'Fri = 5,
        'Sat = 6
        Select Case tag
            Case 0
                Return "So"
            Case 1
                Return "Mo"
            Case 2
                Return "Di"
            Case 3
                Return "Mi"
            Case 4
                Return "Do"
            Case 5
                Return "Fr"
            Case 6
                Return "Sa"
        End Select
    End Function
    ''' <summary>
    ''' DateTime.Parse uses the current culture, so how the text is read depends on machine
    ''' settings. Text that cannot be parsed throws FormatException.
    ''' </summary>
    Public Shared Function getWochentag(ByVal datum As String) As String
        Dim dat As DateTime = DateTime.Parse(datum)
        Dim ret As String = ""

        Select Case dat.DayOfWeek
            Case DayOfWeek.Sunday
                ret = "So"
            Case DayOfWeek.Monday
                ret = "Mo"
            Case DayOfWeek.Tuesday
                ret = "Di"
            Case DayOfWeek.Wednesday
                ret = "Mi"
            Case DayOfWeek.Thursday
                ret = "Do"
            Case DayOfWeek.Friday
                ret = "Fr"
            Case DayOfWeek.Saturday
                ret = "Sa"
        End Select
        Return ret

    End Function
    ''' <summary>
    ''' Returns the folder of the running assembly with a trailing backslash, the same value that
    ''' regcom builds in its constructor.
    ''' </summary>
    Private Shared Function getPFAD() As String
        Dim ret As String = ""
        ret = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ret = ret & "\"
        Return ret
    End Function
    ''' <summary>
    ''' Returns the trimmed text before the first hyphen. For example, "Region A - 1200m" gives
    ''' "Region A". Text without a hyphen is simply trimmed, and text that starts with a hyphen
    ''' gives "".
    ''' </summary>
    Public Shared Function getOnlyString(ByVal text As String) As String
        Dim arr() As String
        arr = text.Split(New Char() {"-"c})
        If arr.Length = 1 Then
            Return text.Trim
        Else
            Return arr(0).Trim
        End If

    End Function
    ''' <summary>
    ''' Spins at lowest thread priority until the elapsed seconds, rounded by CInt, exceed ende,
    ''' then sets the priority to Normal no matter what it was before. CInt uses banker's rounding,
    ''' so with ende = 2 the loop ends just after 2.5 seconds, and with ende = 0 just after 0.5
    ''' seconds.
    ''' </summary>
    Public Shared Sub warten(ByVal ende As Integer)
        System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Lowest
        Dim dt As DateTime = DateTime.Now
        Dim wert As Integer = 0
        While (wert <= ende)
            Dim ts As TimeSpan = DateTime.Now.Subtract(dt)
            wert = CInt(ts.TotalSeconds)
        End While
        System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Normal
    End Sub
    ''' <summary>
    ''' FileInfo.Exists is False when the path names a directory instead of a file.
    ''' </summary>
    Public Shared Function fileExist(ByVal file As String) As Boolean
        Dim fi As New FileInfo(file)
        fileExist = fi.Exists
    End Function
    ''' <summary>
    ''' Takes the second-to-last backslash segment of fpfad, which is the folder that holds the
    ''' bitmap. For example, "C:\x\sun\a.bmp" with pfad "D:\app\" gives "D:\app\static\sun.bmp". A
    ''' path with no backslash makes the index -1 and throws. pfad must already end with a
    ''' backslash.
    ''' </summary>
    Public Shared Function staticPfad(ByVal fpfad As String, ByVal pfad As String) As String
        Dim ar() As String
        Dim file As String
        ar = fpfad.Split(New [Char]() {"\"c})
        file = ar(ar.Length - 2) ' immer vorletze Eintrag aus array (vor name.bmp)
        file = pfad & "static\" & file & ".bmp"
        Return file
    End Function
    ''' <summary>
    ''' Pads texts of length 3 to 6 to seven characters. For example, "8/-2" (4 characters) becomes
    ''' "8/-2" followed by three spaces. Shorter or longer texts come back unchanged, which shifts
    ''' any following columns.
    ''' </summary>
    Public Shared Function addLeer7(ByVal text As String) As String
        Select Case text.Length()
            Case 3
                text = text & "    "
            Case 4
                text = text & "   "
            Case 5
                text = text & "  "
            Case 6
                text = text & " "


        End Select

        Return text
    End Function
    ''' <summary>
    ''' Pads lengths 0 to 7 to eight characters, so an empty value still fills a full column. Texts
    ''' of eight characters or more are returned as they are.
    ''' </summary>
    Public Shared Function addLeer8(ByVal text As String) As String
        Select Case text.Length()
            Case 0
                text = text & "        "
            Case 1
                text = text & "       "
            Case 2
                text = text & "      "
            Case 3
                text = text & "     "
            Case 4
                text = text & "    "
            Case 5
                text = text & "   "
            Case 6
                text = text & "  "
            Case 7
                text = text & " "

        End Select

        Return text
    End Function


    ''' <summary>
    ''' Matching is case-insensitive after trimming. Only the hyphenated compound forms are
    ''' recognised, so "nordost" or any unknown text returns "".
    ''' </summary>
    Public Shared Function getShortWind(ByVal text As String) As String
        text = text.Trim
        text = text.ToLower
        Select Case text
            Case "nord"
                Return "N"
            Case "ost"
                Return "O"
            Case "süd"
                Return "S"
            Case "west"
                Return "W"
            Case "nord-ost"
                Return "NO"
            Case "nord-west"
                Return "NW"
            Case "süd-west"
                Return "SW"
            Case "süd-ost"
                Return "SO"
        End Select
        Return ""

    End Function
#End Region

End Class
