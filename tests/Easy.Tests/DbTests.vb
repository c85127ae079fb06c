Imports System.IO
Imports System.Reflection
Imports Easy

' J30 records, J32 tables and filter table, J33 programming, J34 serial mails, J35 new field:
' the db form for a copy of kontakte.daten, opened as the file manager opens a .daten file.
Public Class DbTests
    Private Const Bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    Private Shared Function Öffne(Optional pro As String = Nothing) As db
        Ui.Starte()
        Dim d As String = Module1.PpDaten & "dbtest.daten"
        File.Copy(Module1.Ppp & "kontakte.daten", d, True)
        File.Delete(d & ".prx")
        Global.Easy.My.MyProject.Forms.Form1.ÖffneDatei(d)
        Ui.Warte(300)
        Dim f = Global.Easy.My.MyProject.Forms.db
        If pro IsNot Nothing Then
            f.RPro.Text = pro
            Rufe(f, "Kompilieren")
        End If
        Return f
    End Function

    Private Shared Function Rufe(f As Object, n As String, ParamArray a() As Object) As Object
        Return GetType(db).GetMethod(n, Bf).Invoke(f, a)
    End Function

    Private Shared Function Wert(f As Object, n As String) As Object
        Return GetType(db).GetField(n, Bf).GetValue(f)
    End Function

    Private Shared Sub Taste(f As db, k As Keys)
        Rufe(f, "RDS_KeyDown", f.RDS, New KeyEventArgs(k))
        Ui.Warte(50)
    End Sub

    Private Shared Sub Menü(f As db, n As String, c As String)
        Rufe(f, n, Nothing, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(CStr(Wert(f, c)))))
    End Sub

    Private Shared Sub Warte(f As db)
        Dim ende = Now.AddSeconds(60)
        Do
            Ui.Warte(100)
        Loop While (f.BackgroundWorker1.IsBusy Or f.BGMail.IsBusy) And Now < ende
        Ui.Warte(200)
    End Sub

    Private Shared Function Datei() As String
        Return File.ReadAllText(Module1.PpDaten & "dbtest.daten")
    End Function

    Private Shared Sub Zu(f As db)
        GetType(db).GetField("ZeigeNichtDateieinfügenDialog", Bf).SetValue(f, True)
        f.Close()
        Ui.Warte(200)
    End Sub

    Private Shared Function Text(m As String) As String
        m = m.Replace(vbCr, "")
        Dim k As Integer = m.IndexOf(vbLf & vbLf)
        If Not m.Substring(0, k).Contains("base64") Then Return m
        Return System.Text.Encoding.GetEncoding(28591).GetString(Convert.FromBase64String(m.Substring(k + 2)))
    End Function

    Private Shared Sub SetzeZeile(f As db, i As Integer, t As String)
        Dim z As String() = f.RDS.Text.Split(ControlChars.Lf)
        z(i) = z(i).Substring(0, 20) & t
        f.RDS.Text = String.Join(ControlChars.Lf, z)
    End Sub

    <Fact>
    Public Sub J30_BlätternÄndernNeuLöschenSuchen()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Assert.StartsWith("Musterm", f.RDS.Text.Split(ControlChars.Lf)(0).Substring(20))
                   Taste(f, Keys.F10)
                   Assert.Contains("Musterfrau", f.RDS.Text)
                   Taste(f, Keys.F11)
                   Assert.Contains("Mustermann", f.RDS.Text)
                   Dim sk As Integer = Directory.GetFiles(Module1.pppSecurity, "dbtest.daten sk*").Length
                   SetzeZeile(f, 14, "Testnotiz")
                   Taste(f, Keys.Control Or Keys.S)
                   Warte(f)
                   Assert.Contains("Testnotiz", Datei())
                   Assert.Equal(sk + 1, Directory.GetFiles(Module1.pppSecurity, "dbtest.daten sk*").Length)
                   Taste(f, Keys.Control Or Keys.N)
                   Warte(f)
                   SetzeZeile(f, 0, "Beispiel")
                   ' A postal code in the place field whose fifth digit comes from the numeric keypad gets its town.
                   SetzeZeile(f, 5, "10115")
                   f.RDS.Select(f.RDS.GetFirstCharIndexFromLine(5) + 25, 0)
                   Rufe(f, "RDS_KeyUp", f.RDS, New KeyEventArgs(Keys.Up))
                   Rufe(f, "RDS_KeyUp", f.RDS, New KeyEventArgs(Keys.NumPad5))
                   Assert.Contains("Berlin", f.RDS.Text.Split(ControlChars.Lf)(5))
                   Taste(f, Keys.Control Or Keys.S)
                   Assert.Contains("  Korrektur  Beispiel  DSN:3" & ChrW(7), File.ReadAllText(Module1.PpDaten & "dbtest.daten.statistik"))
                   Warte(f)
                   Assert.Contains("Beispiel", Datei())
                   Assert.Equal(3L, Wert(f, "Total"))
                   Ui.Antwort = DialogResult.Yes
                   Taste(f, Keys.Control Or Keys.Shift Or Keys.Delete)
                   Warte(f)
                   Assert.DoesNotContain("Beispiel", Datei())
                   Ui.Antwort = DialogResult.OK
                   Ui.Eingabe = "erika"
                   Taste(f, Keys.Control Or Keys.F)
                   Assert.Contains("Musterfrau", f.RDS.Text)
                   ' A search without a hit (the word only in a field extension) leaves record and page.
                   Dim d = CType(Wert(f, "Db"), String())
                   For i = 1 To CInt(Wert(f, "Total")) : d(i) = d(i).Replace("Frau" & ChrW(8), "Frau" & ChrW(8) & "xyzqq") : Next
                   Ui.Eingabe = "xyzqq"
                   Taste(f, Keys.Control Or Keys.F)
                   Assert.Equal(0, Wert(f, "Abfeld"))
                   ' A hit in a field without extension marker puts the caret on the hit.
                   For i = 1 To CInt(Wert(f, "Total")) : d(i) = d(i).Replace("Gartenweg 5" & ChrW(8), "Gartenweg 5") : Next
                   Ui.Eingabe = "weg"
                   Taste(f, Keys.Control Or Keys.F)
                   Assert.Equal(f.RDS.GetFirstCharIndexFromLine(4) + 26, f.RDS.SelectionStart)
                   ' Field-bound: a hit in the caret's field (Mail) counts though an earlier field (Vorname) holds the word too.
                   f.RDS.Select(f.RDS.GetFirstCharIndexFromLine(10) + 20, 0)
                   Rufe(f, "RDS_KeyUp", f.RDS, New KeyEventArgs(Keys.Up))
                   Module1.FeldbezogenJa = True
                   Ui.Eingabe = "max"
                   Try
                       Taste(f, Keys.Control Or Keys.F)
                   Finally
                       Module1.FeldbezogenJa = False
                   End Try
                   Assert.Contains("Mustermann", f.RDS.Text)
                   Taste(f, Keys.F10)
                   ' A block deleted inside a field leaves nothing selected: the next key goes in at the caret.
                   Module1.FormenAnschließen(Nothing, EventArgs.Empty)
                   f.RDS.Select(20, 0)
                   ' The field under the caret (Linie) is taken at KeyUp of Up, as the user reaches the line.
                   Rufe(f, "RDS_KeyUp", f.RDS, New KeyEventArgs(Keys.Up))
                   Taste(f, Keys.Control Or Keys.F1)
                   f.RDS.Select(23, 0)
                   Taste(f, Keys.Control Or Keys.F2)
                   Rufe(f, "CmBlock_ItemClicked", Nothing, New ToolStripItemClickedEventArgs(New ToolStripMenuItem("Y Löschen   Entf.")))
                   Assert.Equal(0, f.RDS.SelectionLength)
                   Assert.StartsWith("terfrau", f.RDS.Text.Substring(20))
                   Zu(f)
                   Assert.Contains("Mustermann", Datei())
               End Sub)
    End Sub

    ''' <summary>A hit in a field on a later page shows that page, and no field extension: the hit is in the field itself.</summary>
    <Fact>
    Public Sub J30_Suchtreffer_auf_Seite_2()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   GetType(db).GetField("DefBSI", Bf).SetValue(f, 4)
                   Dim erweitert = False
                   Ui.Vorher = Function(f2)
                                   erweitert = erweitert Or TypeOf f2 Is texte
                                   Return False
                               End Function
                   Ui.Eingabe = "gartenweg"
                   Taste(f, Keys.Control Or Keys.F)
                   Assert.Contains("Gartenweg", f.RDS.Text)
                   Assert.False(erweitert)
                   ' F3 after a hit found only on the wrap-around pass wraps again: back to the hit's page.
                   Ui.Eingabe = "hauptstr"
                   Taste(f, Keys.Control Or Keys.F)
                   Taste(f, Keys.F3)
                   Taste(f, Keys.PageUp)
                   Taste(f, Keys.F3)
                   Assert.Contains("Hauptstr", f.RDS.Text)
                   Zu(f)
               End Sub)
    End Sub

    ''' <summary>A block of lines goes into the fields from the caret's line on, on page 2 and after Ctrl+A too.</summary>
    <Fact>
    Public Sub J30_MehrzeiligerBlockAufSeite2NachStrgA()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   GetType(db).GetField("DefBSI", Bf).SetValue(f, 4)
                   GetType(db).GetField("bSTotal", Bf).SetValue(f, 9.0F)
                   Taste(f, Keys.PageDown)
                   Taste(f, Keys.Control Or Keys.A)
                   f.CmBlock.Close()
                   Module1.DruckES = "a" & vbLf & "b"
                   Rufe(f, "FügeTextEin")
                   Dim z As String() = f.RDS.Text.Split(ControlChars.Lf)
                   Assert.Equal("a", z(0).Substring(20))
                   Assert.Equal("b", z(1).Substring(20))
                   Assert.DoesNotContain(CStr(ChrW(7)), f.RDS.Text)
                   Zu(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub J32_TabelleUndFiltertabelle()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Ui.Eingabe = ""
                   ' After the info log (kept in file order) a table is sorted again: the header row first.
                   File.WriteAllText(Module1.PpDaten & "dbtest.daten.statistik", "01.01.2030  Korrektur  Zyx  DSN:2" & ChrW(7))
                   Menü(f, "cm_ItemClicked", "StatistikC")
                   Rufe(f, "LsvTab_KeyDown", f.LsvTab, New KeyEventArgs(Keys.Escape))
                   Taste(f, Keys.F1)
                   Assert.Equal(3, f.LsvTab.Items.Count)
                   Assert.StartsWith(" " & ChrW(7), f.LsvTab.Items(0).Text)
                   f.LsvTab.Items(2).Selected = True
                   f.LsvTab.Visible = False
                   Taste(f, Keys.Shift Or Keys.Delete)
                   SetzeZeile(f, 5, "*münch")
                   Taste(f, Keys.Shift Or Keys.F1)
                   Assert.Equal(2, f.LsvTab.Items.Count)
                   Assert.Contains("Musterfrau", f.LsvTab.Items(0).Text & f.LsvTab.Items(1).Text)
                   Assert.Contains("Mustermann", f.RDS.Text)
                   ' Enter on the new, shorter table's header row (not on the earlier table's row 2)
                   ' shows the record as it was, not the table's last row.
                   Rufe(f, "LsvTab_KeyDown", f.LsvTab, New KeyEventArgs(Keys.Enter))
                   Assert.Contains("Mustermann", f.RDS.Text)
                   Assert.DoesNotContain(CStr(ChrW(8)), f.RDS.Text)
                   Zu(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub J33_ProgrammBeimSpeichernUndÜberDieGanzeDb()
        Ui.Run(Sub()
                   Dim f = Öffne("If Ort = ""10115 Berlin"" then" & vbLf & "Bemerkung = ""Hauptstadt""" & vbLf & "MsgBox = Zuname" & vbLf & "else" & vbLf & "Bemerkung = Vorname" & vbLf & "EndIf" & vbLf & "*** ENDE ***")
                   Assert.True(File.Exists(Module1.PpDaten & "dbtest.daten.prx"))
                   Ui.Gezeigt.Clear()
                   SetzeZeile(f, 1, "x")
                   Taste(f, Keys.Control Or Keys.S)
                   Warte(f)
                   Assert.Contains("Mustermann", Ui.Gezeigt)
                   Assert.Contains("Hauptstadt", f.RDS.Text)
                   ' A range run (declined) before it leaves the run over the whole database its own range.
                   Ui.Eingabe = "1-2"
                   Menü(f, "CMX_ItemClicked", "PLaufVonDSNBisDSN")
                   Ui.Antwort = DialogResult.Yes
                   Menü(f, "CMX_ItemClicked", "PLaufFürDieDB")
                   Warte(f)
                   ' The record has the keys again after the run.
                   Assert.True(f.RDS.Focused)
                   Dim erika = Datei().Split(ControlChars.Lf).First(Function(x) x.StartsWith("Musterfrau")).Split(ChrW(7))
                   Assert.Equal("Erika" & ChrW(8), erika(14))
                   Ui.Gezeigt.Clear()
                   Menü(f, "CMX_ItemClicked", "FeldAnalyseC")
                   Assert.Contains("Feldanalyse für das Feld Zuname", Ui.Gezeigt.Last)
                   Assert.Contains("verschiedene Einträge: 2", Ui.Gezeigt.Last)
                   ' A .prx that can't be written is reported.
                   Dim prx = Module1.PpDaten & "dbtest.daten.prx"
                   File.Delete(prx)
                   Directory.CreateDirectory(prx)
                   Try
                       Ui.Gezeigt.Clear()
                       Rufe(f, "Kompilieren")
                       Assert.Contains("Das Speichern der PRX-Datei", String.Join("|", Ui.Gezeigt))
                   Finally
                       Directory.Delete(prx)
                   End Try
                   Zu(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub J34_SerienmailsErreichenDenMailserver()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Dim brief As String = Module1.ppEditor & "serienbrief.txt", marke As String = "T" & Now.Ticks
                   File.WriteAllText(brief, "Hallo *Vorname* *Zuname* " & marke)
                   File.WriteAllText(Module1.PpMKonten & "dbtest.konto", String.Join(vbTab, {"dbtest", "easystest@mail.example", "easystest", "easystest", "Easys Test", "mail.example", "587", "1", "TLS", "mail.example", "995", "0"}))
                   Ui.Eingabe = ""
                   Taste(f, Keys.F1)
                   ' The file picker (DateiEinfügen, modal) hands the letter back as the user's Enter does.
                   Ui.Vorher = Function(p)
                                   If Not TypeOf p Is DateiEinfügen Then Return False
                                   Module1.EDatei = brief
                                   p.Close()
                                   Return True
                               End Function
                   Ui.Eingabe = "Serienbetreff"
                   Ui.Gezeigt.Clear()
                   Rufe(f, "SerienMailsZusammenstellen")
                   ' Escape in the account list gives the keys back to the table; the second run sends.
                   Rufe(f, "LstKonten_KeyDown", f.LstKonten, New KeyEventArgs(Keys.Escape))
                   Assert.True(f.LsvTab.Focused)
                   Rufe(f, "SerienMailsZusammenstellen")
                   Assert.True(f.LstKonten.Items.Count > 0, String.Join("|", Ui.Gezeigt))
                   f.LstKonten.SelectedIndex = f.LstKonten.Items.IndexOf("Über das dbtest.konto")
                   Rufe(f, "LstKonten_KeyDown", f.LstKonten, New KeyEventArgs(Keys.Enter))
                   Warte(f)
                   File.Delete(Module1.PpMKonten & "dbtest.konto")
                   Ui.Warte(2000)
                   Dim da = Directory.GetFiles("/home/easystest/Maildir/new").Select(Function(x) Text(File.ReadAllText(x))).Where(Function(x) x.Contains(marke)).ToList
                   Assert.Equal(2, da.Count)
                   Assert.Contains(da, Function(x) x.Contains("Hallo Erika Musterfrau"))
                   Zu(f)
               End Sub)
    End Sub

    ' Serial letters to the PDF printer from a record that is not the table's last row, then the
    ' table printed: the record on screen stays the one Ctrl+S writes, no status window is left,
    ' and the later print has its codes and its print dialog.
    <Fact>
    Public Sub J34_SerienbriefeDannTabelleDrucken()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Dim brief As String = Module1.ppEditor & "serienbrief.txt"
                   File.WriteAllText(brief, "Hallo *Vorname* *Zuname*")
                   Taste(f, Keys.F10)
                   Dim r = Wert(f, "R"), dialoge As Integer = 0
                   Ui.Eingabe = ""
                   Taste(f, Keys.F1)
                   Ui.Vorher = Function(p)
                                   If TypeOf p Is DateiEinfügen Then Module1.EDatei = brief : p.Close() : Return True
                                   If p.Text <> "Print" Then Return False
                                   dialoge += 1
                                   CType(p.AcceptButton, Button).PerformClick()
                                   Return True
                               End Function
                   Menü(f, "CmLst_ItemClicked", "SerienBriefeC")
                   Assert.Equal(r, Wert(f, "R"))
                   Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(x) x.Text = "Printing")
                   Rufe(f, "LsvTab_KeyDown", f.LsvTab, New KeyEventArgs(Keys.Control Or Keys.P))
                   Assert.Equal(2, dialoge)
                   Zu(f)
                   ' A database without a MAIL field prints its serial letters too.
                   File.WriteAllText(Module1.PpDaten & "dbtest.daten", Datei().Replace(ChrW(7) & "Mail" & ChrW(7), ChrW(7) & "Post" & ChrW(7)).Replace(ChrW(8) & "Mail" & ChrW(8), ChrW(8) & "Post" & ChrW(8)))
                   Global.Easy.My.MyProject.Forms.Form1.ÖffneDatei(Module1.PpDaten & "dbtest.daten")
                   Ui.Warte(300)
                   f = Global.Easy.My.MyProject.Forms.db
                   Taste(f, Keys.F1)
                   dialoge = 0
                   Menü(f, "CmLst_ItemClicked", "SerienBriefeC")
                   Assert.Equal(1, dialoge)
                   Zu(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub J35_NeuesFeld()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Ui.Eingabe = "Kundennr"
                   Menü(f, "CMX_ItemClicked", "NeuesFeldzufügen")
                   f.LstAlleFeldnamen.SelectedIndex = 3
                   Rufe(f, "LstAlleFeldnamen_KeyDown", f.LstAlleFeldnamen, New KeyEventArgs(Keys.Enter))
                   Warte(f)
                   Assert.Contains(ChrW(7) & "Vorname" & ChrW(7) & "Kundennr" & ChrW(7) & "Anrede", Datei())
                   Assert.Contains("Kundennr", f.RDS.Text)
                   ' In the Kontakte DB a field that is not one of its fixed ones may be renamed.
                   Module1.KontaktDBAktiv = True
                   f.RDS.SelectionStart = f.RDS.GetFirstCharIndexFromLine(3) + 20
                   GetType(db).GetField("Linie", Bf).SetValue(f, 3)
                   Ui.Eingabe = "Kdnr"
                   Menü(f, "CMX_ItemClicked", "FUmbenennen")
                   Warte(f)
                   Module1.KontaktDBAktiv = False
                   Assert.Contains(ChrW(7) & "Vorname" & ChrW(7) & "Kdnr" & ChrW(7) & "Anrede", Datei())
                   Zu(f)
               End Sub)
    End Sub

    ' The interpreter: If with else and <>, assignment of a text and of joined field values.
    <Fact>
    Public Sub Interpreter_IfElseUndZuweisungen()
        Ui.Run(Sub()
                   Dim f = Öffne("If Zuname = ""Niemand"" then" & vbLf & "Fax = ""falsch""" & vbLf & "else" & vbLf & "Fax = Vorname Anrede" & vbLf & "EndIf" & vbLf & "If Anrede <> ""Frau"" then" & vbLf & "Mobil = ""alt""" & vbLf & "EndIf" & vbLf & "*** ENDE ***")
                   SetzeZeile(f, 1, "y")
                   Taste(f, Keys.Control Or Keys.S)
                   Warte(f)
                   Dim z As String() = f.RDS.Text.Split(ControlChars.Lf)
                   Assert.Equal("Max Herr", z(8).Substring(20))
                   Assert.Equal("alt", z(9).Substring(20))
                   Zu(f)
               End Sub)
    End Sub

    ' The filter words of FilterC: begins, contains, not, any, empty, length, smaller, dates.
    <Fact>
    Public Sub FilterTabelle_Filterformen()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   For Each t In {"Mei*|Meier|Bremer", "*eie|Meier|Mai", ")eie|Mai|Meier", "?|x|", "#||x", "___|abc|abcd", "<5|3|7", "bisDatum 01.01.1970|24.12.1960|01.05.1970", "vomDatum 01.01.1970|01.05.1970|24.12.1960", "v-bDatum 01.01.1960 31.12.1965|24.12.1960|01.05.1970", "meier|MEIER|Meierei"}
                       Dim w = t.Split("|"c)
                       Assert.True(CBool(Rufe(f, "FilterPasst", w(1), w(0))), t)
                       Assert.False(CBool(Rufe(f, "FilterPasst", w(2), w(0))), t)
                   Next
                   Zu(f)
               End Sub)
    End Sub

    ' J33 a letter in the programming editor opens the command list; Right changes to the field list,
    ' whose element Enter inserts, although the index was one of the command list.
    <Fact>
    Public Sub J33_FeldlisteNachBuchstabe()
        Ui.Run(Sub()
                   Dim f = Öffne()
                   Menü(f, "cm_ItemClicked", "pdl")
                   f.RPro.SelectionStart = 0
                   Rufe(f, "RPro_KeyDown", f.RPro, New KeyEventArgs(Keys.V))
                   Assert.True(f.Lsv.Visible)
                   GetType(db).GetField("LsvAdrIndex", Bf).SetValue(f, f.Lsv.Items.Count - 1)
                   Rufe(f, "Lsv_KeyDown", f.Lsv, New KeyEventArgs(Keys.Right))
                   Rufe(f, "Lsv_KeyDown", f.Lsv, New KeyEventArgs(Keys.Enter))
                   Assert.StartsWith("Vorname ", f.RPro.Text)
                   Zu(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub Kompilieren_LehntUnbekanntenBefehlAb()
        Ui.Run(Sub()
                   Ui.Gezeigt.Clear()
                   Dim f = Öffne("marke:" & vbLf & "Quatschbefehl Zuname" & vbLf & "Sub eins" & vbLf & "EndSub" & vbLf & "*** ENDE ***")
                   Assert.False(File.Exists(Module1.PpDaten & "dbtest.daten.prx"))
                   Assert.DoesNotContain("Kompilierung erfolgreich.", Ui.Gezeigt)
                   ' The faulty line is selected; F4 goes to the next Sub, F1 to the next label, from the top again.
                   Assert.Equal("Quatschbefehl Zuname", f.RPro.SelectedText)
                   Rufe(f, "RPro_KeyDown", f.RPro, New KeyEventArgs(Keys.F4))
                   Assert.Equal(28, f.RPro.SelectionStart)
                   Rufe(f, "RPro_KeyDown", f.RPro, New KeyEventArgs(Keys.F1))
                   Assert.Equal(5, f.RPro.SelectionStart)
                   ' Ctrl+Space (help) leaves the program as it was, also with the caret at its start.
                   Dim t As String = f.RPro.Text
                   For Each p In {0, 6}
                       f.RPro.SelectionStart = p
                       Rufe(f, "RPro_KeyDown", f.RPro, New KeyEventArgs(Keys.Control Or Keys.Space))
                   Next
                   Assert.Equal(t, f.RPro.Text)
                   Zu(f)
                   ' A Do-Loop that no ExitLoop leaves is refused as an endless loop.
                   Ui.Gezeigt.Clear()
                   f = Öffne("Do" & vbLf & "Loop" & vbLf & "*** ENDE ***")
                   Assert.False(File.Exists(Module1.PpDaten & "dbtest.daten.prx"))
                   Assert.Contains(Ui.Gezeigt, Function(x) x.StartsWith("Achtung, Du hast eine EndlosSchleife programmiert!"))
                   Zu(f)
               End Sub)
    End Sub
End Class
