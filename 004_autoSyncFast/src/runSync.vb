' Runs one automatic weather sync. goAllSync first calls runSystemCheck, which checks the
' configured schedule, that the application is not running, that a user is registered, that
' ssd.isSync holds, and then connectivity. It then downloads city data, stores the city list and
' sun times, and walks five ski regions for snow data. The regcom registry wrapper is the shared
' state. Its run flag is 1 while a sync is underway and is reset to 0 on the failure and finish
' paths, and the day and count it stores decide what the next schedule check allows.
Imports autoSyncFast.syncStadt
Imports autoSyncFast.sonne
Imports autoSyncFast.gdata
Public Class runSync
    Dim reg As registrieren
    Private regcom As New regcom
    Dim ssd As syncStadt
    ''' <summary>
    ''' Written by testeOnline and read by runSystemCheck straight after it to decide whether the
    ''' communication test runs.
    ''' </summary>
    Private isOnline As Boolean
    Sub New()
        reg = New registrieren
        ssd = New syncStadt
        isOnline = False
    End Sub
#Region "Sicherheitstests"
    ''' <summary>
    ''' Busy-waits by polling the clock at lowest thread priority instead of sleeping.
    ''' </summary>
    Private Sub warten(ByVal ende As Integer)
        Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Lowest
        Dim JetztZeit = Date.Now
        Dim ergebnisZeit As Integer = 0
        While ergebnisZeit <= ende
            ' The Double seconds are rounded into an Integer, so for ende = 2 the loop ends only
            ' once elapsed time rounds to 3, about two and a half seconds.
            ergebnisZeit = Date.Now.Subtract(JetztZeit).TotalSeconds
        End While
        ' Leaves the thread at BelowNormal whatever its priority was before.
        Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.BelowNormal

    End Sub
    Private Function testeOnline() As Boolean
        ' The three waits add roughly seven to eight seconds before any network test.
        warten(2)
        warten(2)
        Dim k As New syncDLL.kommunikation
        warten(2)
        Try

            isOnline = k.OnlineLocalDNS
            If isOnline Then
                ' OnlineNew is tried only after the local DNS test passes; any exception counts as
                ' offline.
                isOnline = k.OnlineNew
            End If
        Catch ex As Exception
            isOnline = False
            Return False
        End Try
        Return isOnline
    End Function
    Private Function testeRegistriert() As Boolean
        Dim conf As New ConfigSave
        conf.readUserData()
        ' Reads user data first, then treats a set newUser flag as not registered.
        If newUser = True Then Return False
        Return True
    End Function
    Private Function testeAnwendungNichtRun() As Boolean
        ' Only a stored value of 0 lets the sync go ahead.
        If regcom.getIsAnwendungRun = 0 Then Return True
        Return False
    End Function
    Private Function testeKommunikation() As Boolean
        Dim k As New syncDLL.kommunikation
        ' AndAlso skips reg.StartCom when the local DNS test fails.
        Return k.OnlineLocalDNS AndAlso reg.StartCom
    End Function
    Private Function testeIsSync() As Boolean
        Return ssd.isSync
    End Function
    Private Function testeSyncTyp() As Boolean
        Dim nu = Date.Now
        Dim letzterSyncTag As Integer
        Dim tempDay As Integer
        ' 0 never syncs, 1 syncs when more than 15 minutes have passed, 2 syncs once per day, and
        ' 3 syncs morning and afternoon. Any other value falls out of the Select and returns
        ' False.
        Dim einstellung As Integer = regcom.getAutoSyncEinstellung

        Try
            Select Case einstellung
                Case 0
                    Return False
                Case 1
                    regcom.schreibeREG()
                    ' Stored as "dayOfYear:hour:minute"; a parse failure lands in the Catch and
                    ' returns False.
                    Dim times() As String = regcom.getSyncTime.Split(":"c)
                    tempDay = Integer.Parse(times(0))
                    'Zeit Prüfung
                    If nu.DayOfYear = tempDay Then
                        Dim ustd As Integer = Integer.Parse(times(1))
                        If nu.Hour = ustd Then
                            Dim umin As Integer = Integer.Parse(times(2))
                            Dim minus As Integer = Math.Abs(umin - nu.Minute)
                            ' Example: stored "120:9:10", now day 120 at 9:20 gives 10, so no
                            ' sync. At 9:30 it gives 20, so the time "120:9:30" is stored and the
                            ' sync runs.
                            If minus > 15 Then
                                regcom.setSyncTime(nu.DayOfYear.ToString & ":" & nu.Hour.ToString & ":" & nu.Minute.ToString)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            regcom.setSyncTime(nu.DayOfYear.ToString & ":" & nu.Hour.ToString & ":" & nu.Minute.ToString)
                            Return True
                        End If
                    Else
                        regcom.setSyncTime(nu.DayOfYear.ToString & ":" & nu.Hour.ToString & ":" & nu.Minute.ToString)
                        Return True
                    End If
                Case 2
                    ' Holds the day of the month of the last successful sync, written by
                    ' setNormalStatus(1).
                    letzterSyncTag = regcom.getSyncAnzahl
                    If letzterSyncTag = nu.Day Then
                        Return False
                    Else
                        Return True
                    End If
                Case 3
                    letzterSyncTag = regcom.getSyncAnzahl
                    If letzterSyncTag <> nu.Day Then
                        ' A new day clears today's count; the stored day changes only after a
                        ' successful sync.
                        regcom.setSyncAnzahl1(0)
                    End If
                    Dim syncsHeute As Integer = regcom.getSyncAnzahl1
                    ' Example: count 1 at 17:00 passes the second branch; after that sync succeeds
                    ' the count is 2 and further runs wait. Hours 13 to 15 never sync.
                    If nu.Hour <= 12 And syncsHeute = 0 Then
                        Return True
                    ElseIf nu.Hour >= 16 And Not syncsHeute = 2 Then
                        Return True
                    Else
                        Return False
                    End If
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function runSystemCheck() As Boolean
        Try
            ' Cleared first so a check that fails early leaves no stale running flag.
            regcom.setIsSyncRun(0)
            If Not testeSyncTyp() Then Return False
            If Not testeAnwendungNichtRun() Then Return False
            If Not testeRegistriert() Then Return False
            If Not testeIsSync() Then Return False
            ' Marked as running before the slow online test, so another start sees a sync in
            ' progress.
            regcom.setIsSyncRun(1)
            If Not testeOnline() Then
                Return False
            End If
            ' testeOnline returned True here, so isOnline is set and the communication test always
            ' runs on this path.
            If isOnline Then
                Dim kom As Boolean = testeKommunikation()
                If Not kom Then Return False
            End If
        Catch ex As Exception
            regcom.setIsSyncRun(0)
            Return False
        End Try
        Return True

    End Function

#End Region
    Public Sub goAllSync()
        If Not runSystemCheck() Then
            regcom.setIsSyncRun(0)
            Exit Sub
        End If
        Dim conf As New ConfigSave
        Dim stadtlist As New ArrayList
        Dim erfolg As Boolean = True
        Dim sonnenberechnung As New sonne
        Dim sn As New syncSnow
        Try
            regcom.setIsSyncRun(1)
            ssd.readSyncStadt()
            regcom.setIsSyncRun(1)
            ' If the city download fails, nothing is written and the success count is not raised,
            ' so the schedule allows another try.
            erfolg = ssd.getCityDaten
            If erfolg = False Then
                setNormalStatus()
                MsgBox("Beim Wetterautosync sind Fehler aufgetreten, bitte manuell syncen. Es kann zu Anzeigeproblemen kommen", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                Exit Sub
            End If
            regcom.setIsSyncRun(1)
            stadtlist.Clear()
            ' The list is reread from XML after the download, so the registry and sun times use
            ' the new data.
            stadtlist = conf.readFromStadtXML
            regcom.schreibeREG()
            regcom.setStadtToReg(stadtlist)
            'Berechne Sonnenzeiten des letzten syncs

            sonnenberechnung.berechneSonneMulti(stadtlist)

            'Calls before new Arraylists are generated
            ssd.FastDetailViewWriter(stadtlist)
            stadtlist.Clear()

            gdata.initWerte()
            stadtlist = conf.readFromSchneeXML
            If stadtlist.Count <> 0 Then
                ' Sets gdata.skilandIndex for each of the five regions; one failed region does not
                ' stop the others.
                For i = 0 To 4
                    gdata.skilandIndex = i
                    stadtlist.Clear()
                    stadtlist = sn.readSchneeRegionSync(gdata.skiland(gdata.skilandIndex))
                    sn.saveSchneeRegionSync(stadtlist)
                    If Not sn.getSchneeDaten Then erfolg = False
                Next
                stadtlist.Clear()
                stadtlist = conf.readFromSchneeXML
                regcom.setSchneeToReg(stadtlist)
                sn.FastDetailViewWriter(stadtlist)
            End If
            ' setLog swallows its own errors, so a failed log entry does not block the success
            ' status. A failed snow download counts no success, so settings 2 and 3 try again.
            setLog()
            setNormalStatus(If(erfolg, 1, 0))
        Catch ex As Exception
            setNormalStatus()
        End Try

    End Sub
    Private Sub setNormalStatus(Optional ByVal typ As Integer = 0)
        Dim nu = Date.Now
        Try
            ' Only a successful run records today's day and raises the count used by settings 2
            ' and 3.
            If typ = 1 Then
                regcom.setSyncAnzahl(nu.Day)
                regcom.setSyncAnzahl1(regcom.getSyncAnzahl1 + 1)
            End If
            regcom.setIsSyncRun(0)
            regcom.setNewData()
            regcom.schreibeREG()
        Catch ex As Exception
            regcom.setIsSyncRun(0)
            regcom.schreibeREG()
        End Try

    End Sub
    Private Sub setLog()
        Dim k As New syncDLL.kommunikation
        Try
            ' Logs the user, the current schedule setting and VERSION.
            k.setLogEintrag(user, "AutoSync Typ " & regcom.getAutoSyncEinstellung.ToString, VERSION)
        Catch ex As Exception

        End Try
    End Sub

End Class
