''' <summary>
''' Reads a "show" setting from a registry key under LocalMachine and, when it is not "0", walks
''' numbered registry values holding file paths in groups of seven. For each group it takes the
''' newest write time among existing files and stores a weekday-and-date string plus the next four
''' weekday names under "w&lt;group&gt;1" to "w&lt;group&gt;5". Main fills the shared key field that
''' readFiles uses, so it must run first.
''' </summary>
Module Module1
    Dim reg As Microsoft.Win32.RegistryKey
    Dim da As Date

    Sub Main()
        Try
            ' CreateSubKey opens or creates the key; if that fails, the program ends without
            ' output.
            reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Apps\wetter2MK")
        Catch
            Exit Sub
        End Try
        Dim t As String
        t = reg.GetValue("show", "0").ToString
        If t <> "0" Then
            readFiles()
        End If
        t = Nothing
        da = Nothing
        reg = Nothing
    End Sub

    Sub readFiles()
        Dim t As Integer
        Dim s As String
        Dim d0 As Long = 0, d As Long
        Dim finfo As IO.FileInfo
        Dim i As Integer
        Dim ct As Integer = 1
        Try
            t = Integer.Parse(reg.GetValue("show").ToString)
            ' "show" counts weeks: 1, 2 and 3 become 7, 14 and 21 steps, and any other number is
            ' used as the step count itself.
            If t = 1 Then t = 7
            If t = 2 Then t = 14
            If t = 3 Then t = 21

            For i = 1 To t
                ' A key without a path is passed over, and a failing step is skipped; the loop
                ' carries on with the next one.
                Try
                    ' Only indices divisible by 3 are read as paths, so the first group uses
                    ' values "3" and "6".
                    If i Mod 3 = 0 AndAlso reg.GetValue(i.ToString) IsNot Nothing Then
                        s = reg.GetValue(i.ToString).ToString
                        finfo = New IO.FileInfo(s)
                        d = finfo.LastWriteTime.Ticks
                        ' d0 holds the newest tick count in the current group; a file that does
                        ' not exist never raises it.
                        If d0 < d AndAlso finfo.Exists Then d0 = d
                    End If
                    If i Mod 7 = 0 Then
                        ' With t = 14, i = 7 writes w11 to w15 and i = 14 writes w21 to w25; a
                        ' group without files stores empty strings.
                        reg.SetValue("w" + ct.ToString + "1", getHeuteDatum(d0))
                        reg.SetValue("w" + ct.ToString + "2", getVorschauDatum(d0, 1))
                        reg.SetValue("w" + ct.ToString + "3", getVorschauDatum(d0, 2))
                        reg.SetValue("w" + ct.ToString + "4", getVorschauDatum(d0, 3))
                        reg.SetValue("w" + ct.ToString + "5", getVorschauDatum(d0, 4))
                        ct += 1
                        d0 = 0
                    End If

                Catch

                End Try
            Next

        Catch

        End Try
        i = Nothing
        t = Nothing
        finfo = Nothing
        s = Nothing
        d0 = Nothing
        d = Nothing
        ct = Nothing

    End Sub

    ''' <summary>
    ''' Ticks of zero or less give an empty string, and ticks outside Date's range reach the Catch
    ''' and also give one.
    ''' </summary>
    Function getHeuteDatum(ByVal datumVal As Long) As String
        Try
            da = New Date(datumVal)
            If datumVal > 0 Then
                Return getWochentag(da.DayOfWeek) & ", " & da.ToShortDateString
            End If
            Return ""
        Catch
            Return ""
        End Try
    End Function



    ''' <summary>
    ''' Returns only the weekday name after adding days, so a Friday with tagePlus 2 gives "So".
    ''' </summary>
    Function getVorschauDatum(ByVal datumval As Long, ByVal tagePlus As Integer) As String
        Try
            da = New Date(datumval)
            If datumval > 0 Then
                da = da.AddDays(tagePlus)
                Return getWochentag(da.DayOfWeek)
            End If
            Return ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Numbers outside 0 to 6 match no case and return Nothing.
    ''' </summary>
    Function getWochentag(ByVal tag As Integer) As String
        Try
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
        Catch
            Return "FE"
        End Try
    End Function

End Module
