''' <summary>
''' StartCom requests a key only while syncDLL.secure.comId is empty. It sends the user, the
''' password and the SHA1Hex of the device ID, switching to deviceID2 when getDeviceID returns
''' "FEHLER". An empty reply means success; error text is shown and comId is cleared, which returns
''' False, as does any exception inside the Try. If comId is already set, it returns True at once.
''' </summary>
Public Class registrieren

    Public Function StartCom() As Boolean
        Dim secure As New syncDLL.secure
        Dim reg As New regcom
        Dim did As New syncDLL.DeviceID
        Dim hash As New syncDLL.hash
        Dim did2 As String = did.getDeviceID
        If did2 = "FEHLER" Then
            Dim did3 As New syncDLL.deviceID2
            did2 = did3.getDeviceID2
        End If
        Dim fehler As String
        Try
            If syncDLL.secure.comId = "" Then
                fehler = secure.sendeKeyAnfrage(gdata.user, gdata.password, hash.SHA1Hex(did2))
                If fehler = "" Then
                    ' kein Fehler
                    StartCom = True
                    Exit Function
                Else
                    MsgBox(fehler, MsgBoxStyle.Critical)
                    syncDLL.secure.comId = ""
                    StartCom = False
                    Exit Function
                End If
            End If
        Catch
            StartCom = False
            Exit Function
        End Try
        Return True
    End Function

End Class
