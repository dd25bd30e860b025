Imports System.IO
Imports System.Reflection

''' <summary>
''' w3steuer's main window, opened the way the program opens it, in the tests' folder (which holds
''' the suite's programs and shipped data, like the install folder), behind the licence check:
''' syncDLL.secure.comId holds the stand-in's key.
''' </summary>
Public Module Fenster
    Private Const Privat As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' The plug-in's key as its setup leaves it, and an open main window.
    ''' </summary>
    Public Function Oeffnen(ByVal dienst As StandIn) As w3_steuer.Hauptfenster
        For Each ordner As String In {"fdv", "fdv1", Path.Combine("static", "day"), Path.Combine("static", "night")}
            Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ordner))
        Next
        FreshKey("wetter3MK", "show", 0, "hohe", 0, "showlos", 2, "losline1", "", "losline2", "",
                 "farbe", 0, "fu1", 0, "fu2", 0, "fu3", 0, "ft1", 0, "ft2", 0, "ft3", 0, "fl1", 0, "fl2", 0, "fl3", 0)
        syncDLL.secure.comId = dienst.Key
        Dim f As New w3_steuer.Hauptfenster
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' A control of the window.
    ''' </summary>
    Public Function Teil(Of T)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.GetType().GetProperty(name, Privat).GetValue(f, Nothing), T)
    End Function

    ''' <summary>
    ''' Runs the window's handler of a control, as a click does, with MitDialogen.
    ''' </summary>
    Public Function Klick(ByVal f As Form, ByVal name As String, Optional ByVal beiDialog As Action(Of Form) = Nothing) As List(Of String)
        Return MitDialogen(Sub() f.GetType().GetMethod(name & "_Click", Privat).Invoke(f, New Object() {f, EventArgs.Empty}), beiDialog)
    End Function

    ''' <summary>
    ''' Runs an action of the programs. A dialog that it opens is handed to beiDialog, or else
    ''' answered with OK; what the dialogs showed comes back: a message box's text (Mono keeps it in
    ''' msgbox_text), or else the dialog's type name.
    ''' </summary>
    Public Function MitDialogen(ByVal aktion As Action, Optional ByVal beiDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim dialoge As New List(Of String)
        Dim uhr As New Timer With {.Interval = 200}
        AddHandler uhr.Tick, Sub()
                                 For Each offen As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If offen.Modal AndAlso offen.Visible Then
                                         Dim text As Reflection.FieldInfo = offen.GetType().GetField("msgbox_text", Privat)
                                         dialoge.Add(If(text Is Nothing, offen.GetType().Name, CStr(text.GetValue(offen))))
                                         If beiDialog Is Nothing Then offen.DialogResult = DialogResult.OK Else beiDialog(offen)
                                     End If
                                 Next
                             End Sub
        uhr.Start()
        Try
            aktion()
        Finally
            uhr.Stop()
        End Try
        Return dialoge
    End Function

    ''' <summary>
    ''' On the Städte tab: loads the service's cities, picks these and fetches their weather.
    ''' </summary>
    Public Function WetterHolen(ByVal f As Form, ByVal ParamArray staedte() As String) As List(Of String)
        Dim dialoge As List(Of String) = Klick(f, "btnStadtliste")
        For Each stadt As String In staedte
            Teil(Of ListBox)(f, "lstServer").SelectedItem = stadt
            Klick(f, "btnHinzu")
        Next
        dialoge.AddRange(Klick(f, "btnWetterSync"))
        Return dialoge
    End Function

    ''' <summary>
    ''' On the Schnee tab: for each country, loads its resorts, picks the first and fetches its snow.
    ''' </summary>
    Public Function SchneeHolen(ByVal f As Form, ByVal ParamArray laender() As Integer) As List(Of String)
        Dim dialoge As New List(Of String)
        For Each land As Integer In laender
            Teil(Of ComboBox)(f, "cboLand").SelectedIndex = land
            dialoge.AddRange(Klick(f, "btnRegionen"))
            Teil(Of ListBox)(f, "lstRegionen").SetSelected(0, True)
            dialoge.AddRange(Klick(f, "btnSchneeSync"))
        Next
        Return dialoge
    End Function
End Module
