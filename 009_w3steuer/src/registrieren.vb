Imports syncDLL

Public Class registrieren

    ''' <summary>
    ''' Liefert SHA1 der PDAID Id
    ''' </summary>
    ''' <returns>String PDAID SHA1</returns>
    ''' <remarks>Registriert folgenden Vorgang. SHA1-Hash der PDAID und Bestimmung des Schlüssels über die Webfunktion. MAC-Adresse (ehem. oberer Abschnitt) gestrichen, da nicht immer Nullen in PDA</remarks>
    Public Function getPDAID() As String
        Dim devID As New DeviceID
        Dim temp As String
        Dim hash As New syncDLL.hash

        ' "FEHLER" falls back to deviceID2. StartCom uses the same fallback, so both hash the same
        ' id.
        temp = devID.getDeviceID

        If temp = "FEHLER" Then
            Dim did2 As New deviceID2
            temp = did2.getDeviceID2
        End If

        Return hash.SHA1Hex(temp)
    End Function


    ''' <summary>
    ''' StartCom startet den Vorgang zur Freischaltung
    ''' </summary>
    ''' <returns>TRUE für erfolgreich. False nicht erfolgreich</returns>
    ''' <remarks>Rückgabe vom Webservice :(OK;0 für erfolgreich alles andere nicht erfolgreich; deviceid2 >> PDAID=deviceId1; deviceId1??)</remarks>
    Public Function StartCom() As Boolean

        Dim sec As New secure
        Dim regcom As New regcom
        Dim devID As New DeviceID
        Dim temp As String
        Dim antwort As String
        Dim hash As New syncDLL.hash


        temp = devID.getDeviceID

        If temp = "FEHLER" Then
            Dim devID2 As New deviceID2
            temp = devID2.getDeviceID2
        End If

        Try

            ' A key is requested only while comId is empty. Otherwise nothing is sent and the
            ' result is True.
            If secure.comId = "" Then
                'comid noch nicht ausgefüllt
                antwort = sec.sendeKeyAnfrage(gData.user, gData.password, hash.SHA1Hex(temp))

                ' An empty answer means success; any text is shown to the user and comId is reset.
                If antwort = "" Then
                    'registrierung war erfolgreich
                    Return True
                Else
                    'Meldung ausgeben
                    MsgBox(antwort, MsgBoxStyle.Critical)
                    secure.comId = ""
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

        ' Reached when comId was already set.
        Return True

    End Function

End Class
