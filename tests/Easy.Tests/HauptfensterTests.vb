Imports System.Reflection
Imports Easy

' Main-window jobs: J02 main tree (Z last file list, R radio), J03 Extras menu (CmExtras, cloud login),
' J09 settings (einstellungen, Easys.ini), J10 quickstarts (Ctrl+Q quickies, QDialog) and open quickly
' (Ö openquick), J11 MyApps (P: calculator, Unicode table, memo files, process list, sun and moon from
' sasu<year>.txt, file search), J12 timers (reminders "MLD:"/"QS:", demo limit),
' J44 internet (Alt+I, links through Gießkanne/ÖffneOderDownload), with the rules they rest on.
Public Class HauptfensterTests
    ''' <summary>
    ''' Private and public instance members are both included, so Rufe and Feld can reach event
    ''' handlers and fields that the forms do not expose.
    ''' </summary>
    Private Const Bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private Shared Function F() As Form1
        Return Global.Easy.My.MyProject.Forms.Form1
    End Function

    ''' <summary>
    ''' The method is looked up by name only. Overloads that share a name make GetMethod throw, and
    ''' a wrong name gives Nothing, which then fails on Invoke.
    ''' </summary>
    Private Shared Function Rufe(o As Object, n As String, ParamArray a() As Object) As Object
        Return o.GetType.GetMethod(n, Bf).Invoke(o, a)
    End Function

    ''' <summary>
    ''' This returns the FieldInfo, not the value. Callers read and write it with GetValue and
    ''' SetValue against the same instance.
    ''' </summary>
    Private Shared Function Feld(o As Object, n As String) As FieldInfo
        Return o.GetType.GetField(n, Bf)
    End Function

    ' Picks an Extras menu item as Enter or a click does (an item the menu lacks is made up).
    Private Shared Sub Menü(text As String)
        ' FirstOrDefault gives Nothing for a text the menu does not show. In that case a fresh
        ' item with that text is built, so the handler still sees the text it switches on.
        Dim it = F.CmExtras.Items.Cast(Of ToolStripItem).FirstOrDefault(Function(i) i.Text = text)
        Rufe(F, "CmExtras_ItemClicked", F.CmExtras, New ToolStripItemClickedEventArgs(If(it, New ToolStripMenuItem(text))))
    End Sub

    ' Runs a and puts the files back as they were.
    Private Shared Sub MitDateien(dateien As String(), a As Action)
        Dim alt = dateien.Select(Function(d) If(File.Exists(d), File.ReadAllBytes(d), Nothing)).ToArray()
        Try
            a()
        Finally
            For i = 0 To dateien.Length - 1
                If alt(i) Is Nothing Then File.Delete(dateien(i)) Else File.WriteAllBytes(dateien(i), alt(i))
            Next
        End Try
    End Sub

    ' The text of a MessageBox (Mono keeps it in a private field).
    Private Shared Function BoxText(d As Form) As String
        ' The first string field that contains a space is taken, so strings without spaces are
        ' skipped. The result depends on the order reflection lists the fields, and it is Nothing
        ' when no such field exists.
        Return d.GetType.GetFields(Bf).Select(Function(fi) TryCast(fi.GetValue(d), String)).FirstOrDefault(Function(s) s IsNot Nothing AndAlso s.Contains(" "))
    End Function

    ''' <summary>
    ''' This is a depth-first search that checks each parent before its children and an earlier
    ''' sibling's subtree before later siblings. The first node whose text begins with anfang wins;
    ''' Nothing means there was no match.
    ''' </summary>
    Private Shared Function Knoten(n As TreeNodeCollection, anfang As String) As TreeNode
        For Each k As TreeNode In n
            If k.Text.StartsWith(anfang) Then Return k
            Dim t = Knoten(k.Nodes, anfang)
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function

    ' ---------- J02 main tree ----------

    <Fact>
    Public Sub J02_ZZeigtDenOrdnerDerZuletztGeoeffnetenDatei()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' AltDatei and the prv file are backed up together with the test file, because
                   ' opening a file writes the prv file, as checked below.
                   Dim a = Module1.ppEditor & "hauptfenster-z.txt", prv = Module1.Ppp & "Easys.prv"
                   MitDateien({Module1.AltDatei, prv, a},
                       Sub()
                           File.WriteAllText(a, "Z")
                           ' Opening the file through the main form records it. The editor window
                           ' that opens is closed straight away.
                           F.ÖffneDatei(a)
                           Global.Easy.My.MyProject.Forms.texte.Close()
                           ' Form1_Load reads it back after a restart
                           Assert.Equal(Module1.ppEditor & vbTab & a, File.ReadAllText(prv))
                           Taste(F.tv, Keys.Z)
                           Try
                               Ui.Warte(300)
                               Assert.True(Global.Easy.My.MyProject.Forms.DateiEinfügen.Visible)
                               ' An entry's text is the file name followed by two spaces and then
                               ' its other columns.
                               Assert.Contains(Global.Easy.My.MyProject.Forms.DateiEinfügen.Lsv.Items.Cast(Of ListViewItem), Function(i) i.Text.StartsWith("hauptfenster-z.txt  "))
                           Finally
                               Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                           End Try
                       End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub J02_RZeigtDieSenderUndGibtEinenDemSpieler()
        Ui.Run(Sub()
                   Ui.Starte()
                   MitDateien({Module1.AltDatei, Module1.Ppp & "Easys.prv"},
                       Sub()
                           Taste(F.tv, Keys.R)
                           Dim d = Global.Easy.My.MyProject.Forms.DateiEinfügen
                           Try
                               Ui.Warte(300)
                               ' Nodes("deutschland") looks up the node by its key, the Name, not
                               ' by its text.
                               d.Tv.SelectedNode = d.Tv.Nodes("deutschland")
                               Taste(d.Tv, Keys.Enter)
                               Ui.Warte(300)
                               ' Enter on the station list must set a .m3u VideoDatei and show the
                               ' video form. Both forms are closed in Finally.
                               Taste(d.Lsv, Keys.Enter)
                               Assert.EndsWith(".m3u", Module1.VideoDatei)
                               Assert.True(Global.Easy.My.MyProject.Forms.video.Visible)
                           Finally
                               Global.Easy.My.MyProject.Forms.video.Close()
                               d.Close()
                           End Try
                       End Sub)
               End Sub)
    End Sub

    ' ---------- J03 Extras menu ----------

    <Fact>
    Public Sub J03_ExtrasMenueOeffnetSeineDialoge()
        Dim gezeigt As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   ' X on the first root node opens the Extras menu. It is closed again at once,
                   ' because the items are then picked through Menü.
                   F.tv.SelectedNode = F.tv.Nodes(0)
                   Taste(F.tv, Keys.X)
                   Assert.True(F.CmExtras.Visible)
                   F.CmExtras.Close()
                   ' The hook records the type name and Module1.Prompt at the moment each form is
                   ' handed to it. The entries keep that order and are checked after the run, one
                   ' per item picked.
                   Ui.Vorher = Function(d As Form) As Boolean
                                   gezeigt.Add(d.GetType.Name & ":" & Module1.Prompt)
                                   Return False
                               End Function
                   For Each t In {"Einstellungsverwaltung", "Mailkonten einrichten und bearbeiten", "Über EASYS und mehr", "Aktivierungsinformationen"}
                       Menü(t)
                   Next
                   ' This item opens DateiEinfügen and sets the private import flag. Both are
                   ' undone in Finally so that other tests start clean.
                   Menü("FUndA DB importieren / Standardimport / Listendatei")
                   Try
                       Assert.True(Global.Easy.My.MyProject.Forms.DateiEinfügen.Visible)
                       Assert.True(Feld(F, "FUndAImportnachES").GetValue(F))
                   Finally
                       Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                       Feld(F, "FUndAImportnachES").SetValue(F, False)
                   End Try
               End Sub)
        Assert.StartsWith("einstellungen:", gezeigt(0))
        Assert.StartsWith("KontenEinstellung:", gezeigt(1))
        Assert.StartsWith("mld:Easys Version ", gezeigt(2))
        Assert.StartsWith("mld:Aktivierungsinformationen:" & vbCrLf & "Programm-ID ", gezeigt(3))
    End Sub

    <Fact>
    Public Sub J03_UpdatepruefungBleibtInDerDemoZu()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim pd = Module1.Ppp
                   ' The demo's menu does not offer this item, yet Menü below still raises it by
                   ' building an item with that text.
                   Assert.DoesNotContain("Prüfung auf Updates", F.CmExtras.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                   MitDateien({pd & "ab2017.txt", pd & "rsknew.exe", pd & "pau.sys"},
                       Sub()
                           ' The number of messages shown so far. An unchanged count afterwards
                           ' proves the demo displayed nothing.
                           Dim n = Ui.Gezeigt.Count
                           Menü("Prüfung auf Updates")
                           Assert.True(F.TimerUpdate.Enabled)
                           ' The tick handler is called directly instead of waiting for the timer
                           ' to fire.
                           Rufe(F, "TimerUpdate_Tick", F.TimerUpdate, EventArgs.Empty)
                           ' the server offers 26.1.1 (newer than 25.3.1), yet the demo shows no offer and starts no esupdate
                           Assert.Equal("", Feld(F, "DaIstEinRunterladFehler").GetValue(F))
                           ' The version file is still written with what the server answered, even
                           ' though nothing is offered.
                           Assert.StartsWith("26.1.1", File.ReadAllText(pd & "ab2017.txt"))
                           Assert.NotEqual("", Feld(F, "DemoVersion").GetValue(F))
                           Assert.Equal(n, Ui.Gezeigt.Count)
                           ' The tick switches the timer off, so the check runs only once.
                           Assert.False(F.TimerUpdate.Enabled)
                       End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub CloudanmeldungMitUnbekannterAktivierungAbgelehnt()
        Dim formen As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim icoo = Module1.Ppp & "easys.icoo"
                   ' Every form is recorded, and its first TextBox, if it has one, is filled with
                   ' made-up login data.
                   Ui.Vorher = Function(d As Form) As Boolean
                                   formen.Add(d.GetType.Name)
                                   Dim tb = d.Controls.OfType(Of TextBox).FirstOrDefault()
                                   If tb IsNot Nothing Then tb.Text = "Max Muster 123456"
                                   Return False
                               End Function
                   Menü("Cloudanmeldung")
                   Assert.Equal("Die Anmeldeinformationen sind nicht richtig." & vbCrLf & "Die Nutzung der Cloud ist daher nicht möglich!", Module1.Prompt)
                   ' A refused login writes no icoo file.
                   Assert.False(File.Exists(icoo))
               End Sub)
        ' Exactly three forms went through the hook during the whole run. This is counted after
        ' Ui.Run has returned.
        Assert.Equal(3, formen.Count)
    End Sub

    <Fact>
    Public Sub CloudanmeldungAngemeldetNenntDieCloudbefehle()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim icoo = Module1.Ppp & "easys.icoo"
                   MitDateien({icoo},
                       Sub()
                           ' behind the login (the demo refuses the login itself): its file is there
                           File.WriteAllText(icoo, New String("x"c, 130))
                           Menü("Cloudanmeldung")
                           Assert.StartsWith("Du bist schon bei Deiner Cloud angemeldet.", Module1.Prompt)
                           ' The prompt lists the cloud commands, each on a line of its own.
                           Assert.Contains(vbCrLf & "öffne datenbank Name" & vbCrLf, Module1.Prompt)
                       End Sub)
                   ' This reads the password again once the icoo file has been put back, so
                   ' nothing read during the test stays in the module.
                   Module1.PWAusDateiAuslesen()
               End Sub)
    End Sub

    ' ---------- J09 settings ----------

    <Fact>
    Public Sub J09_WortumbruchAendernUndMitEnterSpeichern()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim ini = Module1.Ppp & "Easys.ini"
                   MitDateien({ini},
                       Sub()
                           Dim e = Global.Easy.My.MyProject.Forms.einstellungen
                           e.Show()
                           Ui.Warte(200)
                           Try
                               ' The spaces before and after the text are part of what is searched
                               ' for, because Knoten compares the start of the node text.
                               Dim k = Knoten(e.Tv.Nodes, " Autom. Wortumbruch ")
                               e.Tv.SelectedNode = k
                               ' Escape drops a change that wasn't saved, as the cancel button does.
                               Dim vorher = Module1.BreiteImText
                               Ui.Eingabe = "123"
                               ' Space on a node starts editing it with the value from Ui.Eingabe.
                               ' The handler is called directly with a KeyPressEventArgs.
                               Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(" "c))
                               ' Escape is sent to the form's own KeyDown handler, not to the
                               ' tree.
                               Rufe(e, "einstellungen_KeyDown", e, New KeyEventArgs(Keys.Escape))
                               Assert.Equal(vorher, Module1.BreiteImText)
                               Ui.Eingabe = "100"
                               Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(" "c))
                               ' The new width appears in the node text at once, but it is written
                               ' to the ini only by the Enter further down.
                               Assert.Equal(" Autom. Wortumbruch 100", k.Text)
                               ' A network folder that can't be reached is refused and not kept.
                               Dim o = Knoten(e.Tv.Nodes, "Für Komma")
                               Dim alt = o.Text
                               e.Tv.SelectedNode = o
                               ' A UNC path to a host that does not exist.
                               Ui.Eingabe = "\\keinrechner\daten"
                               Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(" "c))
                               Assert.Equal("Das angegebene Netzwerkgerät ist nicht verfügbar!", Ui.Gezeigt.Last)
                               Assert.Equal(alt, o.Text)
                               ' The reply signature editor left with cancel keeps the signature, which Enter then saves,
                               ' a tab in it as a space, so the fields after it keep their places.
                               Module1.AWSignatur = "Gruß" & vbTab & "Hans"
                               e.Tv.SelectedNode = Knoten(e.Tv.Nodes, "Antwort- und Weiterleitungsdesigner")
                               Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(" "c))
                               e.Rtf.Text = "Tschüss"
                               Rufe(e, "CmdAbbruch_Click", e.CmdAbbruch, EventArgs.Empty)
                               e.Tv.SelectedNode = k
                               ' ChrW(13) is Enter as a KeyPress character. It saves the settings
                               ' and hides the form.
                               Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(ChrW(13)))
                               Assert.False(e.Visible)
                           Finally
                               e.Close()
                           End Try
                           ' Field 40 of the tab-split ini file holds the word wrap width.
                           Assert.Equal("100", File.ReadAllText(ini).Split(vbTab)(40))
                           Assert.Contains(vbTab & "Gruß Hans" & vbTab, File.ReadAllText(ini))
                           Assert.Equal(100, Module1.BreiteImText)
                       End Sub)
                   ' The settings are loaded again from the restored ini, so the width and
                   ' signature from this test do not stay in the module.
                   Module1.LadeVoreinstellungen()
               End Sub)
    End Sub

    <Fact>
    Public Sub J09_BuchstabeWaehltDenNaechstenKnotenDerEinstellungen()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim e = Global.Easy.My.MyProject.Forms.einstellungen
                   e.Show()
                   Ui.Warte(200)
                   Try
                       Module1.FormenAnschließen(Nothing, EventArgs.Empty)
                       ' as Windows' tree view: the next node with that letter, round to the first
                       For Each t In {"Ordnerkurzangaben festlegen für", "OrdnerVoreinstellungen ändern für", "Ordnerkurzangaben festlegen für"}
                           ' OnKeyPress is protected on the tree view and is reached through
                           ' reflection, so the letter goes through the control's own key
                           ' handling.
                           Rufe(e.Tv, "OnKeyPress", New KeyPressEventArgs("o"c))
                           Assert.Equal(t, e.Tv.SelectedNode.Text)
                       Next
                       ' characters typed within a second make one search text, as in Windows' incremental search
                       Ui.Warte(1100)
                       ' "d" and then "r", sent within the one-second window, make up the search
                       ' text "dr", which matches "Druck..." with case ignored.
                       For Each z In "dr" : Rufe(e.Tv, "OnKeyPress", New KeyPressEventArgs(z)) : Next
                       Assert.Equal("DruckschriftAuswahl und Größe", e.Tv.SelectedNode.Text)
                   Finally
                       e.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EasysIniJedesFeldAnSeinemPlatzUndAufruestung()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim ini = Module1.Ppp & "Easys.ini"
                   ' The default string ends with a tab, so Split gives 102 parts: 101 fields and
                   ' an empty last part.
                   Dim felder = Module1.DefaultIni.Split(vbTab)
                   Assert.Equal(102, felder.Length)
                   MitDateien({ini},
                       Sub()
                           ' a 61-field file (field 60 "0") is brought to 101 fields and then read in full
                           felder(40) = "99"
                           ' This writes 60 default fields, then "0" as field 60 and a trailing
                           ' tab. That makes 61 fields, and Split would give an empty 62nd part.
                           File.WriteAllText(ini, String.Join(vbTab, felder.Take(60)) & vbTab & "0" & vbTab)
                           Module1.LadeVoreinstellungen()
                           Dim v = File.ReadAllText(ini).Split(vbTab)
                           Assert.Equal(102, v.Length)
                           Assert.Equal("61", v(60))
                           ' A second load reads the upgraded file in full, and it must keep field
                           ' 40 from the old file.
                           Module1.LadeVoreinstellungen()
                           Assert.Equal("99", File.ReadAllText(ini).Split(vbTab)(40))
                           ' saving writes each setting where loading reads it
                           Dim e = Global.Easy.My.MyProject.Forms.einstellungen
                           e.Show()
                           Ui.Warte(200)
                           ' These values are set directly in the module. Saving must put them
                           ' into fields 74, 82 and 90.
                           Module1.BrlZeileI = 42 : Module1.UpdatecheckI = 1 : Module1.NotizenOhneRSPI = 1
                           Rufe(e, "EinstellungenSpeichern")
                           Dim erst = File.ReadAllText(ini)
                           v = erst.Split(vbTab)
                           Assert.Equal(102, v.Length)
                           Assert.Equal({"99", "42", "1", "1"}, {v(40), v(74), v(82), v(90)})
                           Assert.Equal(42, Module1.BrlZeileI)
                           ' The default instance is fetched again, which gives a new form if
                           ' saving disposed the old one.
                           e = Global.Easy.My.MyProject.Forms.einstellungen
                           e.Show()
                           Ui.Warte(200)
                           Rufe(e, "EinstellungenSpeichern")
                           ' A second save with nothing changed must write the identical file,
                           ' which shows that load and save use the same place for every field.
                           Assert.Equal(erst, File.ReadAllText(ini))
                       End Sub)
                   Module1.LadeVoreinstellungen()
               End Sub)
    End Sub

    <Fact>
    Public Sub WortumbruchNurZwischen20Und1024()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim ini = Module1.Ppp & "Easys.ini"
                   MitDateien({ini},
                       Sub()
                           Dim e = Global.Easy.My.MyProject.Forms.einstellungen
                           e.Show()
                           Ui.Warte(200)
                           Dim k = Knoten(e.Tv.Nodes, " Autom. Wortumbruch ")
                           ' The node text and the current width as a string are both kept, to
                           ' compare against after the refused input.
                           Dim vorher = k.Text, alt = Module1.BreiteImText.ToString
                           e.Tv.SelectedNode = k
                           ' 5 lies below the lower bound of 20.
                           Ui.Eingabe = "5"
                           Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(" "c))
                           Assert.Equal("Hier sind nur Werte zwischen 20 und 1024 zulässig!", Module1.Prompt)
                           Assert.Equal(vorher, k.Text)
                           Rufe(e, "Tv_KeyPress", e.Tv, New KeyPressEventArgs(ChrW(13)))
                           ' Enter saves, and field 40 must still hold the width from before the
                           ' refused input.
                           Assert.Equal(alt, File.ReadAllText(ini).Split(vbTab)(40))
                       End Sub)
                   Module1.LadeVoreinstellungen()
               End Sub)
    End Sub

    ' ---------- J10 quickstarts, open quickly ----------

    <Fact>
    Public Sub J10_NeuerQuickstartUndStartMitStrgQ()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim ziel = Module1.PpVerschiedenes
                   MitDateien({Module1.QSD},
                       Sub()
                           ' The hook fills the quickstart dialog with a name and a target, clicks
                           ' OK itself and returns True.
                           Ui.Vorher = Function(d As Form) As Boolean
                                           If Not TypeOf d Is QDialog Then Return False
                                           Dim q = CType(d, QDialog)
                                           q.RtfName.Text = "Testordner" : q.RtfInhalt.Text = ziel
                                           Rufe(q, "CmdOK_Click", q.CmdOK, EventArgs.Empty)
                                           Return True
                                       End Function
                           Taste(F.LstNeue, Keys.Q)
                           ' Each QSD line holds a name, one space and a target.
                           Assert.Contains("Testordner " & ziel, File.ReadAllLines(Module1.QSD))
                           Ui.Vorher = Function(d As Form) As Boolean
                                           If Not TypeOf d Is quickies Then Return False
                                           Dim q = CType(d, quickies)
                                           ' First throws if no entry starts with the name
                                           ' followed by a space.
                                           q.lsv.Items.Cast(Of ListViewItem).First(Function(i) i.Text.StartsWith("Testordner ")).Selected = True
                                           Rufe(q, "lsv_KeyDown", q.lsv, New KeyEventArgs(Keys.Enter))
                                           Return True
                                       End Function
                           Taste(F.tv, Keys.Q Or Keys.Control)
                           Try
                               Dim d = Global.Easy.My.MyProject.Forms.DateiEinfügen
                               Ui.Warte(300)
                               Assert.True(d.Visible)
                               Assert.Equal("Verschiedenes", d.Tv.SelectedNode.Name)
                           Finally
                               Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                           End Try
                       End Sub)
                   ' The quickstarts are loaded again from the restored file.
                   Module1.LadeQuickis()
               End Sub)
    End Sub

    <Fact>
    Public Sub QuickstartNameOhneLeerraumUndUeberschreiben()
        Ui.Run(Sub()
                   Ui.Starte()
                   MitDateien({Module1.QSD},
                       Sub()
                           ' Two existing entries. The round with "alpha" shows that names match
                           ' without regard to case, since it replaces "Alpha".
                           File.WriteAllText(Module1.QSD, "Alpha C:\a.txt" & vbCrLf & "Beta C:\b.txt" & vbCrLf)
                           Module1.LadeQuickis()
                           For Each name In {"Neu er", "alpha"}
                               Dim los = False
                               Ui.Vorher = Function(d As Form) As Boolean
                                               ' Every form other than QDialog, such as a message
                                               ' or the question about overwriting, gets Yes and is
                                               ' dealt with. los lets the QDialog be handled only
                                               ' once per round.
                                               If Not TypeOf d Is QDialog Then d.DialogResult = DialogResult.Yes : Return True
                                               If los Then Return True
                                               los = True
                                               Dim q = CType(d, QDialog)
                                               ' BeginInvoke puts off the typing until ShowDialog's
                                               ' loop is running, so the keys reach the open
                                               ' dialog.
                                               q.BeginInvoke(Sub()
                                                                 q.RtfName.Text = name
                                                                 Taste(q, Keys.Enter)
                                                                 ' If Enter refused the name, the dialog is still
                                                                 ' open. Escape then closes it so that ShowDialog
                                                                 ' returns.
                                                                 If q.Visible Then Taste(q, Keys.Escape)
                                                             End Sub)
                                               Return True
                                           End Function
                               Module1.EingabeES = "C:\neu.txt"
                               Global.Easy.My.MyProject.Forms.QDialog.ShowDialog()
                           Next
                           Assert.Contains("Im Namen für die Verknüpfung dürfen keine Leerräume sein!", Ui.Gezeigt)
                           ' "Neu er" added nothing, and "alpha" overwrote "Alpha": the entry kept
                           ' its place, took the new case and got the new target.
                           Assert.Equal({"alpha C:\neu.txt", "Beta C:\b.txt"}, File.ReadAllLines(Module1.QSD))
                       End Sub)
                   Module1.LadeQuickis()
               End Sub)
    End Sub

    <Fact>
    Public Sub J10_OeZeigtZuletztGeoeffneteUndOeffnetSie()
        Dim gezeigt As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim a = Module1.ppEditor & "hauptfenster-a.txt", b = Module1.ppEditor & "hauptfenster-b.txt"
                   File.WriteAllText(a, "A") : File.WriteAllText(b, "B")
                   Dim alt = Module1.AltStringES
                   MitDateien({Module1.AltDatei, a, b},
                       Sub()
                           ' Entries are separated by ChrW(7), with the latest last. The form
                           ' starts on b, Up moves to a and stops there, and opening a moves it to
                           ' the end, which gives b and then a.
                           Module1.AltStringES = a & ChrW(7) & b & ChrW(7)
                           Ui.Vorher = Function(d As Form) As Boolean
                                           If Not TypeOf d Is openquick Then Return False
                                           Dim o = CType(d, openquick)
                                           gezeigt.Add(o.rtf.Text)
                                           For Each k In {Keys.Up, Keys.Up, Keys.Down, Keys.Up}
                                               Rufe(o, "rtf_KeyDown", o.rtf, New KeyEventArgs(k))
                                               gezeigt.Add(o.rtf.Text)
                                           Next
                                           ' After a typed key, Down and Up show the list entries whole again.
                                           Rufe(o, "rtf_KeyPress", o.rtf, New KeyPressEventArgs("q"c))
                                           For Each k In {Keys.Down, Keys.Up}
                                               Rufe(o, "rtf_KeyDown", o.rtf, New KeyEventArgs(k))
                                               gezeigt.Add(o.rtf.Text)
                                           Next
                                           Rufe(o, "rtf_KeyDown", o.rtf, New KeyEventArgs(Keys.Enter))
                                           Return True
                                       End Function
                           Taste(F.tv, Keys.Oem1)  ' the Ö key as Mono reports it on a German keymap
                           Try
                               Assert.True(Global.Easy.My.MyProject.Forms.texte.Visible)
                               Assert.Equal(b & ChrW(7) & a & ChrW(7), Module1.AltStringES)
                           Finally
                               Global.Easy.My.MyProject.Forms.texte.Close()
                               Module1.AltStringES = alt
                           End Try
                       End Sub)
               End Sub)
        ' Each shown entry is the file name, a space, a tab, a space and then the folder.
        Dim ea = "hauptfenster-a.txt " & vbTab & " " & Module1.ppEditor, eb = "hauptfenster-b.txt " & vbTab & " " & Module1.ppEditor
        Assert.Equal({eb, ea, ea, eb, ea, eb, ea}, gezeigt)
    End Sub

    ' ---------- J11 MyApps ----------

    <Fact>
    Public Sub J11_RechnerAusProgrammeRechnet()
        Ui.Run(Sub()
                   Ui.Starte()
                   Ui.Eingabe = "3,5 * 4"
                   Dim los = False
                   Ui.Vorher = Function(d As Form) As Boolean
                                   ' True is returned for the calculator form, yet the calculation
                                   ' still runs with Ui.Eingabe and sets Prompt and
                                   ' RechenErgebnis.
                                   If TypeOf d Is rechner Then Return True
                                   If Not TypeOf d Is MyApps Or los Then Return False
                                   los = True
                                   Dim m = CType(d, MyApps)
                                   ' R is sent through BeginInvoke, so it arrives once MyApps'
                                   ' modal loop is running. los limits this to a single time.
                                   m.BeginInvoke(Sub() Rufe(m, "Tv_KeyDown", m.Tv, New KeyEventArgs(Keys.R)))
                                   Return True
                               End Function
                   Taste(F.tv, Keys.P)
                   Assert.Equal("3,5 * 4 = 14", Module1.Prompt)
                   Assert.Equal("14", Module1.RechenErgebnis)
               End Sub)
    End Sub

    <Fact>
    Public Sub RechneMalGeteiltUndKommazahlen()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' Splitting at "=" gives the input and the expected ErgebnisES. Numbers use a
                   ' decimal comma both in and out, and a negative result keeps its minus sign.
                   For Each r In {"3,5 * 4=14", "10 / 4=2,5", "3,5 * 4 / 1 + 2,55=16,55", "7 - 10=-3", "2,5=2,5"}
                       Module1.Rechne(r.Split("="c)(0))
                       Assert.Equal(r.Split("="c)(1), Module1.ErgebnisES)
                   Next
                   ' An operator at the end with no number after it is refused with this prompt.
                   Module1.Rechne("3 +")
                   Assert.Equal("Unzulässige Eingabe!", Module1.Prompt)
                   Module1.Rechne("2 x 3")
                   ' An unknown operator such as x leaves both the result and the prompt empty.
                   Assert.Equal({"", ""}, {Module1.ErgebnisES, Module1.Prompt})
               End Sub)
    End Sub

    ' Shows MyApps as P does (without its modal loop) and presses Enter on the node that starts with text.
    Private Shared Function Apps(text As String) As MyApps
        Dim m = Global.Easy.My.MyProject.Forms.MyApps
        m.Show()
        Ui.Warte(100)
        ' Knoten gives Nothing when no node matches, and then no node is selected before Enter.
        m.Tv.SelectedNode = Knoten(m.Tv.Nodes, text)
        Rufe(m, "Tv_KeyDown", m.Tv, New KeyEventArgs(Keys.Enter))
        Return m
    End Function

    <Fact>
    Public Sub UnicodeTabelleAbWertUndUntergrenze()
        Ui.Run(Sub()
                   Ui.Starte()
                   Ui.Eingabe = "65"
                   Dim m = Apps(" Unicode ab dem Wert")
                   Try
                       ' Lines in the box are separated by LF. Each entry is "code=character"
                       ' followed by two spaces, and a line holds seven entries.
                       Dim zeilen = m.rtf.Text.Split(vbLf)
                       Assert.Equal("65=A  66=B  67=C  68=D  69=E  70=F  71=G  ", zeilen(0))
                       ' Starting at 65, the table ends at 321, which is 257 values (65 through
                       ' 321).
                       Assert.EndsWith("321=" & ChrW(321) & "  ", m.rtf.Text)
                       Assert.True(m.rtf.ReadOnly)
                       ' the upper bound that the message names: code points past 65535 too
                       Ui.Eingabe = "99999"
                       ' Escape in the table goes back to the tree, and Enter on the node that is
                       ' still selected then reads the new Ui.Eingabe.
                       Rufe(m, "rtf_KeyDown", m.rtf, New KeyEventArgs(Keys.Escape))
                       Rufe(m, "Tv_KeyDown", m.Tv, New KeyEventArgs(Keys.Enter))
                       ' Starting at 99999 the table again holds 257 values, ending at 100255.
                       ' That is past the 16-bit range, so ConvertFromUtf32 builds a surrogate
                       ' pair.
                       Assert.EndsWith("100255=" & Char.ConvertFromUtf32(100255) & "  ", m.rtf.Text)
                       Ui.Eingabe = "32"
                       Rufe(m, "rtf_KeyDown", m.rtf, New KeyEventArgs(Keys.Escape))
                       Assert.True(m.Tv.Visible)
                       m.Tv.SelectedNode = Knoten(m.Tv.Nodes, " Unicode ab dem Wert")
                       Rufe(m, "Tv_KeyDown", m.Tv, New KeyEventArgs(Keys.Enter))
                       ' 32 lies below the lower bound of 33, so no table is built and this
                       ' message appears.
                       Assert.Equal("Der wert muss zwischen 33 und 99999 liegen!", Module1.Prompt)
                   Finally
                       m.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MemodateiAnlegenUndWaehlen()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' The new file lands in PpVerschiedenes, with ".memos" added to the name that
                   ' was typed.
                   Dim neu = Module1.PpVerschiedenes & "hauptfenstertest.memos", alt = Module1.MemoDatei
                   Try
                       Ui.Eingabe = "hauptfenstertest"
                       Dim m = Apps(" MemoDatei wählen")
                       Assert.Equal(" neue Memodatei anlegen", m.LstMemos.Items(0))
                       Rufe(m, "LstMemos_KeyDown", m.LstMemos, New KeyEventArgs(Keys.Enter))
                       Assert.True(File.Exists(neu))
                       ' The same name again keeps the file's memos and lists it once; a cancelled name makes no file.
                       File.WriteAllText(neu, "Brot kaufen")
                       m.LstMemos.SelectedIndex = 0
                       Rufe(m, "LstMemos_KeyDown", m.LstMemos, New KeyEventArgs(Keys.Enter))
                       Assert.Equal("Brot kaufen", File.ReadAllText(neu))
                       Assert.Single(m.LstMemos.Items.Cast(Of String).Where(Function(x) x = "hauptfenstertest.memos"))
                       Ui.Antwort = DialogResult.Cancel
                       m.LstMemos.SelectedIndex = 0
                       Rufe(m, "LstMemos_KeyDown", m.LstMemos, New KeyEventArgs(Keys.Enter))
                       Ui.Antwort = DialogResult.OK
                       ' After Cancel, no file named only ".memos" has appeared.
                       Assert.False(File.Exists(Module1.PpVerschiedenes & ".memos"))
                       m.LstMemos.SelectedItem = "hauptfenstertest.memos"
                       ' Enter on an existing file chooses it: the form closes and MemoDatei
                       ' points to that file.
                       Rufe(m, "LstMemos_KeyDown", m.LstMemos, New KeyEventArgs(Keys.Enter))
                       Assert.False(m.Visible)
                       Assert.Equal(neu, Module1.MemoDatei)
                   Finally
                       Module1.MemoDatei = alt
                       File.Delete(neu)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MemosEditierenOhneMemodateiSpeichertSie()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim alt = Module1.MemoDatei
                   ' This file does not exist yet; saving must create it.
                   Module1.MemoDatei = Module1.PpVerschiedenes & "ohne.memos"
                   Dim m = Apps("Memos editieren")
                   Try
                       m.rtf.Text = "Zahnarzt" & vbLf & "Apotheke"
                       Rufe(m, "rtf_KeyDown", m.rtf, New KeyEventArgs(Keys.Control Or Keys.S))
                       ' Ctrl+S saves the lines sorted alphabetically.
                       Assert.Equal({"Apotheke", "Zahnarzt"}, File.ReadAllLines(Module1.MemoDatei))
                       ' Past column 80 a memo without a space breaks at the caret; the lines above stay.
                       Dim vor = "Zahnarzt am Montag" & vbLf & New String("i"c, 80)
                       m.rtf.Text = vor
                       m.rtf.SelectionStart = vor.Length
                       Rufe(m, "rtf_KeyDown", m.rtf, New KeyEventArgs(Keys.I))
                       ' Only a line break is added at the caret. KeyDown alone types no "i",
                       ' because no KeyPress follows it.
                       Assert.Equal(vor & vbLf, m.rtf.Text)
                   Finally
                       m.Close()
                       File.Delete(Module1.MemoDatei)
                       Module1.MemoDatei = alt
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ProzesslisteNenntDieLaufendenProgramme()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim m = Global.Easy.My.MyProject.Forms.MyApps
                   m.Show()
                   Ui.Warte(100)
                   Rufe(m, "Tv_KeyDown", m.Tv, New KeyEventArgs(Keys.L))
                   Dim ich = Process.GetCurrentProcess()
                   Assert.StartsWith("Aktuell laufen bei Dir ", Module1.Prompt)
                   ' Each process appears as its name, Lzz, its id, a space and CRLF. The test
                   ' process itself must be in the list.
                   Assert.Contains(ich.ProcessName & Module1.Lzz & ich.Id & " " & vbCrLf, Module1.Prompt)
                   Assert.False(m.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub SonnenzeitenUndMondphasenAusSasu()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' For the given date, SonnenSuche gets the place, sunrise and sunset, and
                   ' MondJahresString gets one line per moon phase of that year.
                   Module1.Sonnenaufgang("21.06.2026")
                   Assert.Equal("Jena 04:59 21:32", Module1.SonnenSuche)
                   Assert.StartsWith("03.01. Vollmond 11:03 Uhr" & vbCrLf & "10.01. Letztes Viertel 16:48 Uhr" & vbCrLf, Module1.MondJahresString)
                   ' The values are reset to today, so later tests see current ones.
                   Module1.Sonnenaufgang(Date.Now.ToShortDateString)
               End Sub)
    End Sub

    <Fact>
    Public Sub DateisucheAufDerWurzelDerLaufwerksliste()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' Eight random hex digits make a name that the search should find only once.
                   Dim n = "suche" & Guid.NewGuid.ToString("N").Substring(0, 8) & ".txt"
                   File.WriteAllText(Module1.ppEditor & n, "S")
                   Try
                       ' Linux: the drive is "/", the first entry of the drive list
                       Ui.Eingabe = Environment.GetLogicalDrives(0) & " " & n
                       Dim m = Apps("Systemweite Dateisuche")
                       Try
                           ' The first entry holds the number of hits, right-aligned in four
                           ' characters.
                           Assert.Equal("   1 Datei/en gefunden", m.LstSwd.Items(0))
                           Assert.EndsWith(n, m.LstSwd.Items(1).ToString)
                           ' Delete takes the found files after Ctrl+A, never files copied elsewhere before.
                           File.WriteAllText(Module1.ppEditor & "x" & n, "F")
                           ' A different file is put on the clipboard, to show that Delete acts on
                           ' the selection in the list and not on the clipboard.
                           Clipboard.SetFileDropList(New Specialized.StringCollection From {Module1.ppEditor & "x" & n})
                           Ui.Taste(m.LstSwd, Keys.Delete)
                           ' With nothing selected, Delete removes nothing.
                           Assert.True(File.Exists(Module1.ppEditor & "x" & n))
                           Ui.Taste(m.LstSwd, Keys.A Or Keys.Control)
                           Ui.Taste(m.LstSwd, Keys.Delete)
                           Assert.False(File.Exists(Module1.ppEditor & n))
                       Finally
                           File.Delete(Module1.ppEditor & "x" & n)
                           m.Close()
                       End Try
                   Finally
                       File.Delete(Module1.ppEditor & n)
                   End Try
               End Sub)
    End Sub

    ' ---------- J12 timers ----------

    ' Loads the termine file as the minute timer does, ticks the reminder timer, and puts the state back.
    Private Shared Sub TerminTick(zeilen As String())
        ' The private sound field and the timer's Enabled state are saved here, because the tick
        ' changes them; Finally puts both back.
        Dim tI = Feld(F, "tSoundI"), an = F.Timertermin.Enabled, alt = tI.GetValue(F)
        MitDateien({Module1.terminDatei},
            Sub()
                File.WriteAllLines(Module1.terminDatei, zeilen)
                Try
                    ' The termine file is read the way the minute timer reads it, before the
                    ' reminder tick runs.
                    Rufe(F, "TagesZeitenSuchen")
                    Rufe(F, "timerTermin_Tick", F.Timertermin, EventArgs.Empty)
                Finally
                    tI.SetValue(F, alt)
                    F.Timertermin.Enabled = an
                End Try
            End Sub)
    End Sub

    Private Shared Function Jetzt(Optional minuten As Integer = 0) As String
        ' The result is TagesIndex followed by HH:mm. minuten shifts the time, so Jetzt(1) is one
        ' minute ahead and not yet due.
        Return Feld(F, "TagesIndex").GetValue(F).ToString & Now.AddMinutes(minuten).ToString("HH:mm")
    End Function

    <Fact>
    Public Sub J12_TerminerinnerungMLDZeigtMeldung()
        Dim texte As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   Ui.Vorher = Function(d As Form) As Boolean
                                   texte.Add(BoxText(d))
                                   Return False
                               End Function
                   ' an empty line before it in the file does not hide the entry
                   TerminTick({"", Jetzt() & " MLD:Zahnarzt anrufen", Jetzt(1) & " MLD:Zahnarzt anrufen"})
               End Sub)
        ' Only the entry for the current minute appears; the one for the next minute does not.
        Assert.Equal({"Zahnarzt anrufen"}, texte)
    End Sub

    <Fact>
    Public Sub TerminzeileQSStartetQuickstartUngueltigeZeitNicht()
        Dim gezeigt As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   MitDateien({Module1.QSD},
                       Sub()
                           File.WriteAllText(Module1.QSD, "Testordner " & Module1.PpVerschiedenes & vbCrLf)
                           Module1.LadeQuickis()
                           Ui.Vorher = Function(d As Form) As Boolean
                                           gezeigt.Add(BoxText(d))
                                           Return False
                                       End Function
                           ' "24:00" is not a valid time, so its MLD entry never shows. The QS
                           ' entry for the current minute starts the quickstart, and the one a
                           ' minute ahead does not.
                           TerminTick({Feld(F, "TagesIndex").GetValue(F).ToString & "24:00 MLD:nie", Jetzt() & " QS:Testordner", Jetzt(1) & " QS:Testordner"})
                           Try
                               Dim d = Global.Easy.My.MyProject.Forms.DateiEinfügen
                               Ui.Warte(300)
                               Assert.True(d.Visible)
                               Assert.Equal("Verschiedenes", d.Tv.SelectedNode.Name)
                           Finally
                               Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
                           End Try
                       End Sub)
                   Module1.LadeQuickis()
               End Sub)
        ' No message box appeared at all, not even for the invalid time.
        Assert.Empty(gezeigt)
    End Sub

    <Fact>
    Public Sub J12_DemoWarntNachSiebenunddreissigMinuten()
        Dim texte As New List(Of String)
        Ui.Run(Sub()
                   Ui.Starte()
                   Assert.True(F.TimerDemo.Enabled)
                   Dim dm = Feld(F, "DemoMinuten"), alt = dm.GetValue(F)
                   Ui.Vorher = Function(d As Form) As Boolean
                                   texte.Add(BoxText(d))
                                   Return False
                               End Function
                   Try
                       ' Only the tick that starts from 36 shows the warning; the one from 35
                       ' shows nothing.
                       For Each m In {35, 36}
                           dm.SetValue(F, m)
                           Rufe(F, "TimerDemo_Tick", F.TimerDemo, EventArgs.Empty)
                       Next
                       ' The timer keeps running after the warning.
                       Assert.True(F.TimerDemo.Enabled)
                   Finally
                       dm.SetValue(F, alt)
                   End Try
               End Sub)
        Assert.Equal({"Die Demoversion läuft in drei Minuten ab!"}, texte)
    End Sub

    ' ---------- J44 internet ----------

    <Fact>
    Public Sub J44_AltIOeffnetDenEasysBrowser()
        Ui.Run(Sub()
                   Ui.Starte()
                   Taste(F.tv, Keys.I Or Keys.Alt)
                   Dim i = Global.Easy.My.MyProject.Forms.internet
                   Try
                       Assert.True(i.Visible)
                       Assert.StartsWith("Browser  Easys ", i.Text)
                       Assert.Equal("http://homepage.example/", Module1.iSeite)
                       Assert.False(Module1.MitEasysInsNetz)
                   Finally
                       i.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LinkAufDateiWirdNachFrageHeruntergeladen()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' The source file sits in the temp folder, and the target has the same name in
                   ' Downloads.
                   Dim quelle = Path.GetTempPath() & "hauptfenster-dl.txt", ziel = Module1.ppDownloads & "hauptfenster-dl.txt"
                   File.WriteAllText(quelle, "geladen")
                   Try
                       Ui.Antwort = DialogResult.Yes
                       ' A file: URI serves as the link, and Yes is ready for the download
                       ' question.
                       Module1.Gießkanne(New Uri(quelle).AbsoluteUri)
                       Assert.Contains("hauptfenster-dl.txt in den Ordner Downloads herunterladen?", Ui.Gezeigt)
                       Assert.Equal("hauptfenster-dl.txt ist im Ordner Downloads.", Module1.Prompt)
                       ' The file's content reached the Downloads folder.
                       Assert.Equal("geladen", File.ReadAllText(ziel))
                   Finally
                       File.Delete(quelle) : File.Delete(ziel)
                   End Try
               End Sub)
    End Sub
End Class
