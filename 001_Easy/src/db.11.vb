' Handles the keyboard for the record editor RDS, in which each line split at vbLf holds one
' field, with a 20-character prefix before the field text. RDS_KeyDown maps exact key combinations
' to actions such as search, paging, inserting text, blocks and closing. These actions share form
' state: page number bs, the dirty flag Geändert, and DruckES, the text FügeTextEin inserts.
' KeyDown, KeyPress and SelectionChanged protect the prefixes and line breaks, and KeyUp switches
' fields and runs the postal code lookup. Branches that reload or close call Sicherheit first and
' stop if BackgroundWorker1 is busy or sna returned Cancel.
Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Select Case compares the whole KeyData, so modifiers must match exactly: Ctrl+J and
    ''' Ctrl+Shift+J reach different branches. SuppressKeyPress also marks the key handled, so RDS
    ''' neither types nor processes it; branches that leave it unset let the default text box
    ''' handling run too.
    ''' </summary>
    Private Sub RDS_KeyDown(sender As Object, e As KeyEventArgs) Handles RDS.KeyDown
        Dim keys As Keys = e.KeyData
        Select Case keys
            Case Keys.OemQuotes Or Keys.Control
                e.SuppressKeyPress = True
                ÄDokument()

            Case Keys.A Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                a()

            Case Keys.E Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                eTaste()

            Case Keys.J Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()

            Case Keys.U Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()

            Case Keys.G Or Keys.Control
                e.SuppressKeyPress = True
                GoogleSuche()

            Case Keys.J Or Keys.Control
                e.SuppressKeyPress = True

                ' Sicherheit runs before the reload, so the record is only reloaded and shown from
                ' page 1 when no background work is running and the sna dialog was not cancelled.
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then
                    Exit Sub
                End If

                GibtsDieDsn(GrößteDsn)
                bs = 1

                ZeigDs(R, bs)

            Case Keys.F Or Keys.Control Or Keys.Alt
                e.SuppressKeyPress = True

                Feldanalyse()

            Case Keys.F11 Or Keys.Control
                e.SuppressKeyPress = True
                Form1.AufnahmeStart()

            Case Keys.F12 Or Keys.Control
                e.SuppressKeyPress = True
                Form1.AufnahmeEnde()

            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()

            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()

            Case Keys.Control Or Keys.Space
                ' hMerk only restores the unchanged state: if the record was unchanged before the
                ' dialog, Geändert is reset afterwards, while a record that was already dirty
                ' stays dirty.
                Dim hMerk As Boolean = Geändert
                e.SuppressKeyPress = True
                Prompt = "## Datenbanken Allgemein"
                mld.ShowDialog()
                If mld.DialogResult <> DialogResult.None Then
                    mld.Close()
                End If
                If hMerk = False Then Geändert = False

            Case Keys.L Or Keys.Control Or Keys.Shift
                ' A failed program start is swallowed, and the key is not suppressed.
                Try : System.Diagnostics.Process.Start(LautstärkeProgramm) : Catch : End Try

            Case Keys.E Or Keys.Control
                e.SuppressKeyPress = True
                ZeigFeldErweiterung()

            Case Keys.H Or Keys.Control
                e.SuppressKeyPress = True
                HilfsTextZumAktuellenFeld()

            ' Plain Enter is swallowed, so no line break can be typed and the line-to-field split
            ' used by RDS_KeyUp stays intact.
            Case Keys.Enter
                e.SuppressKeyPress = True

            Case Keys.Right
                ' Right is blocked at the end of the text and directly before a vbLf, so the caret
                ' cannot step into the prefix of the next line; the end check also keeps Substring
                ' in range.
                If RDS.Text.Length = RDS.SelectionStart Then
                    e.SuppressKeyPress = True
                Else
                    If RDS.Text.Substring(RDS.SelectionStart, 1) = vbLf Then
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.PageUp Or Keys.Shift,
                 Keys.PageDown Or Keys.Shift,
                 Keys.Up Or Keys.Shift,
                 Keys.Down Or Keys.Shift,
                 Keys.PageUp Or Keys.Shift Or Keys.Control,
                 Keys.PageDown Or Keys.Shift Or Keys.Control,
                 Keys.End Or Keys.Shift Or Keys.Control,
                 Keys.Home Or Keys.Shift Or Keys.Control,
                 Keys.Left Or Keys.Shift Or Keys.Control
                ' Shift selections over lines or pages are blocked, so a selection stays inside
                ' one field.
                e.SuppressKeyPress = True

            Case Keys.Home Or Keys.Shift
                ShiftPress = True
                ' OffsetimDS counts the field characters before the caret, e.g. caret at column 27
                ' gives 7. RDS_SelectionChanged uses it as the selection length when Home lands
                ' the caret in the prefix.
                OffsetimDS = RDS.SelectionStart - RDS.GetFirstCharIndexOfCurrentLine() - 20

            Case Keys.Back
                TxtStatus.Text = ""
                TxtStatus.Visible = False
                ' At column 20 the caret is at the start of the field text, so Backspace would
                ' delete prefix characters and is suppressed.
                If RDS.SelectionStart - RDS.GetFirstCharIndexOfCurrentLine() = 20 Then
                    e.SuppressKeyPress = True
                End If

            Case Keys.Enter Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ' The word at the caret is captured before the action that follows uses it.
                HolFokuswort(RDS.Text, RDS.SelectionStart)
                EDKAuslösen()

            Case Keys.M Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                HolFokuswort(RDS.Text, RDS.SelectionStart)
                memo.ShowDialog()

            Case Keys.Apps, Keys.F10 Or Keys.Shift
                e.SuppressKeyPress = True
                cm.Show()

            Case Keys.Delete Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                DSEndgültigLöschen()

            Case Keys.Delete Or Keys.Shift
                e.SuppressKeyPress = True
                bs = 1
                ' These flags make the following ZeigDs call empty the fields from LöschAnfang to
                ' LöschEnde instead of loading the record again.
                MerkDirAktuellenFeldIndex = 0
                AlleFeldinhalteLöschen = True
                LöschAnfang = 0
                LöschEnde = CType(FMenge, Integer)
                LadeVonPlatte = False
                ZeigDs(R, 1)
                ' ZeigDs clears the dirty flag, so it is set afterwards to mark the emptied record
                ' as unsaved.
                Geändert = True
                Xk()

            Case Keys.Delete
                TxtStatus.Text = ""
                TxtStatus.Visible = False
                ' Delete in front of a vbLf would join two field lines, so it is suppressed; the
                ' length check keeps Substring in range at the end of the text.
                If RDS.Text.Length > RDS.SelectionStart Then
                    If RDS.Text.Substring(RDS.SelectionStart, 1) = vbLf Then
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.A Or Keys.Control
                e.SuppressKeyPress = True
                ' All fields are gathered into DsBlock and become the block content. The caret
                ' goes to column 20 of the first line, and KommeVonStrgA marks the menu as opened
                ' from Ctrl+A.
                AlleFeldersammeln()
                BlockInhalt = DsBlock
                RDS.SelectionLength = 0
                RDS.SelectionStart = 20
                KommeVonStrgA = True
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
                CmBlock.Show()
                CmBlock.Items(0).Select()

            Case Keys.B Or Keys.Control
                e.SuppressKeyPress = True
                DruckES = RechenErgebnis
                FügeTextEin()

            Case Keys.C Or Keys.Control
                ' A selection replaces the stored block, and without one the previous block is
                ' copied again. If the block is empty the key is not suppressed, so the default
                ' copy runs and Clipboard.SetText never gets an empty string.
                If RDS.SelectionLength > 0 Then
                    BlockInhalt = RDS.SelectedText
                End If
                If BlockInhalt <> "" Then
                    e.SuppressKeyPress = True
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                End If


            Case Keys.D Or Keys.Control
                e.SuppressKeyPress = True
                DruckES = Date.Now.ToShortDateString()
                FügeTextEin()

            Case Keys.D Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                FügeTextEin()

            Case Keys.I Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = LokalZeit
                FügeTextEin()

            Case Keys.I Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                DruckES = WeltZeit
                FügeTextEin()

            Case Keys.F Or Keys.Control
                e.SuppressKeyPress = True
                ' Ctrl+F resets EhrenRunde before searching, whereas F3 sets KommeVonF3 instead.
                EhrenRunde = False
                TextsucheVorwärts()
                If Geändert = False Then 'Damit die Einfügemarke nicht ans Ende gesetzt wird, wenn die Suche nicht erfolgreich war
                    RDS.SelectionStart += (TrefferFeldOffset - 1)
                End If

            Case Keys.L Or Keys.Control
                Wechseln()

            Case Keys.M Or Keys.Control
                e.SuppressKeyPress = True
                AlsMailVersenden()

            Case Keys.F5
                notizen.ShowDialog()

            Case Keys.Q Or Keys.Control
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then
                    Exit Sub
                End If
                Close()
                ' Disposing the default instance before ShowDialog makes quickies open as a fresh
                ' form.
                quickies.Dispose()
                quickies.ShowDialog()

            Case Keys.T Or Keys.Control
                Termin.ShowDialog()

            Case Keys.V Or Keys.Control
                Application.DoEvents()
                ' Pending messages are processed and the clipboard text is cleaned before
                ' FügeTextEin inserts it, replacing the native paste, which is suppressed.
                BereinigeTextInZWA()
                e.SuppressKeyPress = True
                FügeTextEin()

            Case Keys.W Or Keys.Control Or Keys.Shift
                Wissen.ShowDialog()

            Case Keys.Y Or Keys.Control
                e.SuppressKeyPress = True

                ' Ctrl+Y acts only while the status text starts with "DSN ".
                If TxtStatus.Text.ToString.StartsWith("DSN ") Then
                    ' If Spalte is the caret's 1-based column, V is column 20 of the line: line
                    ' start 100, caret 124 and Spalte 25 give 124 - 5 + 1 = 120.
                    Dim V As Integer = RDS.SelectionStart - (Spalte - 20) + 1
                    Dim W As Integer = RDS.Text.ToString.Substring(V).IndexOf(vbLf)
                    Refresh()
                    ' With no vbLf after V the field is on the last line, so it runs to the end of
                    ' the text.
                    If W = -1 Then
                        W = RDS.Text.Length - V
                    End If
                    ' W = 0 means the field is empty and nothing is removed. Otherwise the removed
                    ' text is kept in FokusZeileEs so that Ctrl+OemBackslash can insert it again.
                    If W > 0 Then
                        TxtStatus.Text = ""
                        FokusZeileEs = RDS.Text.Substring(V, W)
                        RDS.Text = RDS.Text.Remove(V, W)
                        RDS.SelectionStart = V
                        Xk()
                    End If
                End If

            Case Keys.Control Or Keys.OemBackslash
                DruckES = FokusZeileEs

                ' CrLf is removed before lone Lf, so the reinserted text cannot add new field
                ' lines.
                DruckES = DruckES.Replace(vbCrLf, "")
                DruckES = DruckES.Replace(vbLf, "")
                FügeTextEin()

            Case Keys.F1 Or Keys.Control
                BlockAnfangInDB()

            Case Keys.F2 Or Keys.Control
                e.SuppressKeyPress = True
                If BESoundI = 1 Then Form1.Snd("Blockende.wav")
                CmBlock.Show()
                CmBlock.Items(0).Select()

            Case Keys.End Or Keys.Shift

            Case Keys.Space
                ' A space near the start of the first-name field, Spalte below 22, opens the
                ' LSVVorname list in place of RDS instead of typing.
                If VornameFeldIstAktiv = True Then
                    If Spalte < 22 Then
                        e.SuppressKeyPress = True
                        RDS.Visible = False
                        CmdAbbruch.Visible = True
                        CmdOK.Visible = True
                        LSVVorname.Visible = True
                        LSVVorname.Focus()

                    Else

                    End If
                Else

                End If

            Case Keys.Escape, Keys.F4 Or Keys.Alt
                e.SuppressKeyPress = True
                SupressSound = True
                Sicherheit()
                If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then
                    Exit Sub
                End If
                ' With music playing, the first Escape only stops it and the form stays open; the
                ' next press closes it.
                If MusikLäuft = True Then
                    Form1.mp3Stop(FokusWort)
                    Form1.TimerWartenBeep.Enabled = False
                    MusikLäuft = False
                Else
                    Close()
                End If

            Case Keys.H Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)


            Case Keys.F1
                ' The table is built only when there are no unsaved changes, and the trimmed entry
                ' becomes SuchWort.
                If Geändert = False Then
                    SupressSound = True
                    EingabeES = "Tabellenaufbau   F1 "
                    WortEingabe.ShowDialog()

                    SuchWort = EingabeES.Trim()
                    TabelleZusammenstellen()

                End If

            Case Keys.F1 Or Keys.Shift
                FilterTabelle()

            Case Keys.F2
                tbs()

            Case Keys.F3
                e.SuppressKeyPress = True
                KommeVonF3 = True
                TextsucheVorwärts()
                If Geändert = False Then 'Damit die Einfügemarke nicht ans Ende gesetzt wird, wenn die Suche nicht erfolgreich war
                    RDS.SelectionStart += (TrefferFeldOffset - 1)
                End If

            Case Keys.F4
                FeldSprung = True
                F4Gedrückt = True
                StellDichInDieFeldNamen()

            Case Keys.P Or Keys.Control
                AusdruckenDB()

            Case Keys.P Or Keys.Control Or Keys.Shift
                DruckvorschauSub()

            Case Keys.F6
                F6()

            Case Keys.S Or Keys.Control
                e.SuppressKeyPress = True
                Korrektur()

            Case Keys.N Or Keys.Control
                NeuenDsAnlegen()


            Case Keys.F9
                e.SuppressKeyPress = True
                ChronZurück()


            Case Keys.F10
                e.SuppressKeyPress = True
                ChronVor()

            Case Keys.F11
                e.SuppressKeyPress = True
                f11()

            Case Keys.F12
                e.SuppressKeyPress = True
                F12()

            Case Keys.PageDown
                e.SuppressKeyPress = True
                If bSTotal > bs Then
                    Linie = 0
                    ' BsInsArray runs while bs still points at the page being left, before the
                    ' increment; on the last page xf is called instead.
                    BsInsArray()
                    bs += 1
                    ZeigSeite()
                Else
                    xf()
                End If

            Case Keys.PageDown Or Keys.Control
                e.SuppressKeyPress = True
                ' Jumps to the last page, and Linie = 99 together with the caret at the end of the
                ' text puts the user at the bottom.
                bs = CType(bSTotal, Integer)
                Linie = 99
                BsInsArray()
                ZeigSeite()
                RDS.SelectionStart = RDS.Text.Length

            Case Keys.PageUp
                e.SuppressKeyPress = True
                ' On page 1 PageUp does nothing.
                If bs > 1 Then
                    Linie = 0
                    BsInsArray()
                    bs -= 1
                    MerkDirAktuellenFeldIndex = 0
                    ZeigSeite()
                End If

            Case Keys.PageUp Or Keys.Control
                e.SuppressKeyPress = True
                Linie = 0
                BsInsArray()
                bs = 1
                MerkDirAktuellenFeldIndex = 0
                ZeigSeite()

            Case Keys.F Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                DruckES = SuchWort
                FügeTextEin()

            Case Keys.S Or Keys.Shift Or Keys.Control
                BehaltRFürTabelle()

            Case Keys.Z Or Keys.Shift Or Keys.Control
                ' Ctrl+Shift+Z builds a table from the records kept by Ctrl+Shift+S; with none
                ' kept it does nothing.
                If BehaltR.Count > 0 Then
                    MachDSTabelle = True
                    TabelleZusammenstellen()
                End If


            Case Keys.Right Or Keys.Alt
                e.SuppressKeyPress = True
                VVorwärts()

            Case Keys.Left Or Keys.Alt
                e.SuppressKeyPress = True
                VRückwärts()

        End Select

    End Sub

    Private Sub RDS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RDS.KeyPress
        TxtStatus.Text = ""
        TxtStatus.Visible = False
        ' V and W are found as in Ctrl+Y. If the field text runs past 10000 characters before the
        ' next vbLf, the typed character is replaced by ChrW(0); on the last line W is -1, so no
        ' limit applies.
        Dim V As Integer = RDS.SelectionStart - (Spalte - 20) + 1
        Dim W As Integer = RDS.Text.ToString.Substring(V).IndexOf(vbLf)
        If W > 10000 Then
            e.KeyChar = ChrW(0)
            Prompt = "Zeile zu breit"
        End If
    End Sub

    ''' <summary>
    ''' Shows page bs of the record. ZeigDs clears Geändert; the flag of the page left is kept, or
    ''' Ctrl+S saved nothing after a page change.
    ''' </summary>
    Private Sub ZeigSeite()
        Dim g As Boolean = Geändert
        ZeigDs(R, bs)
        Geändert = g
    End Sub

    Private Sub RDS_KeyUp(sender As Object, e As KeyEventArgs) Handles RDS.KeyUp
        ' This runs in KeyUp, so the caret is already on the new line when Felderwechsel runs.
        If e.KeyData = Keys.Up Or e.KeyData = Keys.Down Then
            Felderwechsel()
        End If

        ' Postal code lookup runs only in the place field, after a digit or a space. Backspace is
        ' not among these keys, so deleting digits never starts a search.
        If OrtsFeldAktiv = True Then
            Select Case e.KeyData
                Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9, Keys.Space
                    BsFelder = RDS.Text.Split(vbLf)
                    ' Length 25 means 20 prefix characters plus five typed characters, the last
                    ' one from the key just released.
                    If BsFelder(OrtsFeld).Length = 25 Then
                        e.SuppressKeyPress = True
                        PlzSuche(BsFelder(OrtsFeld).ToString.Substring(20, 5))
                        ' The PlzSuche result is split at Chr(7), and the first and last parts are
                        ' never shown. With more than three parts, parts 1 to Length-2 go into a
                        ' pick list: five parts list entries 1 to 3. Exactly three parts insert
                        ' part 1 directly, and fewer insert part 0.
                        Dim Z As Array = DruckES.Split(Chr(7))
                        LstOrtsWahl.Items.Clear()
                        If Z.Length > 3 Then
                            For index As Integer = 1 To Z.Length - 2
                                LstOrtsWahl.Items.Add(Z(index).ToString)
                            Next
                            RDS.Visible = False
                            LstOrtsWahl.SelectedIndex = 0
                            LstOrtsWahl.Visible = True
                            LstOrtsWahl.Focus()
                        Else
                            If Z.Length = 3 Then
                                DruckES = Z(1).ToString()
                            Else
                                DruckES = (Z(0).ToString())
                            End If
                            FügeTextEin()
                            ' The result " <unbekannt>" leads to xf, and any other inserted result
                            ' to Xk.
                            If DruckES = " <unbekannt>" Then
                                xf()
                            Else
                                Xk()
                            End If
                        End If
                    End If
            End Select

        End If

    End Sub

    Private Sub RDS_SelectionChanged(sender As Object, e As EventArgs) Handles RDS.SelectionChanged
        ' A caret landing inside the 20-character prefix, by click or arrow, is moved to column
        ' 20, e.g. from line start 200 plus 5 to 220. Lines shorter than 20 characters at the end
        ' of the text are left alone. The second SelectionChanged from the move sees column 20 and
        ' does nothing.
        If RDS.SelectionStart - RDS.GetFirstCharIndexOfCurrentLine() < 20 And RDS.TextLength >= RDS.GetFirstCharIndexOfCurrentLine() + 20 Then
            If ShiftPress = True Then
                RDS.SelectionLength = CType(OffsetimDS, Integer)
            End If
            RDS.SelectionStart = RDS.GetFirstCharIndexOfCurrentLine() + 20
            ShiftPress = False
        End If
    End Sub

    Private Sub RDS_TextChanged(sender As Object, e As EventArgs) Handles RDS.TextChanged
        ' Every change sets the flag, including text loaded by code. ZeigSeite and the Ctrl+Space
        ' branch save and restore the flag around such loads.
        Geändert = True
    End Sub

    Private Sub RPro_GotFocus(sender As Object, e As EventArgs) Handles RPro.GotFocus
        ' Focus on RPro hides the editor and starts Timer1Status.
        RDS.Visible = False
        Timer1Status.Enabled = True
    End Sub

End Class
