' Wraps the wetter3MK key under HKEY_LOCAL_MACHINE, reading and writing run flags, auto-sync
' settings, text colours, the lore-day switch and per-city forecast values. setStadtToReg is the
' main write path: it strips each city name, fills the s, w and numbered icon values for slots 1
' to 3 from syncStadt.cityDatenDS, and then setPluginHohe stores show and hohe, empties unused
' slots and calls LosTage.readLosXML, which may lower hohe again. The integer getters return -1 (0
' for show) when a value is missing or not numeric, because calling ToString on the Nothing that
' GetValue returns throws inside their Try. Most setters ignore errors silently, while the city
' and colour methods show a message box.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Public Class regcom
    ''' <summary>
    ''' Field initializers run before the constructor body, so pfad already holds the directory when
    ''' New appends the backslash.
    ''' </summary>
    Dim reg As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Apps\wetter3MK")
    Dim pfad As String = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

    Public Sub New()
        pfad &= "\"
    End Sub

    Public Sub schreibeREG()
        ' Flush writes pending changes of the key to storage without waiting for the key to close.
        reg.Flush()
    End Sub

    Public Function getIsAnwendungRun() As Integer
        Try
            ' Returns -1 when isRun is missing or not an integer, so callers can tell an unset
            ' flag from a stored 0.
            Return Integer.Parse(reg.GetValue("isRun").ToString)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Sub setIsAnwendungRun(ByVal wert As Integer)
        Try
            reg.SetValue("isRun", wert)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub setIsSyncRun(ByVal wert As Integer)
        Try
            reg.SetValue("isSyncRun", wert)
        Catch ex As Exception
        End Try
    End Sub

    Public Function getIsSyncRun() As Integer
        Try
            Return Integer.Parse(reg.GetValue("isSyncRun").ToString)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Function getAutoSyncEinstellung() As Integer
        Try
            Return Integer.Parse(reg.GetValue("autosync").ToString)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Sub setAutoSyncEinstellung(ByVal wert As Integer)
        Try
            ' Changing the auto-sync setting also resets both counters to 0 and autosyncTime to
            ' "00:00:00".
            reg.SetValue("autosync", wert)
            reg.SetValue("autosyncAnzahl", 0)
            reg.SetValue("autosyncAnzahl1", 0)
            reg.SetValue("autosyncTime", "00:00:00")
        Catch ex As Exception
        End Try
    End Sub


    Public Sub setStadtToReg(ByVal stadt As ArrayList)
        Dim stadte As New ArrayList
        Dim sync As New ConfigSave

        Try
            ' List index i becomes slot i + 1 inside setStadtReg. getOnlyString cuts at the first
            ' hyphen, e.g. "Ulm - BW" becomes "Ulm", and the result must equal a table name in
            ' cityDatenDS or that slot is left unwritten.
            For i As Integer = 0 To stadt.Count - 1
                setStadtReg(helper.getOnlyString(stadt(i).ToString), i)
                stadte.Add(helper.getOnlyString(stadt(i).ToString))
            Next

            ' The count of cities picks the height; with more than three entries no slot is
            ' emptied and hohe is restored after readLosXML.
            setPluginHohe(stadt.Count)
            sync.writeToStadtXML(stadte)
        Catch ex As Exception
            MsgBox("FEHLER REG: Allg001 " & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Function getAnzahlFromReg() As Integer
        Try
            ' Returns 0 when show is missing or not numeric, which setPluginHohe treats like any
            ' count outside 1 to 3.
            Return Integer.Parse(reg.GetValue("show").ToString)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub setPluginHohe()
        ' Recomputes the height from the stored city count, for callers that have no city list at
        ' hand.
        setPluginHohe(getAnzahlFromReg)
    End Sub

    Private Sub setPluginHohe(ByVal anzahl As Integer)
        Dim hohe As Integer
        Dim losTag As New LosTage

        Try
            Dim add As Integer = 0
            ' The extra 20 matches the 20 that LosTage.writeLosToReg takes off on a day with no
            ' entry. Example: two cities with lore days on give hohe = 97 + 20 = 117; if today has
            ' no line, readLosXML leaves 97.
            If getShowLostage() = True Then add += 20
            If anzahl = 1 Then
                hohe = 50 + add
                reg.SetValue("hohe", hohe)
                hohe = 1
                reg.SetValue("show", hohe)
                ' With one city, slots 2 and 3 are emptied so values left from an earlier, larger
                ' selection do not remain.
                setStadtLeerReg(2)
                setStadtLeerReg(3)
            End If
            If anzahl = 2 Then
                hohe = 97 + add
                reg.SetValue("hohe", hohe)
                hohe = 2
                reg.SetValue("show", hohe)
                setStadtLeerReg(3)
            End If
            If anzahl = 3 Then
                hohe = 145 + add
                reg.SetValue("hohe", hohe)
                hohe = 3
                reg.SetValue("show", hohe)
            End If

            ' Must run after "hohe" is written. When today has no lore line, readLosXML takes 20
            ' off that height again, so any other count puts back the height it found.
            Dim vorher As Object = reg.GetValue("hohe")
            If getShowLostage() Then losTag.readLosXML()
            If (anzahl < 1 OrElse anzahl > 3) AndAlso vorher IsNot Nothing Then reg.SetValue("hohe", vorher)

        Catch ex As Exception
            MsgBox("Fehler beim Schreiben Reg: setHohe")
        End Try

    End Sub

    ''' <summary>
    ''' Empties slot 2 or 3: its title s2 or s3, the five weekday values w21 to w25 or w31 to w35,
    ''' and the seven icon values numbered 8 to 14 or 15 to 21; any other pos writes nothing.
    ''' </summary>
    Private Sub setStadtLeerReg(ByVal pos As Integer)
        Dim temp As String = ""
        Try
            If pos = 2 Then
                reg.SetValue("s2", temp)
                reg.SetValue("w21", temp)
                reg.SetValue("w22", temp)
                reg.SetValue("w23", temp)
                reg.SetValue("w24", temp)
                reg.SetValue("w25", temp)
                pos = 8
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                ' pos goes back to 2 so the following pos = 3 test fails and slot 3 is left alone.
                pos = 2
            End If
            If pos = 3 Then
                reg.SetValue("s3", temp)
                reg.SetValue("w31", temp)
                reg.SetValue("w32", temp)
                reg.SetValue("w33", temp)
                reg.SetValue("w34", temp)
                reg.SetValue("w35", temp)
                pos = 15
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos += 1
                reg.SetValue(pos.ToString, temp)
                pos = 3
            End If
        Catch ex As Exception
            MsgBox("Allgemeiner Fehler beim Schreiben der Registrie")
        End Try

        temp = Nothing
    End Sub

    ''' <summary>
    ''' Writes one city into slot pos + 1: s gets the title, w1 the weekday and full date of row 0,
    ''' w2 to w5 the weekdays of rows 1 to 4, and seven icon paths go to numbered values. The table
    ''' needs at least five rows with Datum and the icon columns; any exception here ends the
    ''' application after a message.
    ''' </summary>
    Private Sub setStadtReg(ByVal stadt As String, ByVal pos As Integer)
        Dim temp As String
        Dim h As New helper
        Dim i As Integer

        Try
            For i = 0 To syncStadt.cityDatenDS.Tables.Count - 1
                If stadt = syncStadt.cityDatenDS.Tables(i).TableName Then
                    pos += 1
                    reg.SetValue("s" & pos.ToString, "Wetter in " & syncStadt.cityDatenDS.Tables(i).TableName)
                    temp = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(0).Item("Datum").ToString, 1)
                    reg.SetValue("w" & pos.ToString & "1", temp)
                    temp = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(1).Item("Datum"), 0)
                    reg.SetValue("w" & pos.ToString & "2", temp)
                    temp = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(2).Item("Datum"), 0)
                    reg.SetValue("w" & pos.ToString & "3", temp)
                    temp = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(3).Item("Datum"), 0)
                    reg.SetValue("w" & pos.ToString & "4", temp)
                    temp = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(4).Item("Datum"), 0)
                    reg.SetValue("w" & pos.ToString & "5", temp)
                    'Start Icon setzen
                    If pos = 2 Then pos = 8
                    If pos = 3 Then pos = 15
                    ' Row 0 supplies morning, afternoon and night icons, rows 1 to 4 only the
                    ' afternoon icon; each relative path is prefixed with the program directory
                    ' and forward slashes become backslashes, e.g. "icons/a.bmp" becomes the
                    ' directory plus "icons\a.bmp".
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(0).Item("icon_vormittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(0).Item("icon_nachmittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(0).Item("icon_nacht").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(1).Item("icon_nachmittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(2).Item("icon_nachmittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(3).Item("icon_nachmittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    pos += 1
                    temp = pfad & syncStadt.cityDatenDS.Tables(i).Rows(4).Item("icon_nachmittag").ToString
                    temp = temp.Replace("/", "\")
                    reg.SetValue(pos.ToString, temp)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben Reg: StadtReg " & temp & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        i = 0
        temp = Nothing
    End Sub

    Public Sub setNewData()
        Try
            ' Sets the newdata flag to 1; no member of regcom resets it.
            reg.SetValue("newdata", 1)
        Catch
        End Try
    End Sub

    Public Sub setColorToReg(ByVal farbe() As TextFarben)
        Dim i As Integer
        Try
            'Add Version 2.1 für Farbspeicherung an/aus
            If TextFarben.status = False Then
                i = 0
                reg.SetValue("farbe", i)
                Exit Try
            Else
                i = 1
                reg.SetValue("farbe", i)
            End If
            ' Prefixes fu, ft and fl belong to entries 0, 1 and 2; suffixes 1 to 3 hold red, green
            ' and blue.
            reg.SetValue("fu1", farbe(0).rot)
            reg.SetValue("fu2", farbe(0).gruen)
            reg.SetValue("fu3", farbe(0).blau)

            reg.SetValue("ft1", farbe(1).rot)
            reg.SetValue("ft2", farbe(1).gruen)
            reg.SetValue("ft3", farbe(1).blau)

            reg.SetValue("fl1", farbe(2).rot)
            reg.SetValue("fl2", farbe(2).gruen)
            reg.SetValue("fl3", farbe(2).blau)
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben der Farbinformationen")
        End Try

        i = 0
    End Sub

    Public Function getColorFromReg() As TextFarben()
        ' The declaration creates four slots, 0 to 3, but only 0 to 2 are filled; on a read error
        ' the array is returned with the remaining slots still Nothing.
        Dim farben(3) As TextFarben

        Try
            farben(0) = New TextFarben
            ' As a side effect this sets the shared TextFarben.status: 0 means off, any other
            ' number on.
            Dim wert As Integer = Integer.Parse(reg.GetValue("farbe").ToString)
            If wert = 0 Then
                TextFarben.status = False
            Else
                TextFarben.status = True
            End If
            farben(0).rot = Integer.Parse(reg.GetValue("fu1").ToString)
            farben(0).gruen = Integer.Parse(reg.GetValue("fu2").ToString)
            farben(0).blau = Integer.Parse(reg.GetValue("fu3").ToString)

            farben(1) = New TextFarben
            farben(1).rot = Integer.Parse(reg.GetValue("ft1").ToString)
            farben(1).gruen = Integer.Parse(reg.GetValue("ft2").ToString)
            farben(1).blau = Integer.Parse(reg.GetValue("ft3").ToString)

            farben(2) = New TextFarben
            farben(2).rot = Integer.Parse(reg.GetValue("fl1").ToString)
            farben(2).gruen = Integer.Parse(reg.GetValue("fl2").ToString)
            farben(2).blau = Integer.Parse(reg.GetValue("fl3").ToString)
        Catch ex As Exception
            MsgBox("Schwerer Fehler beim Farbauslesen.")
        End Try

        Return farben
    End Function

    Public Sub setShowLostage(ByVal status As Boolean)
        Dim i As Integer
        Dim temp As String = ""

        Try
            ' Toggling always empties both stored lines; showlos 1 means on and 2 means off.
            reg.SetValue("losline1", temp)
            reg.SetValue("losline2", temp)

            If status Then
                i = 1
                reg.SetValue("showlos", i)
            Else
                i = 2
                reg.SetValue("showlos", i)
            End If
        Catch ex As Exception
            MsgBox("Schwerer Fehler : SetLostage")
        End Try


    End Sub

    Public Function getShowLostage() As Boolean
        Dim i As Integer

        Try
            i = Integer.Parse(reg.GetValue("showlos").ToString)
            ' Only 2 counts as off, so 1 and the 0 written by LosTage both read as on; a missing
            ' or non-numeric value shows a message and returns False.
            If i = 2 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Auslesen der Lostage!")
            Return False
        End Try
    End Function

End Class
