' Wraps one registry key under LocalMachine, which is opened or created when a regcom is built.
' The simple getters parse stored values and fall back to -1, 0 or "00:00:00" on any error, and
' the setters swallow errors. setStadtToReg and setSchneeToReg flatten the city tables in
' syncStadt.cityDatenDS and the snow tables from syncSnow into numbered values: titles, date
' labels, bitmap paths under the program folder's static subfolder, and padded text columns.
' schreibeREG flushes all pending writes.
Imports System.IO
Imports Microsoft.Win32
Imports System.Data

Imports System.Collections


Public Class regcom
    ''' <summary>
    ''' The key is created in the field initializer, so constructing a regcom throws if the key
    ''' cannot be opened for writing. Each instance holds its own handle.
    ''' </summary>
    Dim reg As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Apps\wetter3MK")
    Private pfad As String
    Dim h As New helper
    Public Sub New()
        ' The executable's folder with a trailing backslash; every bitmap path written below is
        ' built on it.
        pfad = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        pfad = pfad & "\"
    End Sub

    Public Function getIsAnwendungRun() As Int32
        Try
            ' GetValue returns Nothing for a missing value, so ToString throws and the Catch turns
            ' both a missing value and a non-integer value into -1.
            Return Integer.Parse(reg.GetValue("isRun").ToString)
        Catch ex As Exception

            Return -1
        End Try

    End Function
    Public Function getSyncTime() As String
        Try
            Return reg.GetValue("autosyncTime").ToString
        Catch ex As Exception
            ' Returned when the value is missing or unreadable.
            Return "00:00:00"
        End Try
    End Function
    Public Sub setSyncTime(ByVal wert As String)
        Try
            reg.SetValue("autosyncTime", wert)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub setIsSyncRun(ByVal wert As Int32)
        Try
            ' An Int32 argument is stored as a DWORD value.
            reg.SetValue("isSyncRun", wert)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getIsSyncRun() As Int32
        Try
            Return Integer.Parse(reg.GetValue("isSyncRun").ToString)
        Catch ex As Exception

            Return -1
        End Try

    End Function
    Public Function getSyncAnzahl() As Int32
        Try
            ' autosyncAnzahl and autosyncAnzahl1 are independent counters, and a missing or
            ' invalid value reads as 0.
            Return Integer.Parse(reg.GetValue("autosyncAnzahl").ToString)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Function getSyncAnzahl1() As Int32
        Try
            Return Integer.Parse(reg.GetValue("autosyncAnzahl1").ToString)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Sub setSyncAnzahl(ByVal wert As Int32)
        Try
            reg.SetValue("autosyncAnzahl", wert)
        Catch ex As Exception
            
        End Try
    End Sub
    Public Sub setSyncAnzahl1(ByVal wert As Int32)
        Try
            reg.SetValue("autosyncAnzahl1", wert)
        Catch ex As Exception

        End Try
    End Sub
    Public Function getAutoSyncEinstellung() As Int32
        Try
            Return Integer.Parse(reg.GetValue("autosync").ToString)
        Catch ex As Exception
            ' -1 separates "not set or unreadable" from any number actually stored.
            Return -1
        End Try

    End Function
    ' Schnee - Teil Registry ############################################
    Public Sub setSchneeToReg(ByVal schnee As ArrayList)
        Try
            If schnee.Count <> 0 Then
                Dim i As Integer
                ' A single syncSnow is shared for all regions. List index i becomes slot i + 1
                ' inside setSchneeReg, and each name is cut at its first hyphen before the lookup.
                Dim ssn As New syncSnow
                For i = 0 To schnee.Count - 1
                    setSchneeReg(helper.getOnlyString(schnee.Item(i).ToString), i, ssn)

                Next i
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For one region it writes ssN (the name), swN (four text columns) and five spN bitmap paths.
    ''' An empty table leaves that slot untouched, and any failure shows a message box after the
    ''' earlier values were already written.
    ''' </summary>
    Public Sub setSchneeReg(ByVal region As String, ByVal pos As Integer, ByVal ssn As syncSnow)
        Dim sdt As DataTable
        Dim wert As String
        Try
            pos = pos + 1
            sdt = ssn.getSchneeDaten(region)
            If sdt.Rows.Count = 0 Then Exit Sub
            wert = sdt.TableName

            reg.SetValue("ss" & pos.ToString, helper.getSchneeNameOrt(wert))
            wert = ""
            ' swN holds mountain snow height, valley snow height, open lifts and last snowfall,
            ' each padded to eight characters. A value longer than eight shifts the columns after
            ' it.
            wert = helper.addLeer8(sdt.Rows(0).Item("snowheight_mountain").ToString)
            wert = wert & helper.addLeer8(sdt.Rows(0).Item("snowheight_valley").ToString)
            wert = wert & helper.addLeer8(sdt.Rows(0).Item("lifts_open").ToString)
            wert = wert & helper.addLeer8(helper.getAnzeigeDateSnow(sdt.Rows(0).Item("snow_lastfall").ToString))
            reg.SetValue("sw" & pos.ToString, wert)
            'setze die icons
            If pos = 2 Then pos = 6
            ' Icon numbering: slot 1 uses sp1 to sp5, slot 2 is moved to sp6 to sp10, and slot 3
            ' to sp11 to sp15. The remap to 6 cannot trigger the check for 3, so the two lines
            ' never chain.
            If pos = 3 Then pos = 11
            ' 1 schneeverhältnisse
            wert = helper.getSnowCondFile(sdt.Rows(0).Item("snow_cond").ToString)
            ' The snow-condition bitmap is taken from static\snow. The next four icons are the
            ' fixed snow picture, the run condition, the ski lift and the last-snowfall picture,
            ' each one value number higher.
            wert = pfad & "static\snow\" & wert & ".bmp"
            reg.SetValue("sp" & pos.ToString, wert)
            pos = pos + 1
            'pic default
            wert = "schnee"
            wert = pfad & "static\snow\" & wert & ".bmp"
            reg.SetValue("sp" & pos.ToString, wert)
            pos = pos + 1
            'runs cond
            wert = helper.getRunsCondFile(sdt.Rows(0).Item("runs_cond").ToString)
            wert = pfad & "static\snow\" & wert & ".bmp"
            reg.SetValue("sp" & pos.ToString, wert)
            pos = pos + 1
            ' icon skilift
            wert = "skilift"
                wert = pfad & "static\snow\" & wert & ".bmp"
                reg.SetValue("sp" & pos.ToString, wert)
                pos = pos + 1
                ' letzter schneefall
                wert = "letzterschneefall"
                wert = pfad & "static\snow\" & wert & ".bmp"
                reg.SetValue("sp" & pos.ToString, wert)

        Catch ex As Exception
            MsgBox("Fehler beim Schreiben Reg: SchneeReg " & wert & vbCrLf & ex.Message)
        End Try

    End Sub
    ' Wetter -- Teil Registry ############################################
    Public Sub setStadtToReg(ByVal stadt As ArrayList)
        ' List index i becomes 0-based pos, which setStadtReg turns into slot i + 1. An empty list
        ' writes nothing.
        Dim i As Integer
        For i = 0 To stadt.Count - 1
            setStadtReg(stadt.Item(i).ToString, i)
        Next i
        i = 0
    End Sub
    ''' <summary>
    ''' Writes only for the first table in cityDatenDS whose name equals stadt exactly, and does
    ''' nothing if none matches. The table needs at least five rows; fewer throws after some values
    ''' were already written and shows a message box.
    ''' </summary>
    Private Sub setStadtReg(ByVal stadt As String, ByVal pos As Integer)
        Dim h As New helper
        Dim i As Integer
        Dim wert As String
        Dim aktpos As Integer = pos
        Try
            For i = 0 To syncStadt.cityDatenDS.Tables.Count - 1
                If stadt = syncStadt.cityDatenDS.Tables(i).TableName Then
                    pos = pos + 1
                    reg.SetValue("s" & pos.ToString, "Wetter in " & syncStadt.cityDatenDS.Tables(i).TableName)
                    'setze alle Datumswerte
                    If pos = 1 Then
                        ' The date labels w11 to w15 are written only for slot 1, from that city's
                        ' five rows. The first label also includes the date (voll = 1), the others
                        ' only the weekday.
                        wert = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(0).Item("Datum").ToString, 1)
                        reg.SetValue("w11", wert)
                        wert = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(1).Item("Datum"))
                        reg.SetValue("w12", wert)
                        wert = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(2).Item("Datum"))
                        reg.SetValue("w13", wert)
                        wert = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(3).Item("Datum"))
                        reg.SetValue("w14", wert)
                        wert = h.getAnzeigeDate(syncStadt.cityDatenDS.Tables(i).Rows(4).Item("Datum"))
                        reg.SetValue("w15", wert)
                    End If
                    'setze die icons
                    If pos = 2 Then pos = 8
                    ' The icon value names are bare numbers: slot 1 uses 1 to 7, slot 2 uses 8 to
                    ' 14 and slot 3 uses 15 to 21. They hold the morning, afternoon and night
                    ' icons of row 0, then the afternoon icons of rows 1 to 4.
                    If pos = 3 Then pos = 15
                    ' 1 Wettervormittag = pos
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(0).Item("WetterVormittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 2 wetternachmittag 1
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(0).Item("WetterNachmittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 3 wetternacht 1
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(0).Item("WetterNacht_neu").ToString
                    ' Only the night icon comes from static\night; all the others come from
                    ' static\day.
                    wert = pfad & "static\night\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 4 wetternachmittag 2
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(1).Item("WetterNachmittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 5 wetternachmittag 3
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(2).Item("WetterNachmittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 6 wetternachmittag 4
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(3).Item("WetterNachmittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    pos = pos + 1
                    ' 7 wetternachmittag 5
                    wert = syncStadt.cityDatenDS.Tables(i).Rows(4).Item("WetterNachmittag_neu").ToString
                    wert = pfad & "static\day\" & wert & ".bmp"
                    reg.SetValue(pos.ToString, wert)
                    ' Werte extra setzen in anderen Keys 
                    setWetterDatenNeu(i, aktpos)
                    Exit Sub
                End If
            Next i
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben Reg: StadtReg " & wert & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Writes heuteN from row 0 and vwertN from rows 1 to 4 under the same 1-based slot number that
    ''' setStadtReg used for sN.
    ''' </summary>
    Private Sub setWetterDatenNeu(ByVal stadtNr As Integer, ByVal pos As Integer)
        ' pos für den key setzen
        pos = pos + 1
        Try
            Dim wert As String = ""
            wert = syncStadt.cityDatenDS.Tables(stadtNr).Rows(0).Item("Temperatur_Max").ToString
            wert = wert & "/" & syncStadt.cityDatenDS.Tables(stadtNr).Rows(0).Item("Temperatur_Min").ToString
            wert = wert & " | " & syncStadt.cityDatenDS.Tables(stadtNr).Rows(0).Item("Regen").ToString & "%"
            wert = wert & " | " & helper.getShortWind(syncStadt.cityDatenDS.Tables(stadtNr).Rows(0).Item("Windrichtung").ToString)
            ' Example: max 21, min 12, rain 30 and wind "Süd-West" give "21/12 | 30% | SW".
            reg.SetValue("heute" & pos.ToString, wert)
            wert = ""
            ' Four max/min pairs, each padded by addLeer7 to seven characters, so a pair such as
            ' "8/-2" occupies a fixed-width column.
            wert = wert & helper.addLeer7(syncStadt.cityDatenDS.Tables(stadtNr).Rows(1).Item("Temperatur_Max").ToString & "/" & syncStadt.cityDatenDS.Tables(stadtNr).Rows(1).Item("Temperatur_Min").ToString)
            wert = wert & helper.addLeer7(syncStadt.cityDatenDS.Tables(stadtNr).Rows(2).Item("Temperatur_Max").ToString & "/" & syncStadt.cityDatenDS.Tables(stadtNr).Rows(2).Item("Temperatur_Min").ToString)
            wert = wert & helper.addLeer7(syncStadt.cityDatenDS.Tables(stadtNr).Rows(3).Item("Temperatur_Max").ToString & "/" & syncStadt.cityDatenDS.Tables(stadtNr).Rows(3).Item("Temperatur_Min").ToString)
            wert = wert & helper.addLeer7(syncStadt.cityDatenDS.Tables(stadtNr).Rows(4).Item("Temperatur_Max").ToString & "/" & syncStadt.cityDatenDS.Tables(stadtNr).Rows(4).Item("Temperatur_Min").ToString)
            reg.SetValue("vwert" & pos.ToString, wert)
        Catch ex As Exception
            MsgBox("Fehler in Modul setWetterdatenNeu : " & ex.ToString)
        End Try
    End Sub
    Public Sub setNewData()
        Try
            ' Sets the newdata flag to 1 to mark that fresh values were written.
            reg.SetValue("newdata", 1)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub schreibeREG()
        ' The setters do not flush by themselves; RegistryKey.Flush writes the key's pending
        ' changes to disk.
        reg.Flush()

    End Sub

End Class
