Imports System.IO

''' <summary>
''' The control program's jobs, run from its main window's own handlers, behind the licence check.
''' </summary>
<Collection("suite")>
Public Class W3steuerTests

    ''' <summary>
    ''' The fdv, fdv1 and notify.txt outputs are looked for in the test's base directory.
    ''' </summary>
    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly dienst As StandIn

    Public Sub New(ByVal dienst As StandIn)
        Me.dienst = dienst
    End Sub

    <Fact>
    Public Sub RegisteringStoresTheUserAndShowsTheRefusal()
        Dim f = Oeffnen(dienst)
        ' isRun stays 1 while the window is open and must read 0 once it closes.
        Assert.Equal(1, Wert("wetter3MK", "isRun"))
        Assert.Equal(New w3_steuer.registrieren().getPDAID, Teil(Of Label)(f, "lblGeraeteId").Text)

        ' comId is cleared first, so the check below shows that the refused registration left it
        ' empty and it isn't a leftover value.
        syncDLL.secure.comId = ""
        Teil(Of TextBox)(f, "txtUser").Text = "tester"
        Teil(Of TextBox)(f, "txtPasswort").Text = "geheim"
        ' Exactly one entry comes back from the click: the refusal.
        Assert.Single(Klick(f, "btnRegistrieren"))
        Assert.Equal("Nicht registriert", Teil(Of Label)(f, "lblStatus").Text)
        Assert.Equal("", syncDLL.secure.comId)
        Dim konfig As New autoSyncFast.ConfigSave
        konfig.readUserData()
        Assert.Equal("tester", autoSyncFast.gdata.user)
        ' The password is stored as the MD5 hex of the typed text, not as the text itself.
        Assert.Equal(New syncDLL.hash().MD5Hex("geheim"), autoSyncFast.gdata.password)

        f.Close()
        Assert.Equal(0, Wert("wetter3MK", "isRun"))
    End Sub

    <Fact>
    Public Sub CitiesAreSyncedInTheServicesOrderAndRemoved()
        Dim f = Oeffnen(dienst)
        ' Hamburg is asked for before Berlin, but the checks expect the service's order, Berlin
        ' then Hamburg, in the slots and in the synced list.
        Assert.Empty(WetterHolen(f, "Hamburg", "Berlin"))
        Assert.Equal({"Berlin", "Hamburg", "München"}, Teil(Of ListBox)(f, "lstServer").Items.Cast(Of String))
        Assert.Equal({"Berlin", "Hamburg"}, New w3_steuer.syncStadt().readSyncStadt().Cast(Of String))
        Assert.Equal("Wetter in Berlin", Wert("wetter3MK", "s1"))
        Assert.Equal("Wetter in Hamburg", Wert("wetter3MK", "s2"))
        Assert.Equal(2, Wert("wetter3MK", "show"))
        ' Two cities give height 97, the same value the plug-in height test expects for show 2.
        Assert.Equal(97, Wert("wetter3MK", "hohe"))
        Assert.Equal(1, Wert("wetter3MK", "newdata"))
        ' Key "1" must name a file that was actually written.
        Assert.True(File.Exists(CStr(Wert("wetter3MK", "1"))))
        For Each nr As String In {"10", "14", "20", "24"}
            Assert.True(File.Exists(Path.Combine(Bin, "fdv", nr & ".xml")), nr)
        Next
        Dim synchron = Teil(Of ListBox)(f, "lstStaedte")
        Assert.Equal(2, synchron.Items.Count)
        Assert.StartsWith("Hamburg - ", synchron.Items(1).ToString)

        ' Removing Berlin moves Hamburg up to the first slot, its details included.
        synchron.SetSelected(0, True)
        ' Removing the first city shifts the second one into slot 1, including its fdv detail
        ' file, and clears slot 2.
        Assert.Empty(Klick(f, "btnStadtEntfernen"))
        Assert.Equal({"Hamburg"}, New w3_steuer.syncStadt().readSyncStadt().Cast(Of String))
        Assert.Single(synchron.Items)
        Assert.Equal("Wetter in Hamburg", Wert("wetter3MK", "s1"))
        Assert.Equal("", Wert("wetter3MK", "s2"))
        Assert.Equal(1, Wert("wetter3MK", "show"))
        Assert.Equal({"Hamburg"}, New autoSyncFast.ConfigSave().readFromStadtXML().Cast(Of String))
        Dim details As New DataSet
        details.ReadXml(Path.Combine(Bin, "fdv", "10.xml"))
        Assert.Equal("Hamburg", details.Tables(0).TableName)
        f.Close()
    End Sub

    <Fact>
    Public Sub ResortsOfTwoCountriesAreSyncedReportedAndRemoved()
        Dim f = Oeffnen(dienst)
        Dim gebiete = Teil(Of ListBox)(f, "lstSkigebiete")
        ' The region list marks synced resorts with " - auf Server", while the resort list box
        ' shows only one resort.
        Assert.Empty(SchneeHolen(f, 0, 1))
        Dim regionen As New w3_steuer.syncSnow
        regionen.loadSchneeRegionen()
        Assert.Equal({"Zugspitze (Wetterstein) - auf Server", "Feldberg (Schwarzwald) - auf Server", "Oberstdorf (Allgäu) - auf Server"},
                     regionen.readSchneeRegion("DE").Cast(Of String))
        Assert.Equal({"Kitzbühel (Tirol)"}, gebiete.Items.Cast(Of String))
        ' snow.xml, read back by autoSync's reader.
        Assert.Equal({"Zugspitze (Wetterstein)", "Kitzbühel (Tirol)"}, New autoSyncFast.ConfigSave().readFromSchneeXML().Cast(Of String))
        Assert.True(File.Exists(Path.Combine(Bin, "fdv1", "2.xml")))

        ' The report window paints the resort and closes on a click.
        Dim bild As New Bitmap(236, 245)
        gebiete.SelectedIndex = 0
        ' The callback gets the opened dialog. It draws the dialog into the bitmap, then calls its
        ' private mouse-down handler through reflection with a left click at 5,5, which closes the
        ' dialog.
        Dim dialoge = Klick(f, "btnBericht", Sub(d)
                                                  d.DrawToBitmap(bild, New Rectangle(0, 0, 236, 245))
                                                  d.GetType().GetMethod("detailView_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, New Object() {d, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                              End Sub)
        Assert.Equal({"detailView"}, dialoge)
        Assert.Equal("Kitzbühel (Tirol)", w3_steuer.gData.detailAnzeige.TableName)
        ' Pixel 130,56 must be light grey (211,211,211), and the far corner must be white.
        Assert.Equal(Color.FromArgb(211, 211, 211).ToArgb(), bild.GetPixel(130, 56).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bild.GetPixel(230, 240).ToArgb())

        gebiete.SetSelected(0, True)
        Assert.Empty(Klick(f, "btnSchneeEntfernen"))
        Assert.Empty(gebiete.Items)
        Assert.Equal({"Zugspitze (Wetterstein)"}, New autoSyncFast.ConfigSave().readFromSchneeXML().Cast(Of String))
        f.Close()
    End Sub

    <Fact>
    Public Sub SettingsReachTheRegistryAndTheNotifications()
        Dim f = Oeffnen(dienst)
        Dim notify As String = Path.Combine(Bin, "notify.txt")
        ' The file is deleted first, so the line count below comes only from this test's save.
        File.Delete(notify)
        Dim modus = Teil(Of ComboBox)(f, "cboAutoSync")
        ' Index 2 is stored as 2 in the registry and as "2" in the config XML, and it puts three
        ' lines ending in autoSync.exe into notify.txt. Index 0 empties the file.
        modus.SelectedIndex = 2
        Assert.Empty(Klick(f, "btnAutoSync"))
        Assert.Equal(2, Wert("wetter3MK", "autosync"))
        Assert.Equal("2", New w3_steuer.ConfigSave().readFromConfigDatenXML())
        Assert.Equal(3, File.ReadAllLines(notify).Count(Function(l) l.EndsWith("autoSync.exe")))
        modus.SelectedIndex = 0
        Klick(f, "btnAutoSync")
        Assert.Empty(File.ReadAllLines(notify))

        W3losTests.WriteLtage(W3losTests.Heute)
        Teil(Of CheckBox)(f, "chkLostage").Checked = True
        ' Setting Checked in code and then clicking runs the handler, which is expected to read
        ' today's ltage line the same way w3los does.
        Assert.Empty(Klick(f, "chkLostage"))
        Assert.Equal(1, Wert("wetter3MK", "showlos"))
        Assert.Equal(W3losTests.Heute & ": Erste Zeile", Wert("wetter3MK", "losline1"))

        ' Colours with their status on, then off: off keeps the stored colours.
        Teil(Of CheckBox)(f, "chkFarben").Checked = True
        Teil(Of Button)(f, "btnFarbe1").BackColor = Color.FromArgb(10, 20, 30)
        Teil(Of Button)(f, "btnFarbe3").BackColor = Color.FromArgb(70, 80, 90)
        Assert.Empty(Klick(f, "btnFarbenSpeichern"))
        ' farbe 1 is the status. fu1–fu3 are btnFarbe1's RGB and fl1–fl3 are btnFarbe3's RGB.
        Assert.Equal({1, 10, 20, 30, 70, 80, 90}, {"farbe", "fu1", "fu2", "fu3", "fl1", "fl2", "fl3"}.Select(Function(k) CInt(Wert("wetter3MK", k))))
        Teil(Of CheckBox)(f, "chkFarben").Checked = False
        Teil(Of Button)(f, "btnFarbe1").BackColor = Color.Red
        Klick(f, "btnFarbenSpeichern")
        ' With the status off, only farbe changes to 0; fu1 keeps 10 even though the button is now
        ' red.
        Assert.Equal({0, 10}, {"farbe", "fu1"}.Select(Function(k) CInt(Wert("wetter3MK", k))))
        f.Close()
    End Sub

    ''' <summary>
    ''' The plug-in's height for one to three cities, without lore lines, with today's lines, and
    ''' with lore shown but no line for today.
    ''' </summary>
    <Fact>
    Public Sub ThePluginHeightFollowsTheCitiesAndTheLoreLines()
        ' Each pair is a city count and its expected height: 1 gives 50, 2 gives 97, 3 gives 145.
        For Each fall As Integer() In {New Integer() {1, 50}, New Integer() {2, 97}, New Integer() {3, 145}}
            FreshKey("wetter3MK", "show", fall(0), "hohe", 0, "showlos", 2, "losline1", "")
            ' Call is needed to run a method on a new instance as a statement.
            Call New w3_steuer.regcom().setPluginHohe()
            Assert.Equal(fall(1), Wert("wetter3MK", "hohe"))

            W3losTests.WriteLtage(W3losTests.Heute)
            FreshKey("wetter3MK", "show", fall(0), "hohe", 0, "showlos", 1, "losline1", "")
            Call New w3_steuer.regcom().setPluginHohe()
            ' A line for today adds 20 to the base height, for example 97 becomes 117 with two
            ' cities.
            Assert.Equal(fall(1) + 20, Wert("wetter3MK", "hohe"))

            W3losTests.WriteLtage("30.2.")
            FreshKey("wetter3MK", "show", fall(0), "hohe", 0, "showlos", 1, "losline1", "")
            Call New w3_steuer.regcom().setPluginHohe()
            ' showlos 1 with no line for today keeps the base height and resets showlos to 0.
            Assert.Equal(fall(1), Wert("wetter3MK", "hohe"))
            Assert.Equal(0, Wert("wetter3MK", "showlos"))
        Next
    End Sub

End Class
