''' <summary>
''' Concatenates sysdata.deviceD.GetDeviceGuid, GetDeviceID and "MK"; if either call throws, returns
''' "fehler2MK".
''' </summary>
Public Class deviceID2

    Dim dv As New sysdata.deviceD

    Public Function getDeviceID2() As String
        Try
            Return sysdata.deviceD.GetDeviceGuid.ToString & sysdata.deviceD.GetDeviceID & "MK"
        Catch ex As Exception
            Return "fehler2MK"
        End Try
    End Function

End Class
