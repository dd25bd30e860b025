''' <summary>
''' Utilities for the rest of the program: weekday labels from forecast date strings, pruning old
''' bitmaps from an icon cache tree, registering autoSync.exe with system notification events,
''' cutting city names, busy-waiting, hashing and an online check. Most members are Shared and keep
''' no state; getAnzeigeDate and makeCleanIconCache need an instance. The path-based members use the
''' directory of the executing assembly with a trailing backslash.
''' </summary>
Public Class helper
    Public Function getAnzeigeDate(ByVal datum As String, Optional ByVal voll As Integer = 0) As String
        Dim d As DateTime
        Dim tag, monat, jahr As Integer
        Dim wline As String
        ' Expects day.month.year before the first space, as in "dd.mm.yyyy hh:mm:ss"; a date part
        ' with fewer than two dots or non-numeric pieces throws to the caller.
        Dim temp() As String = datum.Split(" ")
        Dim temp1() As String = temp(0).Split(".")
        jahr = Integer.Parse(temp1(2))
        monat = Integer.Parse(temp1(1))
        tag = Integer.Parse(temp1(0))

        d = New DateTime(jahr, monat, tag)
        ' voll = 1 gives the weekday plus the culture's short date, e.g. "Mo, " followed by that
        ' date; any other value gives only "Mo".
        If voll = 1 Then
            wline = getWochentag(d.DayOfWeek)
            wline &= ", " & d.ToShortDateString
        Else
            wline = getWochentag(d.DayOfWeek)
        End If

        Return wline
    End Function

    ''' <summary>
    ''' Walks the subdirectories of sdir recursively and deletes each .bmp file last written at
    ''' least five days before the start time; files lying directly in sdir are not checked, and an
    ''' error in one directory skips only that directory.
    ''' </summary>
    Public Sub makeCleanIconCache(ByVal sdir As String)
        Dim Eintraege() As String = System.IO.Directory.GetDirectories(sdir)
        'Eintraege enthält jetzt die Einträge
        Dim d As Date = Date.Now
        Dim anzahl As Integer = 5
        For Each Eintrag As String In Eintraege
            Try
                Dim files() As String = System.IO.Directory.GetFiles(Eintrag, "*.bmp")
                Dim s As String
                Try
                    For Each s In files
                        Dim f As New System.IO.FileInfo(s)
                        Dim tag As DateTime
                        Dim zeit, now As Long
                        ' Example: a file written exactly five days ago gives zeit equal to now
                        ' and is deleted, while one written four days ago is kept.
                        tag = f.LastWriteTime.AddDays(anzahl)
                        zeit = tag.Ticks
                        now = d.Ticks
                        If zeit <= now Then f.Delete()
                    Next s
                Catch
                End Try
                makeCleanIconCache(Eintrag)
            Catch
            End Try
        Next Eintrag
    End Sub

    ''' <summary>
    ''' Maps DayOfWeek numbers, 0 for Sunday up to 6, to two-letter German abbreviations; any other
    ''' value returns Nothing.
    ''' </summary>
    Private Function getWochentag(ByVal tag As Integer) As String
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
    ''' Same mapping, but the string is parsed with the current culture first, so an unparsable date
    ''' throws.
    ''' </summary>
    Public Shared Function getWochentag(ByVal datum As String) As String
        Dim d As DateTime = DateTime.Parse(datum)
        Dim w_t As String = ""

        Select Case d.DayOfWeek
            Case DayOfWeek.Sunday 'Sonntag
                w_t = "So"
            Case DayOfWeek.Monday
                w_t = "Mo"
            Case DayOfWeek.Tuesday
                w_t = "Di"
            Case DayOfWeek.Wednesday
                w_t = "Mi"
            Case DayOfWeek.Thursday
                w_t = "Do"
            Case DayOfWeek.Friday
                w_t = "Fr"
            Case DayOfWeek.Saturday
                w_t = "Sa"
        End Select

        Return w_t
    End Function

    Public Shared Sub setAutoRun()
        'Einträge in die Notification einfügen
        Dim notify As New supportDLLc.Notify
        notify.RunAppAtEvent(helper.getPFAD & "autoSync.exe", supportDLLc.NotificationEvent.SystemReset)
        notify.RunAppAtEvent(helper.getPFAD & "autoSync.exe", supportDLLc.NotificationEvent.SystemStateOn)
        notify.RunAppAtEvent(helper.getPFAD & "autoSync.exe", supportDLLc.NotificationEvent.SystemTimeChange)
    End Sub

    Public Shared Sub deleteAutoRun()
        Dim notify As New supportDLLc.Notify
        'Entfernen bei Neustart
        notify.RunAppAtEvent(helper.getPFAD & "autoSync.exe", supportDLLc.NotificationEvent.None)
    End Sub

    Private Shared Function getPFAD() As String
        Dim s As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        s = s & "\"
        Return s
    End Function

    Public Shared Function getOnlyString(ByVal text As String) As String
        ' Cuts at the first hyphen, e.g. "A - B" gives "A"; text without a hyphen is returned
        ' trimmed.
        Dim temp() As String = text.Split("-")

        If temp.Length = 1 Then Return text.Trim
        Return temp(0).Trim
    End Function

    ''' <summary>
    ''' Busy-loops until the rounded elapsed seconds exceed ende; CInt rounds to nearest, so ende =
    ''' 2 ends once about 2.5 seconds have passed. Priority is set back to Normal afterwards,
    ''' whatever it was before.
    ''' </summary>
    Public Shared Sub warten(ByVal ende As Integer)
        Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Lowest
        Dim start As DateTime = System.DateTime.Now
        Dim zeit As Integer = 0

        Do While zeit <= ende
            zeit = CInt(System.DateTime.Now.Subtract(start).TotalSeconds)
        Loop


        Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Normal
    End Sub

    Public Shared Function fileExist(ByVal file As String) As Boolean
        Dim f As New System.IO.FileInfo(file)
        Return f.Exists
    End Function

    Public Shared Function MD5(ByVal text As String) As String
        Dim hash As New syncDLL.hash
        Return hash.MD5Hex(text)
    End Function

    ''' <summary>
    ''' Returns True only when both OnlineLocalDNS and OnlineNew are true; otherwise False, with a
    ''' maintenance message when getOnlineStatus reports "offline", and False for any exception.
    ''' </summary>
    Public Shared Function checkOnlineZwischen() As Boolean

        Dim os As New syncDLL.kommunikation

        Try
            If os.OnlineLocalDNS = True Then
                If os.OnlineNew = True Then
                    Try
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Else 'System offline
                    Try
                        If os.getOnlineStatus = "offline" Then
                            MsgBox("System im Wartungsstatus. Bitte später nochmal probieren", MsgBoxStyle.MsgBoxHelp)
                        End If
                        Return False
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
