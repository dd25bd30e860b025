Imports System.IO

''' <summary>
''' syncDLL's own classes against the service stand-in, under the network wrapper.
''' </summary>
<Collection("suite")>
Public Class KommunikationTests

    Private ReadOnly dienst As StandIn

    Public Sub New(ByVal dienst As StandIn)
        Me.dienst = dienst
    End Sub

    <Fact>
    Public Sub TheServiceIsOnlineAndAnswersItsVersion()
        Dim k As New syncDLL.kommunikation
        Assert.True(k.OnlineLocalDNS)
        Assert.True(k.OnlineNew)
        Assert.True(k.Online)
        ' Polled again and again, as a connection check is.
        For versuch As Integer = 1 To 3
            Assert.True(k.OnlineWeb)
        Next
        Assert.True(k.OnlineWebDNS)
        Assert.Equal(File.ReadAllText(Path.Combine(StandIn.Ordner, "data", "version.txt")).Trim(), k.getVersionDatabase)
    End Sub

    <Fact>
    Public Sub GetFileSavesTheFileBesideSyncDllAndOnlyWithTheKey()
        Dim ziel As String = Path.Combine(Path.GetDirectoryName(GetType(syncDLL.fileWork).Assembly.Location), "static", "day")
        Directory.CreateDirectory(ziel)
        ' Any leftover file is deleted first, so only this download can make the file exist.
        File.Delete(Path.Combine(ziel, "regen.bmp"))
        Dim k As New syncDLL.kommunikation

        ' With "0" as the key, getFile returns False and writes nothing.
        syncDLL.secure.comId = "0"
        Assert.False(k.getFile("static/day/regen.bmp"))
        Assert.False(File.Exists(Path.Combine(ziel, "regen.bmp")))

        syncDLL.secure.comId = dienst.Key
        Assert.True(k.getFile("static/day/regen.bmp"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(StandIn.Ordner, "data", "files", "static", "day", "regen.bmp")),
                     File.ReadAllBytes(Path.Combine(ziel, "regen.bmp")))
        ' A file unknown to the service gives False even with a valid key.
        Assert.False(k.getFile("static/day/gibtsnicht.bmp"))
    End Sub

    <Fact>
    Public Sub ALogEntryArrives()
        Dim k As New syncDLL.kommunikation
        ' The GUID makes the work text unique, so the last log line can only be this entry.
        Dim work As String = "Test " & Guid.NewGuid().ToString("N")
        k.setLogEintrag("tester", work, "2.5")
        ' The entry's fields are joined by tabs: user, device name, work text and version.
        Assert.EndsWith(String.Join(vbTab, "tester", k.getPdaName, work, "2.5"),
                        File.ReadAllLines(Path.Combine(StandIn.Ordner, "log.txt")).Last())
    End Sub

    <Fact>
    Public Sub TheKeyRequestIsRefused()
        Dim s As New syncDLL.secure
        syncDLL.secure.comId = ""
        Dim antwort As String = s.sendeKeyAnfrage("user", "passwort", New syncDLL.hash().SHA1Hex("geraet"))
        Assert.NotEqual("", antwort)
        ' A refused request still gets a non-empty answer, and the key is set to "0", the value
        ' the getFile test uses for no key.
        Assert.Equal("0", syncDLL.secure.comId)
    End Sub

End Class
