Partial Class Hauptfenster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tabs As System.Windows.Forms.TabControl
    Friend WithEvents tabAnmeldung As System.Windows.Forms.TabPage
    Friend WithEvents tabStaedte As System.Windows.Forms.TabPage
    Friend WithEvents tabSchnee As System.Windows.Forms.TabPage
    Friend WithEvents tabEinstellungen As System.Windows.Forms.TabPage
    Friend WithEvents lblStatus As System.Windows.Forms.Label

    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPasswort As System.Windows.Forms.Label
    Friend WithEvents txtPasswort As System.Windows.Forms.TextBox
    Friend WithEvents btnRegistrieren As System.Windows.Forms.Button
    Friend WithEvents lblGeraet As System.Windows.Forms.Label
    Friend WithEvents lblGeraeteId As System.Windows.Forms.Label

    Friend WithEvents btnStadtliste As System.Windows.Forms.Button
    Friend WithEvents lstServer As System.Windows.Forms.ListBox
    Friend WithEvents btnHinzu As System.Windows.Forms.Button
    Friend WithEvents lstAuswahl As System.Windows.Forms.ListBox
    Friend WithEvents btnWetterSync As System.Windows.Forms.Button
    Friend WithEvents lstStaedte As System.Windows.Forms.ListBox
    Friend WithEvents btnStadtEntfernen As System.Windows.Forms.Button

    Friend WithEvents cboLand As System.Windows.Forms.ComboBox
    Friend WithEvents btnRegionen As System.Windows.Forms.Button
    Friend WithEvents lstRegionen As System.Windows.Forms.ListBox
    Friend WithEvents btnSchneeSync As System.Windows.Forms.Button
    Friend WithEvents lstSkigebiete As System.Windows.Forms.ListBox
    Friend WithEvents btnSchneeEntfernen As System.Windows.Forms.Button
    Friend WithEvents btnBericht As System.Windows.Forms.Button

    Friend WithEvents lblAutoSync As System.Windows.Forms.Label
    Friend WithEvents cboAutoSync As System.Windows.Forms.ComboBox
    Friend WithEvents btnAutoSync As System.Windows.Forms.Button
    Friend WithEvents chkLostage As System.Windows.Forms.CheckBox
    Friend WithEvents chkFarben As System.Windows.Forms.CheckBox
    Friend WithEvents btnFarbe1 As System.Windows.Forms.Button
    Friend WithEvents btnFarbe2 As System.Windows.Forms.Button
    Friend WithEvents btnFarbe3 As System.Windows.Forms.Button
    Friend WithEvents btnFarbenSpeichern As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tabs = New System.Windows.Forms.TabControl
        Me.tabAnmeldung = New System.Windows.Forms.TabPage
        Me.tabStaedte = New System.Windows.Forms.TabPage
        Me.tabSchnee = New System.Windows.Forms.TabPage
        Me.tabEinstellungen = New System.Windows.Forms.TabPage
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.lblPasswort = New System.Windows.Forms.Label
        Me.txtPasswort = New System.Windows.Forms.TextBox
        Me.btnRegistrieren = New System.Windows.Forms.Button
        Me.lblGeraet = New System.Windows.Forms.Label
        Me.lblGeraeteId = New System.Windows.Forms.Label
        Me.btnStadtliste = New System.Windows.Forms.Button
        Me.lstServer = New System.Windows.Forms.ListBox
        Me.btnHinzu = New System.Windows.Forms.Button
        Me.lstAuswahl = New System.Windows.Forms.ListBox
        Me.btnWetterSync = New System.Windows.Forms.Button
        Me.lstStaedte = New System.Windows.Forms.ListBox
        Me.btnStadtEntfernen = New System.Windows.Forms.Button
        Me.cboLand = New System.Windows.Forms.ComboBox
        Me.btnRegionen = New System.Windows.Forms.Button
        Me.lstRegionen = New System.Windows.Forms.ListBox
        Me.btnSchneeSync = New System.Windows.Forms.Button
        Me.lstSkigebiete = New System.Windows.Forms.ListBox
        Me.btnSchneeEntfernen = New System.Windows.Forms.Button
        Me.btnBericht = New System.Windows.Forms.Button
        Me.lblAutoSync = New System.Windows.Forms.Label
        Me.cboAutoSync = New System.Windows.Forms.ComboBox
        Me.btnAutoSync = New System.Windows.Forms.Button
        Me.chkLostage = New System.Windows.Forms.CheckBox
        Me.chkFarben = New System.Windows.Forms.CheckBox
        Me.btnFarbe1 = New System.Windows.Forms.Button
        Me.btnFarbe2 = New System.Windows.Forms.Button
        Me.btnFarbe3 = New System.Windows.Forms.Button
        Me.btnFarbenSpeichern = New System.Windows.Forms.Button
        '
        'tabs
        '
        Me.tabs.Location = New System.Drawing.Point(0, 0)
        Me.tabs.Size = New System.Drawing.Size(240, 272)
        Me.tabs.Controls.Add(Me.tabAnmeldung)
        Me.tabs.Controls.Add(Me.tabStaedte)
        Me.tabs.Controls.Add(Me.tabSchnee)
        Me.tabs.Controls.Add(Me.tabEinstellungen)
        '
        'tabAnmeldung
        '
        Me.tabAnmeldung.Text = "Konto"
        Me.lblUser.Location = New System.Drawing.Point(4, 10)
        Me.lblUser.Size = New System.Drawing.Size(64, 20)
        Me.lblUser.Text = "Benutzer"
        Me.txtUser.Location = New System.Drawing.Point(70, 8)
        Me.txtUser.Size = New System.Drawing.Size(156, 21)
        Me.lblPasswort.Location = New System.Drawing.Point(4, 38)
        Me.lblPasswort.Size = New System.Drawing.Size(64, 20)
        Me.lblPasswort.Text = "Passwort"
        Me.txtPasswort.Location = New System.Drawing.Point(70, 36)
        Me.txtPasswort.Size = New System.Drawing.Size(156, 21)
        Me.txtPasswort.PasswordChar = "*"c
        Me.btnRegistrieren.Location = New System.Drawing.Point(70, 64)
        Me.btnRegistrieren.Size = New System.Drawing.Size(156, 24)
        Me.btnRegistrieren.Text = "Registrieren"
        Me.lblGeraet.Location = New System.Drawing.Point(4, 100)
        Me.lblGeraet.Size = New System.Drawing.Size(222, 18)
        Me.lblGeraet.Text = "Geräte-ID"
        Me.lblGeraeteId.Location = New System.Drawing.Point(4, 118)
        Me.lblGeraeteId.Size = New System.Drawing.Size(222, 36)
        Me.tabAnmeldung.Controls.Add(Me.lblUser)
        Me.tabAnmeldung.Controls.Add(Me.txtUser)
        Me.tabAnmeldung.Controls.Add(Me.lblPasswort)
        Me.tabAnmeldung.Controls.Add(Me.txtPasswort)
        Me.tabAnmeldung.Controls.Add(Me.btnRegistrieren)
        Me.tabAnmeldung.Controls.Add(Me.lblGeraet)
        Me.tabAnmeldung.Controls.Add(Me.lblGeraeteId)
        '
        'tabStaedte
        '
        Me.tabStaedte.Text = "Städte"
        Me.btnStadtliste.Location = New System.Drawing.Point(4, 4)
        Me.btnStadtliste.Size = New System.Drawing.Size(108, 22)
        Me.btnStadtliste.Text = "Städte laden"
        Me.lstServer.Location = New System.Drawing.Point(4, 30)
        Me.lstServer.Size = New System.Drawing.Size(108, 108)
        Me.btnHinzu.Location = New System.Drawing.Point(118, 30)
        Me.btnHinzu.Size = New System.Drawing.Size(108, 22)
        Me.btnHinzu.Text = "Hinzufügen"
        Me.lstAuswahl.Location = New System.Drawing.Point(118, 56)
        Me.lstAuswahl.Size = New System.Drawing.Size(108, 56)
        Me.btnWetterSync.Location = New System.Drawing.Point(118, 116)
        Me.btnWetterSync.Size = New System.Drawing.Size(108, 22)
        Me.btnWetterSync.Text = "Wetter holen"
        Me.lstStaedte.Location = New System.Drawing.Point(4, 144)
        Me.lstStaedte.Size = New System.Drawing.Size(222, 69)
        Me.lstStaedte.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.btnStadtEntfernen.Location = New System.Drawing.Point(4, 218)
        Me.btnStadtEntfernen.Size = New System.Drawing.Size(108, 22)
        Me.btnStadtEntfernen.Text = "Entfernen"
        Me.tabStaedte.Controls.Add(Me.btnStadtliste)
        Me.tabStaedte.Controls.Add(Me.lstServer)
        Me.tabStaedte.Controls.Add(Me.btnHinzu)
        Me.tabStaedte.Controls.Add(Me.lstAuswahl)
        Me.tabStaedte.Controls.Add(Me.btnWetterSync)
        Me.tabStaedte.Controls.Add(Me.lstStaedte)
        Me.tabStaedte.Controls.Add(Me.btnStadtEntfernen)
        '
        'tabSchnee
        '
        Me.tabSchnee.Text = "Schnee"
        Me.cboLand.Location = New System.Drawing.Point(4, 4)
        Me.cboLand.Size = New System.Drawing.Size(60, 21)
        Me.cboLand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.btnRegionen.Location = New System.Drawing.Point(70, 4)
        Me.btnRegionen.Size = New System.Drawing.Size(156, 22)
        Me.btnRegionen.Text = "Skigebiete laden"
        Me.lstRegionen.Location = New System.Drawing.Point(4, 30)
        Me.lstRegionen.Size = New System.Drawing.Size(222, 82)
        Me.lstRegionen.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.btnSchneeSync.Location = New System.Drawing.Point(4, 116)
        Me.btnSchneeSync.Size = New System.Drawing.Size(108, 22)
        Me.btnSchneeSync.Text = "Schnee holen"
        Me.lstSkigebiete.Location = New System.Drawing.Point(4, 144)
        Me.lstSkigebiete.Size = New System.Drawing.Size(222, 69)
        Me.lstSkigebiete.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.btnSchneeEntfernen.Location = New System.Drawing.Point(4, 218)
        Me.btnSchneeEntfernen.Size = New System.Drawing.Size(108, 22)
        Me.btnSchneeEntfernen.Text = "Entfernen"
        Me.btnBericht.Location = New System.Drawing.Point(118, 218)
        Me.btnBericht.Size = New System.Drawing.Size(108, 22)
        Me.btnBericht.Text = "Bericht"
        Me.tabSchnee.Controls.Add(Me.cboLand)
        Me.tabSchnee.Controls.Add(Me.btnRegionen)
        Me.tabSchnee.Controls.Add(Me.lstRegionen)
        Me.tabSchnee.Controls.Add(Me.btnSchneeSync)
        Me.tabSchnee.Controls.Add(Me.lstSkigebiete)
        Me.tabSchnee.Controls.Add(Me.btnSchneeEntfernen)
        Me.tabSchnee.Controls.Add(Me.btnBericht)
        '
        'tabEinstellungen
        '
        Me.tabEinstellungen.Text = "Optionen"
        Me.lblAutoSync.Location = New System.Drawing.Point(4, 8)
        Me.lblAutoSync.Size = New System.Drawing.Size(222, 18)
        Me.lblAutoSync.Text = "Automatischer Sync"
        Me.cboAutoSync.Location = New System.Drawing.Point(4, 28)
        Me.cboAutoSync.Size = New System.Drawing.Size(222, 21)
        Me.cboAutoSync.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAutoSync.Items.AddRange(New Object() {"aus", "höchstens alle 15 Minuten", "einmal am Tag", "vormittags und ab 16 Uhr"})
        Me.btnAutoSync.Location = New System.Drawing.Point(118, 54)
        Me.btnAutoSync.Size = New System.Drawing.Size(108, 22)
        Me.btnAutoSync.Text = "Übernehmen"
        Me.chkLostage.Location = New System.Drawing.Point(4, 86)
        Me.chkLostage.Size = New System.Drawing.Size(222, 20)
        Me.chkLostage.Text = "Lostage anzeigen"
        Me.chkFarben.Location = New System.Drawing.Point(4, 116)
        Me.chkFarben.Size = New System.Drawing.Size(222, 20)
        Me.chkFarben.Text = "Eigene Textfarben"
        Me.btnFarbe1.Location = New System.Drawing.Point(4, 140)
        Me.btnFarbe1.Size = New System.Drawing.Size(72, 22)
        Me.btnFarbe1.Text = "Titel"
        Me.btnFarbe2.Location = New System.Drawing.Point(80, 140)
        Me.btnFarbe2.Size = New System.Drawing.Size(72, 22)
        Me.btnFarbe2.Text = "Text"
        Me.btnFarbe3.Location = New System.Drawing.Point(156, 140)
        Me.btnFarbe3.Size = New System.Drawing.Size(70, 22)
        Me.btnFarbe3.Text = "Lostage"
        Me.btnFarbenSpeichern.Location = New System.Drawing.Point(118, 166)
        Me.btnFarbenSpeichern.Size = New System.Drawing.Size(108, 22)
        Me.btnFarbenSpeichern.Text = "Farben speichern"
        Me.tabEinstellungen.Controls.Add(Me.lblAutoSync)
        Me.tabEinstellungen.Controls.Add(Me.cboAutoSync)
        Me.tabEinstellungen.Controls.Add(Me.btnAutoSync)
        Me.tabEinstellungen.Controls.Add(Me.chkLostage)
        Me.tabEinstellungen.Controls.Add(Me.chkFarben)
        Me.tabEinstellungen.Controls.Add(Me.btnFarbe1)
        Me.tabEinstellungen.Controls.Add(Me.btnFarbe2)
        Me.tabEinstellungen.Controls.Add(Me.btnFarbe3)
        Me.tabEinstellungen.Controls.Add(Me.btnFarbenSpeichern)
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(0, 274)
        Me.lblStatus.Size = New System.Drawing.Size(240, 20)
        '
        'Hauptfenster
        '
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.tabs)
        Me.Controls.Add(Me.lblStatus)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "Wetter Steuerung"

    End Sub

End Class
