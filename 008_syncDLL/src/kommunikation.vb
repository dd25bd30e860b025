Imports System.Net
''' <summary>
''' Wraps the sync web service proxy and the fileWork helper so callers get plain Boolean or String
''' results, with most service or network failures caught and turned into False, a fallback text or
''' silence. Reachability is probed several ways: a service echo, DNS lookups and an HTTP request.
''' Only OnlineNew records why the link is down, and getOnlineStatus reads that back. getFile sends
''' the shared secure.comId, so secure.sendeKeyAnfrage must have stored a session ID first.
''' </summary>
Public Class kommunikation
    Dim sy As New syncDLL.Sync.Service1
    Dim fw As New fileWork
    Dim onlineStatus As String

    Public Function Online() As Boolean
        Try
            ' The service must echo the literal probe text; any other reply or a thrown call
            ' counts as offline.
            If sy.getStatus("TEST") = "TEST" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function OnlineNew() As Boolean
        Try
            Dim antw As String
            Dim str As String = "HALLO SERVICE"
            Try
                ' The inner Try separates a failed call, reported as no communication, from a
                ' reply that differs from the probe, whose text becomes the status.
                antw = sy.getStatusNew(str)
            Catch ex As Exception
                onlineStatus = "keine Kommunikation"
                Return False
            End Try
            If str = antw Then
                ' Cleared on success so that a stale failure reason is not reported later.
                onlineStatus = ""
                Return True
            Else
                onlineStatus = antw
                Return False
            End If
        Catch ex As Exception
            onlineStatus = "keine Kommunikation"
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string after a successful OnlineNew, the reason text after a failed one,
    ''' and Nothing if OnlineNew has never run.
    ''' </summary>
    Public Function getOnlineStatus() As String

        Return onlineStatus

    End Function

    Public Function OnlineWebDNS() As Boolean
        Try
            Dim host As String

            Try
                Dim hostinfo As System.Net.IPHostEntry
                ' Counts as online when the name resolves to at least one address; an empty
                ' address list throws on index 0 and yields False.
                hostinfo = System.Net.Dns.GetHostByName("www.sync-host.example")
                host = hostinfo.AddressList(0).ToString
                Return True
            Catch ex As Sockets.SocketException
                Return False
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function OnlineLocalDNS() As Boolean
        Dim hostinfo As System.Net.IPHostEntry
        Dim host As String = "127.0.0.1"
        Try
            ' Resolves the device's own host name; if the first address is the loopback address,
            ' the device is taken to have no network, otherwise it is online.
            hostinfo = System.Net.Dns.GetHostByName(getPdaName)

            If (hostinfo.AddressList(0).ToString = host) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Sockets.SocketException
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function OnlineWeb() As Boolean

        Try

            Dim _HttpWebRequest As HttpWebRequest = WebRequest.Create("http://www.sync-host.example/wettersync/wetter.asmx")
            Using _HttpWebResponse As HttpWebResponse = _HttpWebRequest.GetResponse()
                ' GetResponse throws a WebException for error statuses, which the Catch turns into
                ' False.
                If _HttpWebResponse.StatusCode = 200 Then
                    Return True
                End If
                Return False
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function getFile(ByVal name As String) As Boolean
        Try
            ' The same backslash form is sent to the service and used as the local save path, e.g.
            ' "db/a.sdf" becomes "db\a.sdf".
            name = name.Replace("/", "\")
            Dim data As Byte()
            data = sy.getFile(secure.comId, name)
            ' An empty payload counts as failure and nothing is written; otherwise the result is
            ' whatever fw.saveFile reports.
            If data.Length > 0 Then

                Return fw.saveFile(name, data)


            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    Public Sub setLogEintrag(ByVal username As String, ByVal work As String, ByVal version As String)
        Try
            ' Logging is best effort: failures are swallowed so they never interrupt the caller,
            ' and the host name serves as the device name.
            sy.insertLOG(username, getPdaName(), work, version)
        Catch ex As Exception

        End Try


    End Sub

    Public Function getPdaName() As String

        Return System.Net.Dns.GetHostName()

    End Function

    Public Function getVersionDatabase() As String
        Try
            Return sy.getVersionClient()
        Catch ex As Exception
            ' Fallback text shown to callers when the service cannot be reached.
            Return "n.A."
        End Try

    End Function

    Public Function checkUserPasswort(ByVal comID As String, ByVal user As String, ByVal passwdMD5 As String) As String
        Dim s As New secure
        Try
            ' The service receives secure's static ID, a value derived from the user name by
            ' getComID2, the user and the MD5 hash.
            Return sy.checkUserPasswort(s.getComIDSTATIC, s.getComID2(user), user, passwdMD5)
        Catch ex As Exception
            Return "Anfrage Fehlgeschlagen"
        End Try

    End Function

    Public Function checkUserPasswort123(ByVal user As String, ByVal passwdMD5 As String) As String
        Dim s As New secure
        Try
            ' This variant sends only the second static ID with the user and hash.
            Return sy.checkUserPasswort1236355436543363(s.getComIDSTATIC1, user, passwdMD5)
        Catch ex As Exception
            Return "Anfrage Fehlgeschlagen"
        End Try

    End Function

End Class
