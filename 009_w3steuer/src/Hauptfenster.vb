''' <summary>
''' The control program's main window: it creates the program's classes and starts their jobs.
''' Every action that needs the service first asks for the key, as autoSync does.
''' </summary>
Public Class Hauptfenster

    ''' <summary>
    ''' The handlers share these instances for as long as the window is open, so a class's state
    ''' carries from one click to the next.
    ''' </summary>
    Private konfig As New ConfigSave
    Private registrierung As New registrieren
    Private registry As New regcom
    Private staedte As New syncStadt
    Private schnee As New syncSnow
    Private hilfe As New helper

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub Hauptfenster_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' autoSync runs only while the program is not running.
        registry.setIsAnwendungRun(1)
        ' The user data is read into gData before txtUser shows gData.user, so the box shows the
        ' stored user.
        konfig.readUserData()
        txtUser.Text = gData.user
        lblGeraeteId.Text = registrierung.getPDAID
        ' Bei Programmstart aufrufen
        gData.newSchneeRegion = schnee.noData
        cboLand.Items.AddRange(gData.skiland)
        ' The countries are added first, because the index must lie within skiland's five entries.
        ' Setting the index raises cboLand_SelectedIndexChanged, which lists the chosen country's
        ' resorts.
        cboLand.SelectedIndex = gData.skilandIndex
        If staedte.isSync Then zeigeStaedte()

        ' A negative stored setting falls back to the first entry. For example, -1 gives
        ' Math.Max(-1, 0) = 0.
        cboAutoSync.SelectedIndex = Math.Max(registry.getAutoSyncEinstellung, 0)
        chkLostage.Checked = registry.getShowLostage
        ' Only entries that are set recolour their button. An entry of Nothing leaves that
        ' button's colour as it is.
        Dim farben() As TextFarben = registry.getColorFromReg
        chkFarben.Checked = TextFarben.status
        Dim knopf() As Button = {btnFarbe1, btnFarbe2, btnFarbe3}
        For i As Integer = 0 To 2
            If farben(i) IsNot Nothing Then knopf(i).BackColor = Color.FromArgb(farben(i).rot, farben(i).gruen, farben(i).blau)
        Next
    End Sub

    Private Sub Hauptfenster_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clearing the flag on close lets autoSync run again.
        registry.setIsAnwendungRun(0)
    End Sub

    Private Sub btnRegistrieren_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegistrieren.Click
        ' If the data cannot be written, nothing is registered. Otherwise the data is read back
        ' into gData, so StartCom sends the user and password just typed.
        If Not konfig.writeUserData(txtUser.Text, txtPasswort.Text) Then Exit Sub
        konfig.readUserData()
        If registrierung.StartCom() Then
            lblStatus.Text = "Registrierung erfolgreich"
        Else
            lblStatus.Text = "Nicht registriert"
        End If
    End Sub

    Private Sub btnStadtliste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStadtliste.Click
        If Not registrierung.StartCom() Then Exit Sub
        If Not staedte.getCity() Then Exit Sub
        lstServer.Items.Clear()
        ' The list shows the Stadttext column of cityDT's default view, which getCity has just
        ' filled.
        For Each zeile As DataRowView In syncStadt.cityDT.DefaultView
            lstServer.Items.Add(zeile("Stadttext").ToString)
        Next
    End Sub

    ''' <summary>
    ''' The plug-in shows up to three cities.
    ''' </summary>
    Private Sub btnHinzu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHinzu.Click
        ' This does nothing when no server city is selected or three are already chosen.
        If lstServer.SelectedItem Is Nothing OrElse lstAuswahl.Items.Count >= 3 Then Exit Sub
        ' A city that is already chosen is not added a second time.
        If Not lstAuswahl.Items.Contains(lstServer.SelectedItem) Then lstAuswahl.Items.Add(lstServer.SelectedItem)
    End Sub

    Private Sub btnWetterSync_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnWetterSync.Click
        If Not registrierung.StartCom() Then Exit Sub
        ' The choice is saved before the data is fetched. If the fetch fails, the icons, the
        ' registry and the lists stay as they were.
        staedte.saveCities(lstAuswahl.Items)
        If Not staedte.getCityDaten(lblStatus) Then Exit Sub
        ' The icon cache under static is emptied before getCityIcons loads the icons again.
        hilfe.makeCleanIconCache(staedte.getPfad & "static")
        staedte.getCityIcons(lblStatus)
        staedteWeitergeben()
    End Sub

    ''' <summary>
    ''' The synced cities go to the plug-in's slots, stadt.xml and the detail files.
    ''' </summary>
    Private Sub staedteWeitergeben()
        ' This one list feeds the sun times, the registry slots and the detail files. setNewData
        ' follows only after all of them are written.
        Dim namen As ArrayList = staedte.readSyncStadt
        Dim sonnenzeiten As New sonne
        sonnenzeiten.berechneSonneMulti(namen)
        registry.setStadtToReg(namen)
        staedte.FastDetailViewWriter(namen)
        registry.setNewData()
        zeigeStaedte()
    End Sub

    Private Sub btnStadtEntfernen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStadtEntfernen.Click
        Dim namen As New ArrayList
        For Each eintrag As Object In lstStaedte.SelectedItems
            ' helper.getOnlyString turns each list entry into the name passed to delOfflineCities.
            namen.Add(helper.getOnlyString(eintrag.ToString))
        Next
        staedte.delOfflineCities(namen)
        ' Republishing the remaining cities keeps the slots, the sun times and the detail files in
        ' step with the shorter list.
        staedteWeitergeben()
    End Sub

    Private Sub zeigeStaedte()
        lstStaedte.Items.Clear()
        lstStaedte.Items.AddRange(staedte.readStadt.ToArray)
    End Sub

    Private Sub cboLand_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLand.SelectedIndexChanged
        ' gData.skilandIndex is shared state, so syncSnow also sees the new country. The region
        ' list is cleared because it belonged to the previous country.
        gData.skilandIndex = cboLand.SelectedIndex
        lstRegionen.Items.Clear()
        zeigeSkigebiete()
    End Sub

    Private Sub btnRegionen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegionen.Click
        If Not registrierung.StartCom() Then Exit Sub
        ' The result of getSchneeRegionen is not checked, so the load below runs in either case.
        schnee.getSchneeRegionen(lblStatus)
        ' Without a reload from the server the lists come from the files.
        schnee.loadSchneeRegionen()
        lstRegionen.Items.Clear()
        lstRegionen.Items.AddRange(schnee.readSchneeRegion(gData.skiland(gData.skilandIndex)).ToArray)
    End Sub

    Private Sub btnSchneeSync_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSchneeSync.Click
        If Not registrierung.StartCom() Then Exit Sub
        Dim namen As New ArrayList
        For Each eintrag As Object In lstRegionen.SelectedItems
            ' The selected regions pass through getOnlyString, as the cities do.
            namen.Add(helper.getOnlyString(eintrag.ToString))
        Next
        schnee.saveSchneeRegionSync(namen)
        ' This sync's result is not checked, and the resorts are passed on regardless.
        schnee.getSchneeDaten(lblStatus)
        skigebieteWeitergeben()
    End Sub

    ''' <summary>
    ''' The chosen resorts of all countries go to the detail files and to snow.xml for autoSync.
    ''' </summary>
    Private Sub skigebieteWeitergeben()
        Dim alle As New ArrayList
        ' The resorts of every country are collected, not only the shown one, so writing snow.xml
        ' keeps the choices of the other countries.
        For Each land As String In gData.skiland
            alle.AddRange(schnee.readSchneeRegionSync(land))
        Next
        schnee.FastDetailViewWriter(alle)
        konfig.writeToSchneeXML(alle)
        zeigeSkigebiete()
    End Sub

    Private Sub btnSchneeEntfernen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSchneeEntfernen.Click
        ' The entries are passed on as the list shows them, without getOnlyString.
        Dim namen As New ArrayList(lstSkigebiete.SelectedItems)
        schnee.delOfflineSchneeRegion(namen)
        skigebieteWeitergeben()
    End Sub

    Private Sub zeigeSkigebiete()
        lstSkigebiete.Items.Clear()
        lstSkigebiete.Items.AddRange(schnee.readSchneeRegionSync(gData.skiland(gData.skilandIndex)).ToArray)
    End Sub

    Private Sub btnBericht_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBericht.Click
        If lstSkigebiete.SelectedItem Is Nothing Then Exit Sub
        ' The report is stored in gData.detailAnzeige before the dialog opens, because detailView
        ' paints from that field. ShowDialog blocks until the dialog closes.
        gData.detailAnzeige = schnee.getSchneeDaten(lstSkigebiete.SelectedItem.ToString)
        Dim bericht As New detailView
        bericht.ShowDialog()
    End Sub

    Private Sub btnAutoSync_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAutoSync.Click
        Dim modus As Integer = cboAutoSync.SelectedIndex
        registry.setAutoSyncEinstellung(modus)
        ' The setting goes both to the registry and to the config file. Index 0 removes the
        ' autorun entry, and any other index sets it. For example, index 2 writes "2" and sets
        ' autorun.
        konfig.writeToConfigDatenXML(modus.ToString)
        If modus = 0 Then
            helper.deleteAutoRun()
        Else
            helper.setAutoRun()
        End If
    End Sub

    Private Sub chkLostage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkLostage.Click
        registry.setShowLostage(chkLostage.Checked)
        ' The plug-in's height is recomputed after the setting changes.
        registry.setPluginHohe()
    End Sub

    ''' <summary>
    ''' One handler serves all three buttons. Cancelling the dialog keeps the old colour.
    ''' </summary>
    Private Sub btnFarbe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFarbe1.Click, btnFarbe2.Click, btnFarbe3.Click
        Dim knopf As Button = CType(sender, Button)
        Using auswahl As New ColorDialog
            auswahl.Color = knopf.BackColor
            If auswahl.ShowDialog = DialogResult.OK Then knopf.BackColor = auswahl.Color
        End Using
    End Sub

    Private Sub btnFarbenSpeichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFarbenSpeichern.Click
        Dim farben(2) As TextFarben
        Dim knopf() As Button = {btnFarbe1, btnFarbe2, btnFarbe3}
        For i As Integer = 0 To 2
            farben(i) = New TextFarben
            ' Each button colour is stored as its red, green and blue parts, which Load joins
            ' again with Color.FromArgb.
            farben(i).rot = knopf(i).BackColor.R
            farben(i).gruen = knopf(i).BackColor.G
            farben(i).blau = knopf(i).BackColor.B
        Next
        ' TextFarben.status is a shared field. It is set from the checkbox before the colours go
        ' to the registry.
        TextFarben.status = chkFarben.Checked
        registry.setColorToReg(farben)
    End Sub

End Class
