' Marks text blocks in the mail form's body editor and handles the context menus for the body, the
' marked block and the attachment list, plus the keys on the read-receipt checkbox.
' BlockEndeMarkieren uses the caret as the block end, puts it in order against
' Module1.BlockAnfang, selects that range and stores its text in Module1.BlockInhalt before it
' opens CmBlock. The CmBlock handlers then work on that stored text and the BlockAnfang/BlockEnde
' range. Each menu handler picks its action by comparing the clicked item's display text, so every
' Case string must match its menu caption exactly.
Imports System.ComponentModel

Partial Public Class mails
    Inherits System.Windows.Forms.Form

    Sub BlockEndeMarkieren()
        ' The block start was stored earlier. The caret position now becomes the block end.
        BlockEnde = RtfBody.SelectionStart
        ' The two ends are swapped so that the start is never after the end. For example, start 40
        ' and caret 10 become start 10 and end 40, which gives a selection length of 30.
        If Module1.BlockAnfang > BlockEnde Then
            Dim tauschen = Module1.BlockAnfang
            Module1.BlockAnfang = BlockEnde
            BlockEnde = tauschen
        End If
        RtfBody.SelectionStart = Module1.BlockAnfang
        RtfBody.SelectionLength = BlockEnde - Module1.BlockAnfang
        Module1.BlockInhalt = RtfBody.SelectedText
        ' The text is empty when the start equals the end. The message is shown through mld and
        ' CmBlock is not opened, so the block menu only appears for a non-empty block.
        If Module1.BlockInhalt = "" Then
            Module1.Prompt = "Kein Block markiert." & vbCrLf & "Der Blockanfang und das Blockende sind identisch!"
            mld.ShowDialog()
            Exit Sub
        End If
        If Module1.BlockInhalt.ToLower.StartsWith("http") Then
            Module1.BlockInhalt = Module1.BlockInhalt.Replace(vbLf, "")
            Module1.BlockInhalt = Module1.BlockInhalt.Replace(vbCr, "")
        End If

        If Module1.BESoundI = 1 Then Form1.Snd("Blockende.wav")
        CmBlock.Show()
    End Sub

    Private Sub BWNotify_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BWNotify.DoWork
    End Sub

    ''' <summary>
    ''' Escape returns to the mail list. Space plays one of two sounds, chosen by the current
    ''' Checked value, and only when RskHotkeySound is 1.
    ''' </summary>
    Private Sub ChkLesBestätigung_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChkLesBestätigung.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                ZurückInMailListe()
            Case Keys.Space
                If ChkLesBestätigung.Checked Then
                    If Module1.RskHotkeySound = 1 Then Form1.Snd("runter.wav")
                Else
                    If Module1.RskHotkeySound = 1 Then Form1.Snd("hoch.wav")
                End If
        End Select
    End Sub
    Private Sub CmAnlagen_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CmAnlagen.ItemClicked
        ' The menu closes before any action runs. AnlagenName is cleared and the selected list
        ' index is saved in MerkDirIndex for the handlers that follow.
        CmAnlagen.Close()
        AnlagenName = ""
        MerkDirIndex = LstAnlagen.SelectedIndex
        Select Case e.ClickedItem.ToString
            Case "Element löschen   Entf."
                Call LöscheDieAnlage()
            ' AnlÖffnen and AnlAlleSpeichern are captions held in variables, not literals.
            Case AnlÖffnen
                Call ÖffneDieAnlage()
                ' After ÖffneDieAnlage has run, Form1 opens the file named in Module1.TxtName, and
                ' focus goes back to the attachment list.
                Call Form1.ÖffneDatei(Module1.TxtName)
                LstAnlagen.Focus()
            Case AnlAlleSpeichern
                AlleAnlagenSpeichern()
        End Select

    End Sub

    Private Sub cMBBearbeiten_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cMBBearbeiten.ItemClicked
        cMBBearbeiten.Close()
        Select Case e.ClickedItem.ToString
            Case "öffnen mit ...   Strg+Ö"
                ' Nothing happens while WebBrowser1 is shown. The target is the word at the caret,
                ' but a non-empty selection takes its place.
                If WebBrowser1.Visible Then Exit Sub
                Module1.HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                Module1.ÖffneDieDatei = Module1.FokusWort
                If RtfBody.SelectionLength > 0 Then Module1.ÖffneDieDatei = RtfBody.SelectedText
                öffnen.ShowDialog()
            Case "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
                GoogleSuche()

            Case "Programme / FAQs"
                Module1.HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                ' RskEs receives the text from the caret to the end. The editor stays hidden while
                ' the MyApps dialog is open.
                Module1.RskEs = RtfBody.Text.Substring(RtfBody.SelectionStart)
                RtfBody.Visible = False
                MyApps.ShowDialog()
                ' When the dialog sets this flag, everything after the caret is replaced by RskEs
                ' and the caret moves TfEs characters past its old spot. For example, AktPos 100
                ' and TfEs 5 put the caret at 105.
                If Module1.KommtVonRskZurück Then
                    Module1.KommtVonRskZurück = False
                    Dim AktPos = RtfBody.SelectionStart
                    RtfBody.Text = RtfBody.Text.Substring(0, AktPos) & Module1.RskEs
                    RtfBody.SelectionStart = Module1.TfEs + AktPos
                    RtfBody.Visible = True
                    RtfBody.Focus()
                End If
                ' MyAppsVar is inserted at the caret, and the caret is placed right after the
                ' inserted text.
                If GibMyAppsVarAus Then
                    GibMyAppsVarAus = False
                    Dim AktPos = RtfBody.SelectionStart
                    RtfBody.Text = RtfBody.Text.Insert(RtfBody.SelectionStart, MyAppsVar)
                    RtfBody.Visible = True
                    RtfBody.SelectionStart = AktPos + MyAppsVar.Length
                    RtfBody.Focus()
                End If
                ' This makes the editor visible again when the dialog set neither flag.
                If RtfBody.Visible = False Then
                    RtfBody.Visible = True
                    RtfBody.Focus()
                End If
            Case AnlZufügen
                ' The file dialog is set up for all files, with MMailZufügen true only while it is
                ' open. The chosen files are then added by AnlagenAusZWZufügen.
                DateiEinfügen.Close()
                DirektOrdner = ""
                Explorer = True
                JokerES = "*.*"
                MMailZufügen = True
                DateiEinfügen.ShowDialog()
                EDatei = ""
                MMailZufügen = False
                Call AnlagenAusZWZufügen()

            Case "Kurzschriftausgabe"
                Dim s = RtfBody.Text
                Dim BKS = 0L
                ' RichTextBox text uses bare line feeds, so they become CRLF before the file is
                ' written for the external converter.
                s = s.Replace(vbLf, vbCrLf)
                ChDir(Ppp)
                My.Computer.FileSystem.WriteAllText(Ppp & "bkstxt", s, False, System.Text.Encoding.Default)
                ' bks.exe runs hidden in Ppp, which ChDir made the current folder. The call waits
                ' up to 60000 ms, and the result is read from bkstxt.brl.
                BKS = Shell("""bks.exe"" bkstxt", vbHide, True, 60000)
                s = My.Computer.FileSystem.ReadAllText(Ppp & "bkstxt.brl")
                s = s.Replace("�", "&")
                RtfBody.Text = s
                RtfBody.Focus()
                Xk()

            Case "Rückübersetzung von Kurzschrift"
                ' This only runs when the editor is editable. ZurückNachVollschrift returns its
                ' result in Prompt, which then replaces the whole text.
                If Not RtfBody.ReadOnly Then
                    ZurückNachVollschrift(RtfBody.Text)
                    RtfBody.SelectionStart = 0
                    RtfBody.Text = Prompt
                End If

            Case "Formatiert ab Fokuszeile den Absatz   Alt+F / AltGr+F"
                ' FormatiertModul1 works on GanzerTextES, starting at the line number of the
                ' current line's first character. The result is written back, and the caret
                ' returns to that line start.
                GanzerTextES = RtfBody.Text
                Module1.BlockAnfang = RtfBody.GetFirstCharIndexOfCurrentLine
                FormatiertModul1(RtfBody.GetLineFromCharIndex(Module1.BlockAnfang))
                RtfBody.Text = GanzerTextES
                RtfBody.SelectionStart = Module1.BlockAnfang

            ' The caption is built from BreiteImText at run time, so it only matches if the menu
            ' item was built from the same value.
            Case "Formatiere das Dokument auf " & BreiteImText.ToString & " Zeichen"
                EingabeES = RtfBody.Text
                AbsatzWeise = True
                ' FormatierAuf100 leaves its result in DruckES, which replaces the editor text.
                FormatierAuf100(EingabeES, BreiteImText)
                RtfBody.SelectionStart = 0
                RtfBody.Text = DruckES
                Xk()

            Case GrößerRaus
                ' A leading LF is added so the first line goes through the same line-start
                ' replacements as the others. The loop then reduces runs of spaces to single
                ' spaces.
                Dim astr = vbLf & RtfBody.Text.Trim
                Do
                    astr = astr.Replace("  ", " ")
                Loop Until astr.Contains("  ") = False
                astr = astr.Replace(vbLf & " ", vbLf)
                ' One quote level is removed per line. "> x" becomes "x", and ">> x" becomes ">
                ' x", because only the second replacement matches it.
                astr = astr.Replace(vbLf & "> ", vbLf)
                astr = astr.Replace(vbLf & ">", vbLf)
                ' Leading line feeds, including the one added above, are removed, but at least one
                ' character is always kept.
                Do Until astr.Length <= 1
                    If astr.StartsWith(vbLf) = False Then Exit Do
                    astr = astr.Substring(1)
                Loop

                RtfBody.Text = astr
                Xk()

            Case " Prüfung auf guten Schreibstil   Strg+Umschalt+G"
                GuterStilAnalyse(RtfBody.Text)

            Case MailEntwurf
                AlsEntwurfSpeichern()

            Case cmBodySendeMail
                SendeMail()

            Case cmBodySendeMailFremd
                SendeMailÜberFremdMailer()

            Case "1. Marke Strg+Umschalt+1 - Setzen mit Strg+1"
                ' Each item moves the caret to the stored mark Tm(n) for its number.
                RtfBody.SelectionStart = Tm(1) : Xk()
            Case "2. Marke Strg+Umschalt+2 - Setzen mit Strg+2"
                RtfBody.SelectionStart = Tm(2) : Xk()
            Case "3. Marke Strg+Umschalt+3 - Setzen mit Strg+3"
                RtfBody.SelectionStart = Tm(3) : Xk()
            Case "4. Marke Strg+Umschalt+4 - Setzen mit Strg+4"
                RtfBody.SelectionStart = Tm(4) : Xk()
            Case "5. Marke Strg+Umschalt+5 - Setzen mit Strg+5"
                RtfBody.SelectionStart = Tm(5) : Xk()
            Case "6. Marke Strg+Umschalt+6 - Setzen mit Strg+6"
                RtfBody.SelectionStart = Tm(6) : Xk()
            Case "7. Marke Strg+Umschalt+7 - Setzen mit Strg+7"
                RtfBody.SelectionStart = Tm(7) : Xk()
            Case "8. Marke Strg+Umschalt+8 - Setzen mit Strg+8"
                RtfBody.SelectionStart = Tm(8) : Xk()
        End Select
    End Sub

    Private Sub CmBlock_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        Select Case e.ClickedItem.ToString
            Case "Speichere Block"
                ' SichernUnter and SuffixundOrdnerDran set TxtName. DialogResult is reset to None
                ' so that a file that does not exist yet counts as confirmed.
                texte.SichernUnter()
                SuffixundOrdnerDran()
                JaNein.DialogResult = Windows.Forms.DialogResult.None
                If System.IO.File.Exists(TxtName) Then
                    Prompt = " Datei existiert schon! Überschreiben?"
                    JaNein.ShowDialog()
                End If
                If JaNein.DialogResult = DialogResult.Yes Or JaNein.DialogResult = DialogResult.None Then
                    ' For .rtf, the editor briefly holds only the block so SaveFile can write it.
                    ' The full RTF and the caret are restored afterwards.
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim ganzerText = RtfBody.Rtf
                        Dim merkPos = RtfBody.SelectionStart
                        RtfBody.Text = BlockInhalt
                        RtfBody.SaveFile(TxtName)
                        RtfBody.Rtf = ganzerText
                        RtfBody.SelectionStart = merkPos
                    Else
                        ' Other file types have their line breaks turned into CRLF and are written
                        ' with the default encoding, replacing any existing content.
                        BlockInhalt = BlockInhalt.Replace(vbCr, "") : BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, System.Text.Encoding.Default)
                    End If
                    Xk()
                    RtfBody.SelectionLength = 0
                End If

            Case "X Ausschneiden"
                ' Cutting copies the block to the clipboard before it is removed from the text.
                Clipboard.SetText(BlockInhalt)
                Dim xx = RtfBody.SelectionStart
                ' Removes the length of the marked range from the selection start. This assumes the
                ' selection still starts at the marked block start.
                RtfBody.Text = RtfBody.Text.Remove(xx, BlockEnde - Module1.BlockAnfang)
                RtfBody.SelectionStart = xx

            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
                RtfBody.SelectionLength = 0

            Case "Y Löschen   Entf."
                ' Deleting removes the block without touching the clipboard.
                Dim xx = RtfBody.SelectionStart
                RtfBody.Text = RtfBody.Text.Remove(xx, BlockEnde - Module1.BlockAnfang)
                RtfBody.SelectionStart = xx

            Case "Drucken   Strg+P"
                ' Printing uses the current selection rather than BlockInhalt.
                DruckES = RtfBody.SelectedText
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case "EDK auslösen"
                Module1.Gießkanne(BlockInhalt)
            Case "Kurzschriftausgabe"
                Module1.BrailleString = BlockInhalt
                KonvNachBraille()
                ' The converted block is spliced in place of the range. For example, with start 10
                ' and end 25, characters 0 to 9 are kept, the Braille text follows, and the text
                ' continues from index 25.
                RtfBody.Text = RtfBody.Text.Substring(0, BlockAnfang) & BrailleString & RtfBody.Text.Substring(BlockEnde)
                RtfBody.SelectionStart = Module1.BlockAnfang
                RtfBody.Focus()
                Xk()
            Case "Rückübersetzung von Kurzschrift"
                Module1.ZurückNachVollschrift(BlockInhalt)
                ' The last character of the back-translated Prompt is dropped before it is spliced
                ' into the block range.
                Prompt = Prompt.Substring(0, Prompt.Length - 1)
                RtfBody.Text = RtfBody.Text.Substring(0, BlockAnfang) & Prompt & RtfBody.Text.Substring(BlockEnde)
                RtfBody.SelectionStart = Module1.BlockAnfang
                RtfBody.Focus()
                Xk()
        End Select
    End Sub

    Private Sub CmBlock_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlock.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                ' SuppressKeyPress stops Delete from also reaching the editor. The removal itself
                ' works like the "Y Löschen" menu item.
                e.SuppressKeyPress = True
                CmBlock.Close()
                Dim xx = RtfBody.SelectionStart
                RtfBody.Text = RtfBody.Text.Remove(xx, BlockEnde - Module1.BlockAnfang)
                RtfBody.SelectionStart = xx
            ' Ctrl+P prints the current selection, the same as the "Drucken" menu item.
            Case Keys.Control Or Keys.P
                CmBlock.Close()
                e.SuppressKeyPress = True
                DruckES = RtfBody.SelectedText
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub

End Class
