Imports System.IO
Imports System.Reflection
Imports Easy

' J37 document folders: a .esd opened as the file manager opens it (Form1.ÖffneDatei), a document
' written and saved, found by search, the folder exported to text, one document saved into another
' folder through SpeicherInEinerDM; tables, chronological folders and damaged folders.
Public Class DokumenteTests
    Private Const Bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private Shared Function Rufe(f As Object, n As String, ParamArray a() As Object) As Object
        Return f.GetType.GetMethod(n, Bf).Invoke(f, a)
    End Function

    Private Shared Sub Taste(f As Dokumente, k As Keys)
        Rufe(f, "Rtf_KeyDown", f.Rtf, New KeyEventArgs(k))
        Warte(f)
    End Sub

    Private Shared Sub Menü(f As Dokumente, t As String)
        Rufe(f, "Cm_ItemClicked", f.Cm, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(t)))
        Warte(f)
    End Sub

    Private Shared Sub Warte(f As Dokumente)
        Do
            Ui.Warte(100)
        Loop While f.BackgroundWorker1.IsBusy Or f.BgTabellenAufbau.IsBusy
        Ui.Warte(100)
    End Sub

    ''' <summary>WortEingabe gets the inputs in turn; a MessageBox is answered Yes.</summary>
    Private Shared Sub Antworten(ParamArray eingaben() As String)
        Dim q As New Queue(Of String)(eingaben)
        Ui.Vorher = Function(d As Form) As Boolean
                        If TypeOf d Is WortEingabe Then
                            Module1.EingabeES = If(q.Count > 0, q.Dequeue(), "")
                            d.DialogResult = DialogResult.OK
                            Return True
                        End If
                        If d.GetType.FullName.Contains("MessageBox") Then d.DialogResult = DialogResult.Yes : Return True
                        Return False
                    End Function
    End Sub

    Private Shared Function Pfad(n As String) As String
        Return Module1.PpDokumente & n
    End Function

    ''' <summary>Writes a folder (header, then one document a line: text with Chr(7) line breaks, Chr(6), DSN) and opens it.</summary>
    Private Shared Function Öffne(n As String, ParamArray zeilen() As String) As Dokumente
        Ui.Starte()
        ' The editor's tests leave the shared save question (sna) answered; a fresh start has none.
        Global.Easy.My.MyProject.Forms.sna.DialogResult = DialogResult.None
        File.WriteAllText(Pfad(n), "1" & Chr(6) & "0" & Chr(6) & "0" & vbLf & String.Join(vbLf, zeilen) & vbLf)
        Global.Easy.My.MyProject.Forms.Form1.ÖffneDatei(Pfad(n))
        Dim f = Global.Easy.My.MyProject.Forms.Dokumente
        Warte(f)
        Return f
    End Function

    Private Shared Sub Zu(f As Dokumente)
        Ui.Vorher = Nothing
        f.Close()
        Ui.Warte(200)
        Global.Easy.My.MyProject.Forms.DateiEinfügen.Close()
        Ui.Warte(200)
    End Sub

    <Fact>
    Public Sub J37_SchreibenSpeichernSuchen()
        Ui.Run(Sub()
                   Dim f = Öffne("j37.esd", "Brief an die Stadtwerke" & Chr(7) & "Bitte pruefen Sie den Zaehlerstand." & Chr(6) & "1", "Einkaufsliste" & Chr(6) & "2")
                   Try
                       Assert.Equal("Brief an die Stadtwerke" & vbLf & "Bitte pruefen Sie den Zaehlerstand.", f.Rtf.Text)
                       Taste(f, Keys.N Or Keys.Control)
                       Assert.Equal("", f.Rtf.Text)
                       f.Rtf.Text = "Termin beim Notar" & vbLf & "am Montag"
                       f.Rtf.SelectionStart = f.Rtf.TextLength
                       Taste(f, Keys.S Or Keys.Control)
                       Assert.EndsWith(vbLf & "Termin beim Notar" & Chr(7) & "am Montag" & Chr(6) & "3", File.ReadAllText(Pfad("j37.esd")).TrimEnd(ControlChars.Lf))
                       Antworten("zaehler")
                       Taste(f, Keys.F Or Keys.Control)
                       Assert.StartsWith("Brief an die Stadtwerke", f.Rtf.Text)
                       Assert.Equal(46, f.Rtf.SelectionStart)
                       Assert.Equal("Zaehler", f.Rtf.Text.Substring(f.Rtf.SelectionStart, 7))
                       ' Ctrl+X in the block menu cuts only the block, as its item "X Ausschneiden" does
                       Taste(f, Keys.F1 Or Keys.Control)
                       f.Rtf.Select(53, 0)
                       Taste(f, Keys.F2 Or Keys.Control)
                       Rufe(f, "CmBlock_KeyDown", f.CmBlock, New KeyEventArgs(Keys.X Or Keys.Control))
                       Assert.Equal("Brief an die Stadtwerke" & vbLf & "Bitte pruefen Sie den stand.", f.Rtf.Text)
                       ' Escape with the change saved in the question keeps the folder open, and F12 still shows the next document.
                       Ui.Vorher = Function(d As Form) TypeOf d Is sna AndAlso Rufe(d, "sna_KeyDown", d, New KeyEventArgs(Keys.S)) Is Nothing
                       Taste(f, Keys.Escape)
                       Assert.True(f.Visible)
                       Taste(f, Keys.F12)
                       Assert.Equal("Einkaufsliste", f.Rtf.Text)
                       ' F6 with a document number that isn't a number stays; with a number it shows that document.
                       Antworten("abc", "1")
                       Taste(f, Keys.F6)
                       Assert.Equal("Einkaufsliste", f.Rtf.Text)
                       Taste(f, Keys.F6)
                       Assert.StartsWith("Brief an die Stadtwerke", f.Rtf.Text)
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J37_ExportUndSpeichernInAndererMappe()
        Ui.Run(Sub()
                   Ui.Starte()
                   File.WriteAllText(Pfad("ziel.esd"), "1" & Chr(6) & "0" & Chr(6) & "0" & vbLf & "Alt" & Chr(6) & "1" & vbLf)
                   Dim f = Öffne("j37b.esd", "Erster Brief" & Chr(7) & "Zeile zwei" & Chr(6) & "1", "Zweiter Brief" & Chr(6) & "2")
                   Try
                       Antworten()
                       Menü(f, "Speichere Dokumentmappe in Textdatei")
                       Dim txt = File.ReadAllText(Module1.ppEditor & "j37b.esd.txt")
                       Assert.StartsWith("Erster Brief" & vbCrLf & "Zeile zwei" & vbCrLf & vbCrLf & "## nächstes Dokument", txt)
                       Assert.Contains("Zweiter Brief", txt)
                       Assert.Equal("Erster Brief" & vbLf & "Zeile zwei", f.Rtf.Text)
                       Dim liste As New List(Of String)
                       Ui.Vorher = Function(d As Form) As Boolean
                                       If Not TypeOf d Is SpeicherInEinerDM Then Return False
                                       Dim s = CType(d, SpeicherInEinerDM)
                                       For Each i As ListViewItem In s.LsvDm.Items : liste.Add(i.Text) : Next
                                       s.LsvDm.Items(liste.FindIndex(Function(t) t.StartsWith("ziel.esd"))).Selected = True
                                       s.CmdOK.PerformClick()
                                       Return True
                                   End Function
                       Taste(f, Keys.OemPeriod Or Keys.Control)
                       Assert.DoesNotContain(liste, Function(t) t.StartsWith("j37b.esd"))
                       Assert.Contains(vbLf & "Erster Brief" & Chr(7) & "Zeile zwei" & Chr(6) & "2", File.ReadAllText(Pfad("ziel.esd")))
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub

    ' Tables: F1 lists the documents that start with the query, or hold every "+" term; the marked
    ' documents (Ctrl+Shift+S) through the menu item.
    <Fact>
    Public Sub Tabellen()
        Ui.Run(Sub()
                   Dim f = Öffne("tab.esd", "Brief Bank" & Chr(7) & "Konto" & Chr(6) & "1", "Rechnung Bank" & Chr(6) & "2", "Brief Amt" & Chr(6) & "3")
                   Try
                       Antworten("brief")
                       Taste(f, Keys.F1)
                       Assert.Equal("Brief Bank  DSN:1" & vbCrLf & "Brief Amt  DSN:3", f.TxtTabelle.Text)
                       Rufe(f, "Timer1Status_Tick", Nothing, EventArgs.Empty)
                       Assert.Equal("Element 1 von 2", f.TxtStatus.Text)
                       Antworten("bank+konto")
                       Taste(f, Keys.F1)
                       Assert.Equal("Brief Bank  DSN:1", f.TxtTabelle.Text)
                       f.TxtTabelle.Visible = False : f.Rtf.Visible = True
                       Rufe(f, "ZeigDs", 2)
                       Taste(f, Keys.S Or Keys.Shift Or Keys.Control)
                       Menü(f, "Tabellenaufbau der markierten Datensätze   Strg+Umschalt+Z")
                       Assert.Equal("Rechnung Bank  DSN:2", f.TxtTabelle.Text)
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub

    ' A chronological folder shows yyyy.MM.dd as dd.MM.yyyy, stores it back, refuses an impossible
    ' date, and finds a typed date.
    <Fact>
    Public Sub ChronologischeMappe()
        Ui.Run(Sub()
                   Dim f = Öffne("chrono.esd", "2024.03.15 Arzt" & Chr(6) & "1", "2024.04.01 Zahnarzt" & Chr(6) & "2")
                   Try
                       Assert.Equal("15.03.2024 Arzt", f.Rtf.Text)
                       f.Rtf.Text = "16.03.2024 Arzt verlegt"
                       Taste(f, Keys.S Or Keys.Control)
                       Assert.Contains(vbLf & "2024.03.16 Arzt verlegt" & Chr(6) & "1" & vbLf, File.ReadAllText(Pfad("chrono.esd")))
                       f.Rtf.Text = "31.02.2024 falsch"
                       Taste(f, Keys.S Or Keys.Control)
                       Assert.Equal("Kein gültiges Datum am Dokumentanfang!", Ui.Gezeigt.Last)
                       Assert.DoesNotContain("falsch", File.ReadAllText(Pfad("chrono.esd")))
                       Rufe(f, "ZeigDs", 1)
                       Antworten("01.04.2024")
                       Taste(f, Keys.F Or Keys.Control)
                       Assert.Equal("01.04.2024 Zahnarzt", f.Rtf.Text)
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub

    ' A folder of 63,999 documents takes no new one, so it still opens: loading needs one free slot of 64,000.
    <Fact>
    Public Sub VolleMappeNimmtKeinNeuesDokument()
        Ui.Run(Sub()
                   Dim f = Öffne("voll.esd", Enumerable.Range(1, 63999).Select(Function(i) "Dokument " & i & Chr(6) & i).ToArray())
                   Try
                       Taste(f, Keys.N Or Keys.Control)
                       Assert.Equal("In dieser DM können keine neuen Dokumente mehr angelegt werden!", Ui.Gezeigt.Last)
                       Assert.Equal(64000, File.ReadAllLines(Pfad("voll.esd")).Length)
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub

    ' A folder whose documents lack their DSN is renumbered and saved on opening, with the code's message.
    <Fact>
    Public Sub MappeOhneDsnWirdRepariert()
        Ui.Run(Sub()
                   Dim f = Öffne("kaputt.esd", "Eins" & Chr(6) & "1", "Zwei ohne Nummer")
                   Try
                       Warte(f)
                       Assert.Contains(Ui.Gezeigt, Function(p) p.StartsWith("Fehler beim Laden der DM."))
                       Dim z = File.ReadAllText(Pfad("kaputt.esd")).Split(ControlChars.Lf)
                       Assert.Equal("Eins" & Chr(6) & "1", z(1))
                       Assert.Equal("Zwei ohne Nummer" & Chr(6) & "2", z(2))
                   Finally
                       Zu(f)
                   End Try
               End Sub)
    End Sub
End Class
