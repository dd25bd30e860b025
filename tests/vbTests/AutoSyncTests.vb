Imports System.IO

''' <summary>
''' autoSync's goAllSync, run in the tests' own process behind the licence check, on the files and
''' keys that w3steuer's window leaves.
''' </summary>
<Collection("suite")>
Public Class AutoSyncTests

    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly Log As String = Path.Combine(StandIn.Ordner, "log.txt")
    Private ReadOnly dienst As StandIn

    Public Sub New(ByVal dienst As StandIn)
        Me.dienst = dienst
    End Sub

    ''' <summary>
    ''' A registered user, Berlin and Hamburg, and one resort each in DE and AT, as w3steuer's window
    ''' leaves them; then the detail files and the plug-in's key are emptied but for the settings,
    ''' so that what follows is autoSync's own work. danach runs in the window before it closes.
    ''' </summary>
    Private Sub WieW3steuerSieHinterlaesst(ByVal danach As Action(Of Form), ByVal ParamArray einstellungen() As Object)
        Dim f = Oeffnen(dienst)
        Call New w3_steuer.ConfigSave().writeUserData("tester", "geheim")
        WetterHolen(f, "Berlin", "Hamburg")
        SchneeHolen(f, 0, 1)
        If danach IsNot Nothing Then danach(f)
        f.Close()
        For Each datei As String In Directory.GetFiles(Path.Combine(Bin, "fdv")).Concat(Directory.GetFiles(Path.Combine(Bin, "fdv1")))
            File.Delete(datei)
        Next
        FreshKey("wetter3MK", einstellungen)
    End Sub

    Private Shared Function LogZeilen() As Integer
        Return If(File.Exists(Log), File.ReadAllLines(Log).Length, 0)
    End Function

    Private Shared Function Sync() As List(Of String)
        Return MitDialogen(Sub() Call New autoSyncFast.runSync().goAllSync())
    End Function

    <Fact>
    Public Sub TheSyncWritesForecastsSunTimesSnowAndTheRegistryOnceADay()
        WieW3steuerSieHinterlaesst(Nothing, "autosync", 2, "isRun", 0)
        Dim start As Date = Date.Now.AddSeconds(-1)
        Assert.Empty(Sync())

        Assert.True(File.GetLastWriteTime(Path.Combine(Bin, "ddcitys.xml")) >= start)
        Dim sonne As New DataSet
        sonne.ReadXml(Path.Combine(Bin, "sonnendaten.xml"))
        Assert.True(File.GetLastWriteTime(Path.Combine(Bin, "sonnendaten.xml")) >= start)
        Assert.Equal(5, sonne.Tables("Berlin").Rows.Count)
        Assert.Equal(5, sonne.Tables("Hamburg").Rows.Count)
        For Each nr As Integer In {10, 11, 12, 13, 14, 20, 21, 22, 23, 24}
            Assert.True(File.Exists(Path.Combine(Bin, "fdv", nr & ".xml")), nr.ToString)
        Next
        Assert.True(File.Exists(Path.Combine(Bin, "fdv1", "1.xml")))
        Assert.True(File.Exists(Path.Combine(Bin, "fdv1", "2.xml")))

        Assert.Equal("Wetter in Berlin", Wert("wetter3MK", "s1"))
        Assert.Equal("Wetter in Hamburg", Wert("wetter3MK", "s2"))
        For Each key As String In {"w11", "w12", "w13", "w14", "w15", "heute1", "vwert1", "vwert2", "sw1", "sw2", "sp1", "sp5", "sp6", "sp10"}
            Assert.NotEmpty(CStr(Wert("wetter3MK", key)))
        Next
        Assert.Equal("Zugspitze", Wert("wetter3MK", "ss1"))
        Assert.Equal("Kitzbühel", Wert("wetter3MK", "ss2"))

        ' The second city's slot: icon keys 8 to 14 and heute2, from Hamburg's forecast.
        Dim hamburg As DataTable = autoSyncFast.syncStadt.cityDatenDS.Tables("Hamburg")
        Dim tag0 As DataRow = hamburg.Rows(0)
        Assert.EndsWith("static\day\" & tag0("WetterVormittag_neu").ToString & ".bmp", CStr(Wert("wetter3MK", "8")))
        Assert.EndsWith("static\night\" & tag0("WetterNacht_neu").ToString & ".bmp", CStr(Wert("wetter3MK", "10")))
        Assert.EndsWith("static\day\" & hamburg.Rows(4)("WetterNachmittag_neu").ToString & ".bmp", CStr(Wert("wetter3MK", "14")))
        Assert.Equal(tag0("Temperatur_Max").ToString & "/" & tag0("Temperatur_Min").ToString & " | " & tag0("Regen").ToString & "% | ",
                     CStr(Wert("wetter3MK", "heute2")).Substring(0, CStr(Wert("wetter3MK", "heute2")).LastIndexOf(" ") + 1))

        Assert.Contains("AutoSync Typ 2", File.ReadAllLines(Log).Last())
        Assert.Equal(Date.Now.Day, Wert("wetter3MK", "autosyncAnzahl"))
        Assert.Equal(1, Wert("wetter3MK", "autosyncAnzahl1"))
        Assert.Equal(0, Wert("wetter3MK", "isSyncRun"))
        Assert.Equal(1, Wert("wetter3MK", "newdata"))

        ' Setting 2: a second run on the same day changes nothing.
        File.Delete(Path.Combine(Bin, "fdv", "10.xml"))
        Dim zeilen As Integer = LogZeilen()
        Assert.Empty(Sync())
        Assert.False(File.Exists(Path.Combine(Bin, "fdv", "10.xml")))
        Assert.Equal(zeilen, LogZeilen())
        Assert.Equal(1, Wert("wetter3MK", "autosyncAnzahl1"))
    End Sub

    ''' <summary>
    ''' Hamburg and the AT resort, removed in the window, are left out: the sync runs as before.
    ''' </summary>
    <Fact>
    Public Sub ACityAndAResortRemovedInW3steuerAreLeftOutOfTheSync()
        WieW3steuerSieHinterlaesst(Sub(f)
                                       Teil(Of ListBox)(f, "lstSkigebiete").SetSelected(0, True)
                                       Klick(f, "btnSchneeEntfernen")
                                       Teil(Of ListBox)(f, "lstStaedte").SetSelected(1, True)
                                       Klick(f, "btnStadtEntfernen")
                                   End Sub, "autosync", 2, "isRun", 0)
        Dim zeilen As Integer = LogZeilen()
        Assert.Empty(Sync())
        Assert.Equal(zeilen + 1, LogZeilen())
        Assert.Contains("AutoSync Typ 2", File.ReadAllLines(Log).Last())
        Assert.Equal("Wetter in Berlin", Wert("wetter3MK", "s1"))
        Assert.Equal("Zugspitze", Wert("wetter3MK", "ss1"))
        Assert.True(File.Exists(Path.Combine(Bin, "fdv", "10.xml")))
    End Sub

    ''' <summary>
    ''' Setting 0, setting 1 within 15 minutes of the last run, setting 3 after its two runs today, a
    ''' running w3steuer and an unregistered user each stop the sync before it writes anything.
    ''' </summary>
    <Fact>
    Public Sub TheSettingARunningW3steuerAndAnUnregisteredUserStopTheSync()
        Dim jetzt As Date = Date.Now
        Dim faelle()() As Object = {
            New Object() {"autosync", 0, "isRun", 0},
            New Object() {"autosync", 1, "isRun", 0, "autosyncTime", jetzt.DayOfYear & ":" & jetzt.Hour & ":" & jetzt.Minute},
            New Object() {"autosync", 3, "isRun", 0, "autosyncAnzahl", jetzt.Day, "autosyncAnzahl1", 2},
            New Object() {"autosync", 2, "isRun", 1}}
        WieW3steuerSieHinterlaesst(Nothing, faelle(0))
        Dim zeilen As Integer = LogZeilen()
        For Each fall As Object() In faelle
            FreshKey("wetter3MK", fall)
            Assert.Empty(Sync())
            Assert.False(File.Exists(Path.Combine(Bin, "fdv", "10.xml")))
            Assert.Equal(0, Wert("wetter3MK", "isSyncRun"))
        Next

        File.Delete(Path.Combine(Bin, "userdat.xml"))
        FreshKey("wetter3MK", "autosync", 2, "isRun", 0)
        Assert.Empty(Sync())
        Assert.False(File.Exists(Path.Combine(Bin, "fdv", "10.xml")))
        Assert.Equal(zeilen, LogZeilen())
    End Sub

    ''' <summary>
    ''' The sun times of stadtcoord.xml's coordinates are the same under a culture whose decimal
    ''' mark is a dot.
    ''' </summary>
    <Fact>
    Public Sub TheSunTimesDoNotDependOnTheCulture()
        Dim kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim zeiten As New List(Of String)
        Try
            For Each name As String In {"de-DE", "en-US"}
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
                Call New autoSyncFast.sonne().berechneSonneMulti(New ArrayList({"Berlin"}))
                Dim sonne As New DataSet
                sonne.ReadXml(Path.Combine(Bin, "sonnendaten.xml"))
                zeiten.Add(sonne.Tables("Berlin").Rows(0)("sunrise").ToString)
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try
        Assert.Equal(zeiten(0), zeiten(1))
    End Sub

    ''' <summary>
    ''' A country's resort list that cannot be read is read again by the next load.
    ''' </summary>
    <Fact>
    Public Sub AResortListThatFailedToLoadIsReadAgain()
        syncDLL.secure.comId = dienst.Key
        Assert.True(New autoSyncFast.syncSnow().getSchneeRegionen())
        Dim liste As String = Path.Combine(Bin, "ITsnowregion.xml")
        Dim schnee As New autoSyncFast.syncSnow
        File.Move(liste, liste & ".weg")
        Assert.Single(MitDialogen(Sub() schnee.loadSchneeRegionen()))
        File.Move(liste & ".weg", liste)
        Dim gebiete As ArrayList = Nothing
        Assert.Empty(MitDialogen(Sub()
                                     schnee.loadSchneeRegionen()
                                     gebiete = schnee.readSchneeRegion("IT")
                                 End Sub))
        Assert.NotEmpty(gebiete)
    End Sub

    <Fact>
    Public Sub ACityUnknownToTheServiceStopsTheSyncWithoutWriting()
        WieW3steuerSieHinterlaesst(Nothing, "autosync", 2, "isRun", 0)
        Dim staedte As New DataSet
        staedte.ReadXmlSchema(Path.Combine(Bin, "dcitys.xs"))
        staedte.ReadXml(Path.Combine(Bin, "dcitys.xml"))
        staedte.Tables(0).Rows.Add("Atlantis", "99")
        staedte.WriteXml(Path.Combine(Bin, "dcitys.xml"))
        Dim vorher As Date = File.GetLastWriteTime(Path.Combine(Bin, "ddcitys.xml"))

        Assert.Equal(2, Sync().Count)
        Assert.Equal(vorher, File.GetLastWriteTime(Path.Combine(Bin, "ddcitys.xml")))
        Assert.False(File.Exists(Path.Combine(Bin, "fdv", "10.xml")))
        Assert.Null(Wert("wetter3MK", "s1"))
        Assert.Null(Wert("wetter3MK", "autosyncAnzahl"))
        Assert.Equal(0, Wert("wetter3MK", "isSyncRun"))
    End Sub

End Class
