Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Easy

' J13 editor (open, edit, save, save as, close with sna), J14 search, replace, synonyms, J15 block and cleanup menus,
' columns, CSV export, J16 spelling, autotext, new words, umlaut repair, J17 Markdown to .md.html, J18 contracted
' braille both ways and the table reading mode, J19 print (CUPS PDF printer) and preview, J20 snippets (F2),
' J21 notes (F5), J23 reference works. Each test opens its own file in the editor folder and closes what it opened.
Public Class EditorTests
    Private Const Bf = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public

    ''' <summary>
    ''' VB lets a parameterless function be called without parentheses, so F.Form1 and F.texte read
    ''' like My.Forms properties; each one gives the form's default instance, which My.Forms creates
    ''' on first access and recreates after it was disposed.
    ''' </summary>
    Private Shared Function F() As Global.Easy.My.MyProject.MyForms
        Return Global.Easy.My.MyProject.Forms
    End Function

    ''' <summary>
    ''' Öffne writes and Datei reads the editor files with this single-byte code page, so test text
    ''' with umlauts is stored and compared byte for byte in one encoding.
    ''' </summary>
    Private Shared ReadOnly W1252 As Encoding = Encoding.GetEncoding(1252)

    ''' <summary>Opens a new file of the editor folder as the file list does (Form1.ÖffneDatei); only Form1 was open.</summary>
    Private Shared Function Öffne(name As String, inhalt As String) As texte
        Ui.Starte()
        ' Forms left open by a previous test are closed first, so keys and dialog hooks reach only
        ' the editor opened here; Form1 stays because ÖffneDatei is called on it.
        Schließe()
        Dim d = Module1.ppEditor & name
        ' Test strings use LF only; the file gets CRLF, which is why saved files are later
        ' compared against vbCrLf while rtf.Text is compared with vbLf.
        File.WriteAllText(d, inhalt.Replace(vbLf, vbCrLf), W1252)
        F.Form1.ÖffneDatei(d)
        ' A fixed pause, not a poll: the editor is expected to be shown and filled within 800 ms.
        Ui.Warte(800)
        ' Returns the default texte instance, so the caller holds the same object that ÖffneDatei
        ' showed for a text-like file.
        Return F.texte
    End Function

    Private Shared Sub Schließe()
        ' ToList copies the matching forms first; Close removes a form from Application.OpenForms,
        ' and changing that collection while enumerating it would throw.
        For Each x In Application.OpenForms.Cast(Of Form).Where(Function(f2) f2 IsNot F.Form1).ToList
            x.Close()
        Next
        Ui.Warte(200)
    End Sub

    ''' <summary>A key pressed in the form's text box, through the form's own KeyDown handler.</summary>
    Private Shared Sub Taste(f As Form, k As Keys, Optional handler As String = "rtf_KeyDown")
        ' The form itself is passed as sender, not the text box; the handler name is optional so
        ' the same helper drives list views and dialogs such as LstSpalteNr_KeyDown or
        ' LsvTbs_KeyDown, and the pause lets queued messages and dialogs run.
        f.GetType.GetMethod(handler, Bf).Invoke(f, {f, New KeyEventArgs(k)})
        Ui.Warte(200)
    End Sub

    ''' <summary>Chooses a menu item through the form's own ItemClicked handler.</summary>
    Private Shared Sub Menü(f As Form, m As ContextMenuStrip, handler As String, text As String)
        ' First throws when no item text matches exactly, spaces included (for example "Y Löschen
        ' Entf."), so a renamed menu item makes the test fail here rather than click the wrong
        ' entry.
        Dim i = m.Items.Cast(Of ToolStripItem).First(Function(x) x.Text = text)
        ' The menu, not the form, is passed as sender, as a real click would send it.
        f.GetType.GetMethod(handler, Bf).Invoke(f, {m, New ToolStripItemClickedEventArgs(i)})
        Ui.Warte(300)
    End Sub

    Private Shared Function Datei(name As String) As String
        Return File.ReadAllText(Module1.ppEditor & name, W1252)
    End Function

    <Fact>
    Public Sub J13_BearbeitenSpeichernSpeichernUnterUndSchliessenMitSna()
        Ui.Run(Sub()
                   ' One line without a line break; after the LF line is appended and the file is
                   ' saved, the file must hold exactly the two lines joined by CRLF.
                   Dim t = Öffne("j13.txt", "Erste Zeile")
                   Assert.Equal("Erste Zeile", t.rtf.Text)
                   t.rtf.Text &= vbLf & "Zweite Zeile"
                   Taste(t, Keys.Control Or Keys.S)
                   Assert.Equal("Erste Zeile" & vbCrLf & "Zweite Zeile", Datei("j13.txt"))
                   ' Ui.Eingabe is the preset answer to the name question that Ctrl+U (save as)
                   ' asks.
                   Ui.Eingabe = "j13neu.txt"
                   Taste(t, Keys.Control Or Keys.U)
                   Assert.Equal("Erste Zeile" & vbCrLf & "Zweite Zeile", Datei("j13neu.txt"))
                   t.rtf.Text &= " geändert"
                   ' Save as onto an existing file, refused: the old name and the change stay
                   Ui.Eingabe = "j13.txt"
                   ' The overwrite question is answered No, so the later check of the caption and
                   ' of the old file proves the refused save as changed neither.
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot JaNein Then Return False
                                   d.DialogResult = DialogResult.No
                                   Return True
                               End Function
                   Taste(t, Keys.Control Or Keys.U)
                   Assert.StartsWith("Editor: j13neu.txt", t.Text)
                   Assert.Equal("Erste Zeile" & vbCrLf & "Zweite Zeile", Datei("j13.txt"))
                   ' Invoke of a Sub returns Nothing, so this hook runs sna_KeyDown with S and
                   ' then yields True for the save question only.
                   Ui.Vorher = Function(d As Form) TypeOf d Is sna AndAlso d.GetType.GetMethod("sna_KeyDown", Bf).Invoke(d, {d, New KeyEventArgs(Keys.S)}) Is Nothing
                   Taste(t, Keys.Escape)
                   Assert.False(t.Visible)
                   ' Escape went through the save question answered with S, so the pending change
                   ' lands in the file of the current name, not in j13.txt.
                   Assert.EndsWith("Zweite Zeile geändert", Datei("j13neu.txt"))
                   ' Opened from the file manager's drive "/", the path begins with the root "\": saved where it is.
                   F.Form1.ÖffneDatei((Module1.ppEditor & "j13.txt").Replace("/", "\"))
                   Ui.Warte(800)
                   F.texte.rtf.Text &= " Wurzel"
                   Taste(F.texte, Keys.Control Or Keys.S)
                   Assert.EndsWith("Zweite Zeile Wurzel", Datei("j13.txt"))
                   ' An untitled text whose name question is cancelled is not saved, so the placeholder file stays.
                   Dim u = Öffne("Unbenannt.txt", "Entwurf")
                   ' The untitled file is expected in the current folder, so AktPfad is pointed at
                   ' the editor folder before saving.
                   Module1.AktPfad = Module1.ppEditor
                   u.rtf.Text &= " mehr"
                   ' Cancel answers the name question; resetting to OK right after keeps later
                   ' dialogs of this test on the default answer.
                   Ui.Antwort = DialogResult.Cancel
                   Taste(u, Keys.Control Or Keys.S)
                   Ui.Antwort = DialogResult.OK
                   Assert.Equal("Entwurf", Datei("Unbenannt.txt"))
                   Schließe()
                   ' The placeholder file is deleted, so the next run starts with a fresh
                   ' "Unbenannt.txt".
                   File.Delete(Module1.ppEditor & "Unbenannt.txt")
               End Sub)
    End Sub

    <Fact>
    Public Sub J13_RtfWirdNurBeimOeffnenGeladen()
        Ui.Run(Sub()
                   Dim t = Öffne("j13.rtf", "{\rtf1\ansi Hallo\par}")
                   ' The handler is called with the text box as sender; calling it after an edit
                   ' checks that regaining focus does not reload the file and lose the appended
                   ' text.
                   Dim fokus = Sub() GetType(texte).GetMethod("rtf_GotFocus", Bf).Invoke(t, {t.rtf, EventArgs.Empty})
                   fokus()
                   t.rtf.AppendText("Welt")
                   fokus()
                   Assert.Contains("Welt", t.rtf.Text)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J13_TextAlsMail()
        Ui.Run(Sub()
                   ' Fields are joined with tabs into one account file in the accounts folder, so
                   ' the mail window has an account to send from.
                   File.WriteAllText(Module1.PpMKonten & "j13.konto", String.Join(vbTab, {"j13.konto", "easystest@mail.example", "easystest", "easystest", "Easys Test", "mail.example", "587", "1", "TLS", "mail.example", "995", "1"}))
                   ' The mail window had a window before
                   F.mails.Show() : Ui.Warte(500) : F.mails.Close()
                   Dim t = Öffne("j13mail.txt", "Lieber Hans")
                   ' Ctrl+M hands the editor text to the mail window; the body is trimmed because
                   ' line breaks may be added around it.
                   Taste(t, Keys.Control Or Keys.M)
                   Ui.Warte(1000)
                   Assert.Equal("Lieber Hans", F.mails.RtfBody.Text.Trim)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J14_SuchenWeitersuchenErsetzenUndSynonym()
        Ui.Run(Sub()
                   Dim t = Öffne("j14.txt", "ein Haus, ein Baum, ein Haus")
                   ' "Haus" first starts at index 4 after "ein "; F3 finds the next one at 24,
                   ' since "ein Haus, " and "ein Baum, " are 10 characters each and "ein " adds 4.
                   Ui.Eingabe = "Haus"
                   Taste(t, Keys.Control Or Keys.F)
                   Assert.Equal(4, t.rtf.SelectionStart)
                   Taste(t, Keys.F3)
                   Assert.Equal(24, t.rtf.SelectionStart)
                   ' A word without capitals also finds it with one.
                   t.rtf.Select(0, 0)
                   Ui.Eingabe = "baum"
                   Taste(t, Keys.Control Or Keys.F)
                   Assert.Equal(14, t.rtf.SelectionStart)
                   ' The replace pair is preset; Ctrl+E replaces all three "ein", and the count of
                   ' 3 shows the inserted "kein" texts are not searched again.
                   Module1.WortEins = "ein" : Module1.WortZwei = "kein"
                   Taste(t, Keys.Control Or Keys.E)
                   Assert.Equal("kein Haus, kein Baum, kein Haus", t.rtf.Text)
                   Assert.Contains("Anzahl ausgetauschter Zeichenketten 3", Ui.Gezeigt)
                   Module1.SynSuchWort = "Haus"
                   Dim gefunden As String = Nothing
                   ' The hook gathers the items of every ListBox of the thesaurus joined with "|",
                   ' so one Contains checks all lists, then closes the dialog.
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot thesaurus Then Return False
                                   gefunden = String.Join("|", CType(d, thesaurus).Controls.OfType(Of ListBox).SelectMany(Function(l) l.Items.Cast(Of Object).Select(Function(o) o.ToString)))
                                   d.Close()
                                   Return True
                               End Function
                   F.thesaurus.ShowDialog()
                   Assert.Contains("Wohnstätte", gefunden)
                   ' Ctrl+N on a word without synonyms adds nothing.
                   Module1.SynSuchWort = "xyzqq"
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot thesaurus Then Return False
                                   Taste(d, Keys.Control Or Keys.N, "Lst_KeyDown")
                                   d.Close()
                                   Return True
                               End Function
                   F.thesaurus.ShowDialog()
                   ' The thesaurus file is lowercased before the check, so an entry of the unknown
                   ' word in any casing fails the test.
                   Assert.DoesNotContain("xyzqq", File.ReadAllText(Module1.ThesaurusDatei).ToLower)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J15_BlockKopierenUndLoeschen()
        Ui.Run(Sub()
                   Dim t = Öffne("j15.txt", "Anfang Mitte Ende")
                   Module1.FormenAnschließen(Nothing, EventArgs.Empty)
                   ' Ctrl+F1 at 7 and Ctrl+F2 at 13 mark "Mitte ", six characters, since "Anfang "
                   ' is 7 long.
                   t.rtf.SelectionStart = 7
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 13
                   Taste(t, Keys.Control Or Keys.F2)
                   Menü(t, t.CmBlock, "CmBlock_ItemClicked", "C Kopieren")
                   Assert.Equal("Mitte ", Clipboard.GetText)
                   Ui.Eingabe = "j15block.txt"
                   Menü(t, t.CmBlock, "CmBlock_ItemClicked", "Speichere Block")
                   ' Saving the main file after "Speichere Block" shows the block was written to
                   ' its own file while the editor kept its name and content.
                   t.rtf.Text &= " neu"
                   Taste(t, Keys.Control Or Keys.S)
                   Assert.Equal("Mitte ", File.ReadAllText(Module1.ppEditor & "j15block.txt"))
                   Assert.Equal("Anfang Mitte Ende neu", Datei("j15.txt"))
                   t.rtf.SelectionStart = 7
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 13
                   Taste(t, Keys.Control Or Keys.F2)
                   ' Deleting the block removes "Mitte " and must leave no selection behind.
                   Menü(t, t.CmBlock, "CmBlock_ItemClicked", "Y Löschen   Entf.")
                   Assert.Equal("Anfang Ende neu", t.rtf.Text)
                   Assert.Equal(0, t.rtf.SelectionLength)
                   ' A link wrapped over two lines is deleted whole.
                   t.rtf.Text = "x http://ab" & vbLf & "cd y"
                   t.rtf.SelectionStart = 2
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 14
                   Taste(t, Keys.Control Or Keys.F2)
                   Menü(t, t.CmBlock, "CmBlock_ItemClicked", "Y Löschen   Entf.")
                   Assert.Equal("x  y", t.rtf.Text)
                   t.rtf.Text = "Anfang Ende neu"
                   ' Delete in the shown block menu, as Mono hands it on (PreviewKeyDown only)
                   t.rtf.SelectionStart = 7
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 12
                   Taste(t, Keys.Control Or Keys.F2)
                   ' OnPreviewKeyDown is protected on Control, so it is reached through
                   ' reflection; the block 7 to 12 is "Ende ", which leaves "Anfang neu".
                   GetType(Control).GetMethod("OnPreviewKeyDown", Bf).Invoke(t.CmBlock, {New PreviewKeyDownEventArgs(Keys.Delete)})
                   Ui.Warte(300)
                   Assert.Equal("Anfang neu", t.rtf.Text)
                   ' KeyboardActive being false shows the menu left keyboard mode after the
                   ' Delete.
                   Assert.False(CBool(GetType(ToolStrip).GetProperty("KeyboardActive", Bf).GetValue(t.CmBlock)))
                   ' Letters in the shown menu: K selects the K items in turn, Y picks "Y Löschen" once
                   t.rtf.SelectionStart = 7
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 10
                   Taste(t, Keys.Control Or Keys.F2)
                   Dim drücke = Sub(k As Keys)
                                    GetType(Control).GetMethod("OnPreviewKeyDown", Bf).Invoke(t.CmBlock, {New PreviewKeyDownEventArgs(k)})
                                    Ui.Warte(300)
                                End Sub
                   ' The block 7 to 10 is "neu"; two K presses only move the selection to the
                   ' second K item and must not change the text.
                   drücke(Keys.K) : drücke(Keys.K)
                   Assert.Equal("Konvertiere Text von Unicode nach Ascii", t.CmBlock.Items.Cast(Of ToolStripItem).Single(Function(i) i.Selected).Text)
                   Assert.Equal("Anfang neu", t.rtf.Text)
                   ' Y picks the delete item once, removing "neu" and leaving "Anfang ".
                   drücke(Keys.Y)
                   Assert.Equal("Anfang ", t.rtf.Text)
                   ' Formatieren of whole lines (the block ends with the line break) keeps the lines around it
                   t.rtf.Text = "Eins" & vbLf & "Zwei drei" & vbLf & "Vier"
                   t.rtf.SelectionStart = 5
                   Taste(t, Keys.Control Or Keys.F1)
                   t.rtf.SelectionStart = 15
                   Taste(t, Keys.Control Or Keys.F2)
                   Ui.Eingabe = "40"
                   Menü(t, t.CmBlock, "CmBlock_ItemClicked", "Formatieren")
                   Assert.Equal("Eins" & vbLf & "Zwei drei" & vbLf & "Vier", t.rtf.Text)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J15_AufraeumenSpaltenUndCsvExport()
        Ui.Run(Sub()
                   ' Columns are separated by two spaces, and the three blank lines test that
                   ' empty rows are left out of the export.
                   Dim t = Öffne("j15tab.txt", "Name  Ort" & vbLf & "Anna  Berlin" & vbLf & vbLf & vbLf & "Bernd  Köln" & vbLf)
                   Menü(t, t.CmB, "CmB_ItemClicked", "9 Standardexport einer Tabelle ins CSV-Format")
                   ' The CSV is read with the default encoding rather than the code page of Datei;
                   ' every cell is quoted, rows are joined by LF and no LF ends the file.
                   Assert.Equal("""Name"",""Ort""" & vbLf & """Anna"",""Berlin""" & vbLf & """Bernd"",""Köln""", File.ReadAllText(Module1.ppEditor & "j15tab.txt.csv"))
                   ' Removing empty lines keeps the final LF of the last row.
                   Menü(t, t.CmB, "CmB_ItemClicked", "3 Alle Leerzeilen entfernen")
                   Assert.Equal("Name  Ort" & vbLf & "Anna  Berlin" & vbLf & "Bernd  Köln" & vbLf, t.rtf.Text)
                   Menü(t, t.CmB, "CmB_ItemClicked", "Spalte löschen...")
                   ' The column list is built from the header row, one "Lösche Spalte" entry per
                   ' column; Escape closes the list without deleting.
                   Assert.Equal({"Lösche Spalte Name", "Lösche Spalte Ort"}, t.LstSpalteNr.Items.Cast(Of String).ToArray)
                   Taste(t, Keys.Escape, "LstSpalteNr_KeyDown")
                   t.rtf.Text = "a" & vbLf & "a" & vbLf & "b" & vbLf & "c"
                   ' Only later repeats are removed; the first "a" stays in its place.
                   Menü(t, t.CmB, "CmB_ItemClicked", "0 Doppelte Zeilen entfernen")
                   Assert.Equal("a" & vbLf & "b" & vbLf & "c", t.rtf.Text)
                   ' The empty piece after the last line feed is no row of the sum
                   t.rtf.Text = "Name  Betrag" & vbLf & "Brot  2" & vbLf & "Milch  3" & vbLf
                   Menü(t, t.CmB, "CmB_ItemClicked", "Addiere die Werte der Spalte...")
                   ' Index 1 is the Betrag column; Space marks it and CmdOKAY_Click runs the sum,
                   ' 2 + 3 = 5, appended as a last line ".  5".
                   t.LstSpalteNr.SelectedIndex = 1
                   Taste(t, Keys.Space, "LstSpalteNr_KeyDown")
                   GetType(texte).GetMethod("CmdOKAY_Click", Bf).Invoke(t, {t, EventArgs.Empty})
                   Assert.EndsWith(vbLf & ".  5", t.rtf.Text)
                   ' A line without a date stops the chronological sort; the Chr(7) header line stays.
                   t.rtf.Text = Chr(7) & "Tagebuch" & vbLf & "02.01.2024 b" & vbLf & "ohne Datum" & vbLf
                   ' The list already ends at the dateless line, so sorting stops there and the
                   ' text, header and last LF included, must come back unchanged.
                   Menü(t, t.CmB, "CmB_ItemClicked", "Chronologisch sortieren")
                   Assert.Equal(Chr(7) & "Tagebuch" & vbLf & "02.01.2024 b" & vbLf & "ohne Datum" & vbLf, t.rtf.Text)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J16_AutotextRechtschreibungNeuesWortUndUmlaute()
        Ui.Run(Sub()
                   Dim t = Öffne("j16.txt", "")
                   ' tippe appends a word, puts the caret at the end and sends a space to
                   ' rtf_KeyPress; only when the handler left KeyChar a space does the test add
                   ' the space itself, as the text box would.
                   Dim tippe = Sub(w As String)
                                   t.rtf.Text &= w : t.rtf.SelectionStart = t.rtf.Text.Length
                                   Dim e As New KeyPressEventArgs(" "c)
                                   GetType(texte).GetMethod("rtf_KeyPress", Bf).Invoke(t, {t.rtf, e})
                                   If e.KeyChar = " "c Then t.rtf.Text &= " "
                               End Sub
                   tippe("mfg")
                   ' The abbreviation is expanded, and the typed space follows it.
                   Assert.Equal("mit freundlichen Grüßen ", t.rtf.Text)
                   tippe("das haus")
                   Assert.EndsWith("das Haus ", t.rtf.Text)
                   ' Yes answers the new-word question, so the word is written to the new-words
                   ' file in its upper-case, as-typed form.
                   Ui.Antwort = DialogResult.Yes
                   tippe("Quaxel")
                   Assert.Contains("QUAXEL Quaxel 9", File.ReadAllText(Module1.NeueWorteDatei))
                   ' Cancel at the question keeps the one typed space
                   Ui.Antwort = DialogResult.Cancel
                   tippe("Quaxelino")
                   Assert.EndsWith("Quaxel Quaxelino ", t.rtf.Text)
                   ' Sentences in a row: each capital at a sentence start keeps the undo count in range
                   Ui.Antwort = DialogResult.No
                   For Each w In "Ab. cd. ef. gh. ij. kl. mn. op. qr. st. uv. wx.".Split : tippe(w) : Next
                   Assert.EndsWith("Uv. Wx. ", t.rtf.Text)
                   t.rtf.Text = "Maedchen" & vbLf & "aergern"
                   ' Ctrl+Alt+U turns "ae" into "ä" on every line and keeps the capital at the
                   ' start of "Maedchen".
                   Taste(t, Keys.Control Or Keys.Alt Or Keys.U)
                   Assert.Equal("Mädchen" & vbLf & "ärgern", t.rtf.Text)
                   ' A code above 65535 goes in as one character.
                   t.rtf.Text = "" : Ui.Antwort = DialogResult.OK : Ui.Eingabe = "128512"
                   Taste(t, Keys.Alt Or Keys.U)
                   Assert.Equal(Char.ConvertFromUtf32(128512), t.rtf.Text)
                   ' ASCII to ANSI turns the DOS ä and leaves question marks.
                   t.rtf.Text = "Wer? W" & ChrW(&H84) & "hrung"
                   Menü(t, t.CmB, "CmB_ItemClicked", "Konvertiere Text von Ascii nach Ansi")
                   Assert.Equal("Wer? Währung", t.rtf.Text)
                   ' The developer's duplicate removal keeps one of two equal dictionary entries.
                   Dim rsk = Module1.Ppp & "rsk.exe", vorher = File.ReadAllBytes(rsk), liste = Module1.RCheck.ToList
                   ' IchBins switches on the developer command; the list gets one duplicate pair
                   ' so the result shows which entries are kept.
                   Module1.IchBins = True
                   Module1.RCheck.Clear() : Module1.RCheck.AddRange({"AA", "AA", "BB"})
                   Taste(t, Keys.Shift Or Keys.Control Or Keys.OemMinus)
                   Module1.IchBins = False
                   Dim rest = File.ReadAllLines(rsk)
                   File.WriteAllBytes(rsk, vorher)
                   Module1.RCheck.Clear() : Module1.RCheck.AddRange(liste)
                   ' The rewritten file must hold one "AA" and the "BB", in that order.
                   Assert.Equal({"AA", "BB"}, rest)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J17_MarkdownWirdMdHtml()
        Ui.Run(Sub()
                   ' The middle cell of the data row is empty, to check it becomes an empty cell
                   ' and not a missing one.
                   Dim t = Öffne("j17.md", "# Titel" & vbLf & vbLf & "| A | B | C |" & vbLf & "|---|---|---|" & vbLf & "| 1 |  | 3 |")
                   ' Saving a .md file also writes a .md.html next to it, which is read back here.
                   Taste(t, Keys.Control Or Keys.S)
                   Dim h = File.ReadAllText(Module1.ppEditor & "j17.md.html")
                   Assert.Contains("<h1>Titel</h1>", h)
                   ' The pattern allows whitespace between cells and requires the empty cell as
                   ' <td></td>.
                   Assert.Matches("<td>1</td>\s*<td></td>\s*<td>3</td>", h)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J18_KurzschriftHinUndZurueck()
        Ui.Run(Sub()
                   Dim t = Öffne("brl18.txt", "Der Bär in Köln")
                   Menü(t, t.CmB, "CmB_ItemClicked", "Kurzschriftausgabe")
                   ' The output is trimmed, so line breaks added around the converted text do not
                   ' count.
                   Assert.Equal("r b`r * k9ln", t.rtf.Text.Trim)
                   t.rtf.Text = "r b`r k9ln"
                   Menü(t, t.CmB, "CmB_ItemClicked", "Rückübersetzung von Kurzschrift")
                   Assert.Equal("der bär köln", t.rtf.Text.Trim)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J18_LesemodusZeigtSpalten()
        Ui.Run(Sub()
                   ' Cells are separated by two spaces, so names containing a single space stay
                   ' one cell.
                   Dim t = Öffne("tab18.txt", "Name  Ort  Telefon" & vbLf & "Anna Meier  Berlin  030 1234" & vbLf & "Bernd Huber  Köln  0221 98765")
                   Dim gesehen As String = Nothing
                   ' The hook records the reading mode's text and status line joined by "|" and
                   ' leaves with Escape.
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot Lesemodus Then Return False
                                   Dim l = CType(d, Lesemodus)
                                   gesehen = l.rtf.Text & "|" & l.LblStatus.Text
                                   Taste(l, Keys.Escape)
                                   Return True
                               End Function
                   Taste(t, Keys.Control Or Keys.L)
                   ' Split on LF, index 1 is the first data row; it starts with a space, and cells
                   ' are padded, leaving four spaces after "Berlin".
                   Assert.Equal(" Anna Meier  Berlin    030 1234", gesehen.Split(vbLf)(1).TrimEnd)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J19_DruckAufDenPdfDrucker()
        ' Files already in the PDF folder are noted, so only the file created by this print
        ' counts.
        Dim pdf = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        Dim vorher = If(Directory.Exists(pdf), Directory.GetFiles(pdf), {})
        Ui.Run(Sub()
                   Dim t = Öffne("druck19.txt", "Erste Druckzeile" & vbLf & "Zweite Druckzeile")
                   Taste(t, Keys.Control Or Keys.P)
                   Schließe()
               End Sub)
        ' Printing finishes outside the UI run, so the folder is polled every half second for up
        ' to 20 seconds.
        Dim ende = Now.AddSeconds(20)
        Dim neu As String() = {}
        Do
            Threading.Thread.Sleep(500)
            If Directory.Exists(pdf) Then neu = Directory.GetFiles(pdf).Except(vorher).ToArray
        Loop While neu.Length = 0 AndAlso Now < ende
        ' Exactly one new file is expected.
        Assert.Single(neu)
        ' "-" makes pdftotext write to standard output, and redirecting it needs UseShellExecute
        ' set to False.
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", """" & neu(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim txt = p.StandardOutput.ReadToEnd
        Assert.Contains("Zweite Druckzeile", txt)
    End Sub
    <Fact>
    Public Sub J20_BausteinAnlegenUndMitF2Einfuegen()
        Ui.Run(Sub()
                   ' The snippet file is deleted so the run starts with only the snippets the
                   ' program creates itself.
                   File.Delete(Module1.PpVerschiedenes & "Bausteine.txt")
                   Dim t = Öffne("j20.txt", "Hallo")
                   t.rtf.SelectionStart = 5
                   Ui.Eingabe = "Gruss"
                   ' The hook may run again when the snippet window is shown once more; einmal
                   ' makes the script be scheduled only once, and blieb carries a result out of
                   ' it.
                   Dim einmal = False, blieb = False
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot Bausteine Then Return False
                                   If einmal Then Return True
                                   einmal = True
                                   Dim b = CType(d, Bausteine)
                                   ' After the tick: the name dialog it opens is then answered too
                                   b.BeginInvoke(New Action(Sub()
                                                                ' Ctrl+N creates a snippet named by the preset
                                                                ' answer "Gruss", with the text saved by Ctrl+S.
                                                                Taste(b, Keys.Control Or Keys.N, "LsvTbs_KeyDown")
                                                                b.rtf.Text = " und tschüss"
                                                                Taste(b, Keys.Control Or Keys.S)
                                                                ' Editing the sample snippet (written with CRLF) replaces it
                                                                b.LsvTbs.Items(1).Selected = True
                                                                Taste(b, Keys.Control Or Keys.B, "LsvTbs_KeyDown")
                                                                b.rtf.Text = "Beste Grüße"
                                                                Taste(b, Keys.Control Or Keys.S)
                                                                ' Cancel in the save question of the menu's abort keeps the edits.
                                                                b.LsvTbs.Items(0).Selected = True
                                                                Taste(b, Keys.Control Or Keys.B, "LsvTbs_KeyDown")
                                                                b.rtf.Text = "Entwurf"
                                                                ' Cancel answers the save question the abort item
                                                                ' asks; the text box must stay visible with the
                                                                ' edit.
                                                                Ui.Antwort = DialogResult.Cancel
                                                                Menü(b, b.CmRtf, "CmRtf_ItemClicked", " Abbrechen   Escape")
                                                                blieb = b.rtf.Visible And b.rtf.Text = "Entwurf"
                                                                ' Then No discards the draft on Escape, and OK
                                                                ' restores the default answer.
                                                                Ui.Antwort = DialogResult.No
                                                                Taste(b, Keys.Escape)
                                                                Ui.Antwort = DialogResult.OK
                                                                ' Enter inserts the "Gruss" snippet at the editor's
                                                                ' caret, 5, right after "Hallo".
                                                                b.LsvTbs.FindItemWithText("Gruss").Selected = True
                                                                Taste(b, Keys.Enter, "LsvTbs_KeyDown")
                                                            End Sub))
                                   Return True
                               End Function
                   Taste(t, Keys.F2)
                   Assert.True(blieb)
                   Assert.Equal("Hallo und tschüss", t.rtf.Text.TrimEnd)
                   ' Under Mono the editor gets the focus back only after the snippet was inserted
                   GetType(texte).GetMethod("rtf_GotFocus", Bf).Invoke(t, {t.rtf, EventArgs.Empty})
                   ' After focus returns, the editor must count the insertion as an unsaved
                   ' change.
                   Assert.True(GetType(texte).GetField("Geändert", Bf).GetValue(t))
                   Assert.Contains("TBS:Gruss", File.ReadAllText(Module1.PpVerschiedenes & "Bausteine.txt"))
                   ' Splitting on the sample's marker gives 2 pieces only when it occurs once, so
                   ' editing the sample replaced it rather than adding a copy.
                   Assert.Equal(2, Split(File.ReadAllText(Module1.PpVerschiedenes & "Bausteine.txt"), "TBS:Musterbaustein").Length)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J21_NotizMitDatumGespeichert()
        Ui.Run(Sub()
                   Dim t = Öffne("j21.txt", "x")
                   ' The short date of the current culture is the one the note header is expected
                   ' to use.
                   Dim heute = Now.ToShortDateString
                   Dim markiert As Integer = -1, umbruch As Boolean
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot notizen Then Return False
                                   Dim n = CType(d, notizen)
                                   ' After a block (Ctrl+F1/F2) the new note selects nothing, as on Windows.
                                   Module1.FormenAnschließen(Nothing, EventArgs.Empty)
                                   ' A selection of 5 characters is made before F5; the new note
                                   ' must then select nothing.
                                   n.rtf.Select(0, 5)
                                   Taste(n, Keys.F5)
                                   markiert = n.rtf.SelectionLength
                                   n.rtf.Text = n.rtf.Text.Insert(n.rtf.SelectionStart, "Zahnarzt J21")
                                   ' Past column 80 a line without a space breaks at the caret; the lines above stay.
                                   Dim vor = n.rtf.Text & vbLf & New String("y"c, 80)
                                   n.rtf.Text = vor
                                   n.rtf.SelectionStart = vor.Length
                                   ' Only KeyDown is sent, so no letter is typed; the only change
                                   ' expected is the line break at the caret.
                                   Taste(n, Keys.Y)
                                   umbruch = n.rtf.Text = vor & vbLf
                                   Taste(n, Keys.Control Or Keys.S)
                                   Return True
                               End Function
                   Taste(t, Keys.F5)
                   Dim s = File.ReadAllText(Module1.NotizenDatei)
                   ' [0-9:]{8} matches the time; the dots of the date act as regex wildcards,
                   ' which match the dots themselves.
                   Assert.Matches("## " & heute & " [0-9:]{8}" & vbLf & "Zahnarzt J21", s)
                   Assert.Equal(0, markiert)
                   Assert.True(umbruch)
                   Schließe()
               End Sub)
    End Sub

    <Fact>
    Public Sub J23_WissenBeantwortetEineAnfrage()
        Ui.Run(Sub()
                   Dim t = Öffne("j23.txt", "x")
                   ' Ctrl+Shift+W opens the reference window; its default instance is taken
                   ' afterwards.
                   Taste(t, Keys.Control Or Keys.Shift Or Keys.W)
                   Dim w = F.Wissen
                   Ui.Eingabe = "Apfel"
                   ' D with the preset query asks for an entry; the extra wait gives the answer
                   ' time to arrive.
                   Taste(w, Keys.D, "LstNw_KeyDown")
                   Ui.Warte(500)
                   Assert.Contains("Frucht des Apfelbaums", w.Rtf.Text)
                   ' Enter in the IT list, after the second bird was chosen, opens its first entry.
                   Taste(w, Keys.M, "LstNw_KeyDown")
                   w.lsvVögel.Items(1).Selected = True
                   Taste(w, Keys.Escape, "lsvVögel_KeyDown")
                   Taste(w, Keys.I, "LstNw_KeyDown")
                   Taste(w, Keys.Enter, "lsvVögel_KeyDown")
                   Assert.StartsWith("Browser", w.Rtf.Text)
                   Schließe()
               End Sub)
    End Sub
    <Fact>
    Public Sub J19_VorschauFuelltDieFelderDesDatensatzes()
        Ui.Run(Sub()
                   ' The template holds two fields between asterisks, saved before the data file
                   ' is opened.
                   Dim t = Öffne("j19vor.txt", "Grüß Gott *Vorname* *Zuname*")
                   Taste(t, Keys.Control Or Keys.S)
                   Schließe()
                   Dim d = Module1.PpDaten & "j19.daten"
                   ' The sample contacts are copied over any earlier copy, so each run reads the
                   ' same records.
                   File.Copy(Module1.Ppp & "kontakte.daten", d, True)
                   F.Form1.ÖffneDatei(d)
                   Ui.Warte(500)
                   Dim db = F.db
                   ' Index 3 is taken as the first record; fields are split on Chr(7), and only
                   ' the part before Chr(8) is used.
                   Dim erster = File.ReadAllLines(d)(3).Split(Chr(7))
                   ' The shown messages are cleared, so Last is the preview produced by
                   ' Ctrl+Shift+P.
                   Ui.Gezeigt.Clear()
                   GetType(Easy.db).GetMethod("RDS_KeyDown", Bf).Invoke(db, {db.RDS, New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.P)})
                   ' Field 2 fills the first template field and field 0 the second, in the order
                   ' of the template text.
                   Assert.Contains("Grüß Gott " & erster(2).Split(Chr(8))(0) & " " & erster(0).Split(Chr(8))(0), Ui.Gezeigt.Last)
                   GetType(Easy.db).GetField("ZeigeNichtDateieinfügenDialog", Bf).SetValue(db, True)
                   Schließe()
               End Sub)
    End Sub
End Class
