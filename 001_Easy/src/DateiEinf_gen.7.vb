Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extensions are padded with spaces on both sides and looked up as " " &amp; ext &amp; " ", so
    ''' ".jp" never matches ".jpg" and a file without extension ("  ") never matches.
    ''' </summary>
    Private Const BildEndungen As String = " .bmp .gif .jpeg .jpg .png .tif "
    Private Const AudioEndungen As String = " .m4a .mp2 .mp3 .wav .wma "
    ''' <summary>
    ''' The control to return to after the burner list closes; when it is Nothing, Tv is used.
    ''' </summary>
    Private BrennerVon As Control

    Private Sub DateiEinfügen_ShownNeueDatei(sender As Object, e As EventArgs) Handles Me.Shown
        ' Cleared so a file picked in an earlier use of the form is not returned again.
        EDatei = ""
        ' The new-file command is started by TimerWarte, after Shown has finished, rather than
        ' inside this handler.
        If NDBAnlegen Or NDMAnlegen Or NEditAnlegen Then TimerWarte.Enabled = True
    End Sub

    Private Sub TimerWarte_Tick(sender As Object, e As EventArgs) Handles TimerWarte.Tick
        ' One-shot: the timer and the request flags are cleared before the command, so it runs
        ' once per request.
        TimerWarte.Enabled = False
        NDBAnlegen = False
        NDMAnlegen = False
        NEditAnlegen = False
        LsvBefehl(NeueDatei)
    End Sub

    Private Sub DateiEinfügen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A running conversion keeps the window open; BgDosCancel stops it.
        e.Cancel = BgDos.IsBusy
        ' Runs even when closing is cancelled, so a pending new-file request is dropped.
        TimerWarte.Enabled = False
    End Sub

    Private Sub DateiEinfügen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The beep timer is stopped on every close, whatever path led here.
        Form1.TimerWartenBeep.Enabled = False
        ' Undoes the hiding of Form1 in Shown, except in picker mode where the caller stays on top.
        If Not (MMailZufügen Or SerienMailAktiv) Then Form1.Visible = True
    End Sub

#Region "Ordneransicht"

    Private Sub Tv_KeyDown(sender As Object, e As KeyEventArgs) Handles Tv.KeyDown
        Dim t As String = ""
        ' Keys are suppressed by default; only Case Else gives unhandled keys such as arrows back
        ' to the TreeView.
        e.SuppressKeyPress = True
        Select Case e.KeyData
            Case Keys.Enter
                ' Enter switches from the folder tree to the file list of the selected folder.
                AktPfad = OrdnerPfad() & "\"
                Tv.Visible = False
                Zeigdateien()
            Case Keys.Left, Keys.Back
                ZeigOrdnerVon(Pfad)
            Case Keys.Escape
                Close()
            Case Keys.F5
                notizen.ShowDialog()
            Case Keys.Apps, Keys.Shift Or Keys.F10
                cm.Show(Tv, 20, 20)
            Case Keys.Control Or Keys.N
                OrdnerNeuAnlegenSub()
            Case Keys.F2
                OrdnerUmbenennenSub()
            Case Keys.Control Or Keys.Shift Or Keys.Q
                MachQuickverbindungOrdner()
            Case Keys.Alt Or Keys.Enter : t = EigDialogC
            Case Keys.Control Or Keys.V : t = OrdnerEinfügen
            Case Keys.Space : t = "C Markieren und Kopieren   Leertaste"
            Case Keys.Control Or Keys.K : t = CopieAnfertigenC
            Case Keys.Delete : t = "Ordner löschen   Entf."
            Case Keys.Control Or Keys.Z : t = ZippenC
            Case Keys.Control Or Keys.Left : t = ÄOrdnerC
            Case Keys.Control Or Keys.Right : t = jOrdnerC
            Case Keys.F9 : t = Chronrück
            Case Keys.F10 : t = ChronVor
            Case Keys.Control Or Keys.X : t = "X Markierte Elemente ausschneiden   Strg+X"
            Case Keys.Control Or Keys.Shift Or Keys.A : t = MarkierungAufheben
            Case Else
                e.SuppressKeyPress = False
        End Select
        ' Menu-text commands run through cm_ItemClicked with a synthetic item.
        ' ToolStripItem.ToString returns its Text, so keys and the context menu share one
        ' dispatch.
        If t <> "" Then cm_ItemClicked(cm, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(t)))
    End Sub

    Private Sub Tv_KeyUp(sender As Object, e As KeyEventArgs) Handles Tv.KeyUp
        ' Shows the full path of the folder reached, after the TreeView has moved its selection.
        If Tv.Visible AndAlso Tv.SelectedNode IsNot Nothing Then TxtStatus.Text = Pfad & Tv.SelectedNode.Text.Trim
    End Sub

    ' Windows' TreeView selects the folder whose name begins with the letters typed; Mono's does not.
    ' This tree takes the search of the others (BaumSuche) from KeyDown, as Mono's SendKeys raises no KeyPress.
    Private Sub Tv_KeyDownBuchstabe(sender As Object, e As KeyEventArgs) Handles Tv.KeyDown
        ' Runs alongside Tv_KeyDown for the same key. Letters with Ctrl or Alt are left out, while
        ' Shift is allowed.
        Dim z = Zeichen(e.KeyCode)
        If (e.Modifiers And Not Keys.Shift) = Keys.None And z <> "" Then BaumSuche(Tv, z(0))
    End Sub

    ''' <summary>
    ''' Expanding a folder (Right or the mouse) shows its subfolders.
    ''' </summary>
    Private Sub Tv_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles Tv.AfterExpand
        ' Pfad moves down into the expanded folder. RichtigerOrdner "" means no folder is
        ' preselected.
        Pfad &= e.Node.Text.Trim & "\"
        RichtigerOrdner = ""
        ' BeginInvoke rebuilds the tree after the AfterExpand handler has returned rather than
        ' inside it.
        BeginInvoke(New MethodInvoker(Sub() ZeigAktuellenOrdner(Pfad)))
    End Sub

    Private Sub CmLW_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmLW.ItemClicked
        CmLW.Close()
        IgnorEnter = True
        Select Case e.ClickedItem.ToString
            Case LFormatC
                Try
                    ' The drive number is the letter's offset from "A": "C:\" gives 67 - 65 = 2.
                    SHFormatDrive(Handle.ToInt64, Asc(OrdnerPfad().ToUpper) - 65, SHFD_CAPACITY_DEFAULT, SHFD_FORMAT_QUICK)
                Catch
                    xf()
                End Try
            Case ZippenC
                LaufwerkZippen()
            Case Brennen
                BrennerVon = TVLW
                TVLW.Visible = False
                LstBrenner.Visible = True
                LstBrenner.Focus()
            Case Else
                ' Items that are not drive-specific share the dispatch of the folder menu.
                cm_ItemClicked(sender, e)
        End Select
    End Sub

#End Region

#Region "Brennen"

    Private Sub LstBrenner_Enter(sender As Object, e As EventArgs) Handles LstBrenner.Enter
        TxtStatus.Text = Brennen
    End Sub

    Private Sub LstBrenner_KeyDown(sender As Object, e As KeyEventArgs) Handles LstBrenner.KeyDown
        ' Only Enter and Escape are handled; other keys keep their normal effect in the list.
        If e.KeyData <> Keys.Enter And e.KeyData <> Keys.Escape Then Exit Sub
        e.SuppressKeyPress = True
        If e.KeyData = Keys.Enter And LstBrenner.SelectedIndex < 3 Then
            ' The first three entries choose the burn mode: index 0 gives audio with close, 1
            ' gives data, 2 gives data with close. Escape or a later entry just closes the list.
            Dim Art As String = Choose(LstBrenner.SelectedIndex + 1, "--burn-audio -close", "--burn-data", "--burn-data -close").ToString
            Try
                ' The trailing backslash is trimmed because a backslash before the closing quote
                ' would escape the quote in Windows argument parsing. WaitForExit blocks the
                ' window until burning ends.
                Process.Start(BKommando, Art & " -folder:""" & pppBrenner.TrimEnd("\"c) & """").WaitForExit()
                Prompt = "Der Brennvorgang ist beendet."
            Catch
                Prompt = ErrorToString()
            End Try
            mld.ShowDialog()
        End If
        LstBrenner.Visible = False
        ' Focus goes back to whichever view opened the burner list.
        Dim z As Control = If(BrennerVon, Tv)
        z.Visible = True
        z.Focus()
    End Sub

#End Region

#Region "Dateiliste"

    Private Sub Lsv_Enter(sender As Object, e As EventArgs) Handles Lsv.Enter
        BittePusten()
        If Lsv.SelectedIndices.Count = 0 And Lsv.Items.Count > 0 Then
            ' An out-of-range LBoxIndex is clamped to 0, so entering a non-empty list always
            ' leaves one row selected and focused.
            If LBoxIndex < 0 Or LBoxIndex >= Lsv.Items.Count Then LBoxIndex = 0
            Lsv.Items(LBoxIndex).Selected = True
            Lsv.Items(LBoxIndex).Focused = True
        End If
    End Sub

    Private Sub Lsv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Lsv.SelectedIndexChanged
        If Lsv.SelectedIndices.Count = 0 Then Exit Sub
        LBoxIndex = Lsv.SelectedIndices(0)
        ' Shows the 1-based position and the item count less OilI, followed by the folder.
        TxtStatus.Text = (LBoxIndex + 1).ToString & " von " & (Lsv.Items.Count - OilI).ToString & " Elemente  " & AktPfad
    End Sub

    Private Sub Lsv_KeyDown(sender As Object, e As KeyEventArgs) Handles Lsv.KeyDown
        Dim t As String = ""
        Select Case e.KeyData
            Case Keys.Enter : t = "Enter"
            Case Keys.Back : t = "Back"
            Case Keys.Escape : t = "Escape"
            Case Keys.F5 : t = "F5"
            Case Keys.Space : t = "C Markieren und Kopieren   Leertaste"
            Case Keys.Control Or Keys.A : t = "Alle Elemente kopieren   Strg+A"
            Case Keys.Control Or Keys.D : t = DateiGruppenC
            Case Keys.Control Or Keys.N : t = NeueDatei
            ' Two key codes lead to the same "open with" command.
            Case Keys.Control Or Keys.Oemtilde, Keys.Control Or Keys.Oem1 : t = "öffnen mit ...   Strg+Ö"
            Case Keys.Control Or Keys.Shift Or Keys.Q : t = "Quickstartverknüpfung erstellen   Strg+Umschalt+Q"
            Case Keys.Control Or Keys.S : t = DateiListeSpeichernC
            Case Keys.Control Or Keys.Shift Or Keys.S : t = "Speichern in meiner Cloud  Strg+Umschalt+S"
            Case Keys.Control Or Keys.K : t = CopieAnfertigenC
            Case Keys.F2 : t = Umbenennen
            Case Keys.Delete : t = "Element löschen   Entf."
            Case Keys.Alt Or Keys.K : t = KonvMarkEleC
            Case Keys.Alt Or Keys.Enter : t = EigDialogC
            Case Keys.Control Or Keys.V : t = "V Markierte Elemente einfügen   Strg+V"
            Case Keys.Control Or Keys.F1 : t = MarkAnfangC
            Case Keys.Control Or Keys.F2 : t = MarkEndeC
            Case Keys.Control Or Keys.X : t = "X Markierte Elemente ausschneiden   Strg+X"
            Case Keys.Control Or Keys.Shift Or Keys.A : t = MarkierungAufheben
            Case Keys.Control Or Keys.Z : t = ZippenC
            Case Keys.F6 : t = GehZuElement
            Case Keys.F9 : t = Chronrück
            Case Keys.F10 : t = ChronVor
            Case Keys.Control Or Keys.Left : t = ÄDatei
            Case Keys.Control Or Keys.Right : t = jDatei
            ' The menu opens at a fixed offset inside Lsv; its clicks return through
            ' cmLstBox_ItemClicked.
            Case Keys.Apps, Keys.Shift Or Keys.F10
                e.SuppressKeyPress = True
                cmLstBox.Show(Lsv, 20, 20)
                Exit Sub
            ' Other keys are not suppressed and keep their ListView behaviour.
            Case Else
                Exit Sub
        End Select
        e.SuppressKeyPress = True
        LsvBefehl(t)
    End Sub

    Private Sub cmLstBox_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmLstBox.ItemClicked
        cmLstBox.Close()
        ' IgnorEnter stays True only while the command runs.
        IgnorEnter = True
        LsvBefehl(e.ClickedItem.ToString)
        IgnorEnter = False
    End Sub

    Private Sub cmLstBox_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cmLstBox.PreviewKeyDown
        If e.KeyCode = Keys.Escape Then
            cmLstBox.Close()
            Lsv.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Toggles Delname in the file marking list. Leaving folder mode discards the folder marks
    ''' first. The sound plays only when a file is added and DateiMarkierungI is 1.
    ''' </summary>
    Private Sub DateiMarkieren()
        If Delname = "" Then Exit Sub
        If OrdnerSammeln Then
            Dateiliste.Clear()
            OrdnerSammeln = False
        End If
        Dateiensammeln = True
        If Dateiliste.Contains(Delname) Then
            Dateiliste.Remove(Delname)
        Else
            Dateiliste.Add(Delname)
            If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
        End If
        DateilisteAblegen()
    End Sub

    Private Sub ZeigUndPuste(ByVal Name As String)
        ' Puste gets the row prefix form (name, two spaces, BEL), so BittePusten can target the
        ' row after the list is rebuilt.
        Puste = Name & "  " & ChrW(7)
        Zeigdateien()
        BittePusten()
    End Sub

    ''' <summary>
    ''' Runs a command of the file list, named by its menu text (keys map onto the same texts).
    ''' </summary>
    Private Sub LsvBefehl(ByVal t As String)
        ' Delname, DateiOhnePfad and LstElement are refreshed from the current row before any
        ' command uses them.
        HolAktuellenDateinamenMitPfad()
        Dim i As Integer
        Select Case t
            Case "Enter"
                If Delname = "" Then
                    xf()
                ElseIf MMailZufügen Or SerienMailAktiv Then
                    ' Picker mode: the caller reads EDatei (and, for mail attachments, Dateiliste).
                    If Dateiliste.Count = 0 Then DateiMarkieren()
                    EDatei = Delname
                    Close()
                ElseIf BildEndungen.Contains(" " & IO.Path.GetExtension(Delname).ToLower & " ") Then
                    KopierDatei = Delname
                    DiaSchau = False
                    grafik.Close()
                    grafik.ShowDialog()
                ElseIf Delname.ToLower.EndsWith(".zip") Then
                    EntzippeArchiv()
                Else
                    Form1.ÖffneDatei(Delname)
                End If
            Case "Back"
                ZeigOrdnerVon(AktPfad)
            Case "Escape"
                EDatei = ""
                Close()
            Case "F5"
                notizen.ShowDialog()
            Case "C Markieren und Kopieren   Leertaste"
                DateiMarkieren()
            Case "Alle Elemente kopieren   Strg+A"
                AlleDateienMarkieren()
            Case DateiGruppenC
                ' Offers the extensions found in AktPfad; the chosen pattern becomes JokerES and
                ' the list is rebuilt with it.
                Dim p As String = DateigruppeWählen(FileIO.FileSystem.GetFiles(AktPfad))
                If p <> "" Then
                    JokerES = p
                    Zeigdateien()
                End If
            Case NeueDatei, NeueDBAnlegen, NeueDMAnlegen, NeuesMakroAnlegenC
                ' In a database folder a new database is described in Rtf instead; CmdOk and
                ' cmdAbbruch finish it, and LblInfo0 keeps the status text to restore.
                If JokerES = "*.daten" Then
                    LblInfo0 = TxtStatus.Text
                    Lsv.Visible = False
                    Rtf.Text = DbNeueDBInfo
                    Rtf.Visible = True
                    CmdOk.Visible = True
                    cmdAbbruch.Visible = True
                    Rtf.SelectAll()
                    Rtf.Focus()
                    Exit Sub
                End If
                If JokerES = "makro*.txt" Then
                    Achtgedrückt = True
                    makros.Show()
                    Exit Sub
                End If
                Dim Endung As String = If(JokerES = "*.esd", ".esd", ".txt")
                EingabeES = If(Endung = ".esd", " Name der neuen DM? ", "   Neuer Dateiname? ")
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                If EingabeES = "" Or WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
                ' And binds before Or. A name without extension gets Endung ("notiz" becomes
                ' "notiz.txt"), and for DMs ".esd" is added unless already there ("a.txt" becomes
                ' "a.txt.esd"). "liste.csv" stays as it is in a text folder.
                If IO.Path.GetExtension(EingabeES) = "" Or Endung = ".esd" And Not EingabeES.ToLower.EndsWith(Endung) Then EingabeES &= Endung
                If IO.File.Exists(AktPfad & EingabeES) Then
                    Prompt = EingabeES & "  Datei existiert schon!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' A new DM starts with the single character Chr(6); other new files start empty.
                If Endung = ".esd" Then NeuenStringInDmSpeichern(AktPfad & EingabeES, Chr(6)) Else IO.File.WriteAllText(AktPfad & EingabeES, "")
                Form1.ÖffneDatei(AktPfad & EingabeES)
            Case QuellcodeC
                HtmlAusQuickstartOhneDoppelklick = True
                Form1.ÖffneDatei(Delname)
            Case "öffnen mit ...   Strg+Ö"
                ÖffneDieDatei = Delname
                öffnen.Close()
                öffnen.ShowDialog()
            Case "Quickstartverknüpfung erstellen   Strg+Umschalt+Q"
                EingabeES = Delname
                QDialog.Close()
                QDialog.ShowDialog()
            Case DateiAsc2Win
                DateiVonAsciiNachWindows(Delname)
                Xk()
            Case DiaSchauC
                ' Here GDateienMax is the last used index, so -1 means no pictures. The audio case
                ' below counts instead.
                GDateienMax = -1
                For i = 0 To Lsv.Items.Count - 1
                    If BildEndungen.Contains(" " & IO.Path.GetExtension(LsvName(i)).ToLower & " ") Then
                        GDateienMax += 1
                        GDateien(GDateienMax) = AktPfad & LsvName(i)
                    End If
                Next
                If GDateienMax < 0 Then
                    xf()
                    Exit Sub
                End If
                ' The slide show starts at the first picture in the list. GDateienMax is reset to
                ' 0 once the dialog closes.
                KopierDatei = GDateien(0)
                DiaSchau = True
                grafik.Close()
                grafik.ShowDialog()
                DiaSchau = False : GDateienMax = 0
            Case DateiListeSpeichernC
                DateiListeSpeichern()
            Case OCRC
                Form1.ÖffneDatei(Delname)
            Case "Speichern in meiner Cloud  Strg+Umschalt+S"
                If Dateiliste.Count = 0 Then DateiMarkieren()
                McAbInMeineCloud()
            Case CopieAnfertigenC
                If Delname = "" Then Exit Sub
                Dim Ziel As String = KopieVon & DateiOhnePfad
                ' KopieVon is prefixed until the name is free: "a.txt", then KopieVon & "a.txt",
                ' then KopieVon & KopieVon & "a.txt".
                While IO.File.Exists(AktPfad & Ziel)
                    Ziel = KopieVon & Ziel
                End While
                FileCopy(Delname, AktPfad & Ziel)
                ZeigUndPuste(Ziel)
            Case Umbenennen
                UmbenennenEinerDatei()
            Case "Element löschen   Entf."
                ' Only existing file marks are deleted as a group; folder marks, or no marks, fall
                ' back to the current file alone.
                If Dateiliste.Count = 0 Or OrdnerSammeln Then
                    If Delname = "" Then Exit Sub
                    Dateiliste.Clear()
                    Dateiliste.Add(Delname)
                    OrdnerSammeln = False
                End If
                Prompt = Dateiliste.Count.ToString & " Element(e) löschen?" & vbCrLf & Dateiliste(0)
                JaNein.DialogResult = DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult = DialogResult.Yes Then
                    ' The row index is kept so that the row now at that position, the next file,
                    ' is selected after the list is rebuilt.
                    i = LBoxIndex
                    ' The delete runs through kopieren with LöschOderMoveDatei and Ausgeschnitten
                    ' set; both are cleared again afterwards.
                    LöschOderMoveDatei = True
                    Ausgeschnitten = True
                    KopierenOk()
                    LöschOderMoveDatei = False
                    Ausgeschnitten = False
                    Zeigdateien()
                    If i < Lsv.Items.Count Then Puste = Lsv.Items(i).Text : BittePusten()
                End If
                Dateiliste.Clear()
            Case KonvMarkEleC
                If Dateiliste.Count = 0 Then DateiMarkieren()
                ' Shown after the key's WM_SYSCHAR: Mono's ProcessMenuKey fails on a menu opened while Alt+K is pending.
                BeginInvoke(New MethodInvoker(Sub() CmKonv.Show(Lsv, 20, 20)))
            Case MP3VerbindenC
                If Dateiliste.Count = 0 Then
                    Prompt = "Dateien mit Leertaste markieren, dann verbinden!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                EingabeES = "   Neuer Dateiname? verbunden.mp3"
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                If EingabeES = "" Or WortEingabe.DialogResult = DialogResult.Cancel Then Exit Sub
                ' The marked files are joined byte for byte in marking order. FileMode.Create
                ' overwrites an existing target, and no extension is added to the typed name.
                Using z As New IO.FileStream(AktPfad & EingabeES, IO.FileMode.Create)
                    For Each d As String In Dateiliste
                        Dim b As Byte() = IO.File.ReadAllBytes(d)
                        z.Write(b, 0, b.Length)
                    Next
                End Using
                Dateiliste.Clear()
                ZeigUndPuste(EingabeES)
            Case PdfErzeugen
                Dim k As String = ""
                ' The extension picks the conversion menu text, which is then run as if clicked in
                ' CmKonv; other extensions are refused.
                Select Case IO.Path.GetExtension(Delname).ToLower
                    Case ".bmp" : k = BmpNachPdf
                    Case ".jpg" : k = JpgNachPdfC
                    Case ".png" : k = PngNachPdfC
                    Case ".tif" : k = TifNachPdf
                    Case ".txt" : k = TxtNachPdfC
                    Case Else
                        xf()
                        Exit Sub
                End Select
                If Dateiliste.Count = 0 Then Dateiliste.Add(Delname)
                CmKonv_ItemClicked(CmKonv, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(k)))
            Case HpUpload
                If FtpZugang = "" Then
                    xf()
                    Exit Sub
                End If
                If Dateiliste.Count = 0 Then Dateiliste.Add(Delname)
                EingabeES = FtpZugang
                ' kopieren receives the homepage FTP address in EingabeES, always ending in "/".
                If Not EingabeES.EndsWith("/") Then EingabeES &= "/"
                OrdnerSammeln = False
                BitteHochladen = True
                If KopierenOk() Then Xk()
                BitteHochladen = False
                Dateiliste.Clear()
            Case Brennen
                BrennerVon = Lsv
                Lsv.Visible = False
                LstBrenner.Visible = True
                LstBrenner.Focus()
            Case EigDialogC
                If Delname = "" Then Exit Sub
                Prompt = Delname
                EingabeES = ""
                EigDialog.Close()
                EigDialog.ShowDialog()
            Case "V Markierte Elemente einfügen   Strg+V"
                EinfügenNach(AktPfad)
                Zeigdateien()
            Case MarkAnfangC
                ' LstIndex0 holds the block start until MarkEnde builds the block from it; -1
                ' means none.
                LstIndex0 = LBoxIndex
                Xk()
            Case MarkEndeC
                BlockmarkierungVonDateien()
            Case "X Markierte Elemente ausschneiden   Strg+X"
                AusSchneidenUmschalter()
            Case MarkierungAufheben
                LöscheMarkierung()
            Case AudioWiedergabeC
                GDateienMax = 0
                ' Collects audio files from the current row to the end. Here GDateienMax ends as a
                ' count, so 0 means none.
                For i = Math.Max(LBoxIndex, 0) To Lsv.Items.Count - 1
                    If AudioEndungen.Contains(" " & IO.Path.GetExtension(LsvName(i)).ToLower & " ") Then
                        GDateien(GDateienMax) = AktPfad & LsvName(i)
                        GDateienMax += 1
                    End If
                Next
                If GDateienMax = 0 Then
                    xf()
                    Exit Sub
                End If
                VideoDatei = GDateien(0)
                WarteAufsEnde = True
                HörbuchIstAktiv = True
                ' This window closes before the player opens; video is shown modeless.
                Close()
                video.Close()
                video.Show()
            Case ZippenC
                DateienZippen()
            Case GehZuElement
                EingabeES = "     Elementnummer? "
                WortEingabe.ShowDialog()
                ' The number is 1-based; non-numeric input gives 0 and is refused. "3" selects row
                ' index 2.
                i = CInt(Val(EingabeES.Trim))
                If i >= 1 And i <= Lsv.Items.Count Then
                    Puste = Lsv.Items(i - 1).Text
                    BittePusten()
                Else
                    xf()
                End If
            Case Chronrück
                ChronoRückwärts()
            Case ChronVor
                ChronoVorwärts()
            Case ÄDatei
                ' The oldest and newest entries of CListe are its first and last.
                If CListe.Count > 0 Then GeheAufDatei(CListe(0))
            Case jDatei
                If CListe.Count > 0 Then GeheAufDatei(CListe(CListe.Count - 1))
        End Select
    End Sub

    ''' <summary>
    ''' Offers "*.*" and the extensions of the given names in ListeZeigen; returns the chosen
    ''' pattern or "".
    ''' </summary>
    Private Function DateigruppeWählen(ByVal Namen As IEnumerable(Of String)) As String
        ' Builds one pattern per line: "*.*" first, then each extension in lowercase, once, in the
        ' order first seen. For a.TXT, b.txt and c.pdf this gives "*.*", "*.txt", "*.pdf"; names
        ' without extension add nothing.
        Dim s As String = "*.*" & vbNewLine
        For Each n As String In Namen
            Dim x As String = "*" & IO.Path.GetExtension(n).ToLower & vbNewLine
            If IO.Path.GetExtension(n) <> "" AndAlso Not s.Contains(x) Then s &= x
        Next
        ÜberallString = s
        ListeZeigen.Close()
        ListeZeigen.ShowDialog()
        ' The chosen line comes back in Prompt, and only when the dialog ends with OK.
        If ListeZeigen.DialogResult = DialogResult.OK Then Return Prompt
        Return ""
    End Function

    ''' <summary>
    ''' Ctrl+S and Escape in the info text act as its OK and Cancel buttons.
    ''' </summary>
    Private Sub Rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles Rtf.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.S
                e.SuppressKeyPress = True
                CmdOk.PerformClick()
            Case Keys.Escape
                e.SuppressKeyPress = True
                cmdAbbruch.PerformClick()
        End Select
    End Sub

#End Region

#Region "Meine Cloud"

    Private Sub LsvMc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvMc.SelectedIndexChanged
        ' LsvMcIndex keeps the last selection even when the selection is briefly empty.
        If LsvMc.SelectedIndices.Count > 0 Then LsvMcIndex = LsvMc.SelectedIndices(0)
    End Sub

    Private Sub LsvMc_KeyDown(sender As Object, e As KeyEventArgs) Handles LsvMc.KeyDown
        Dim t As String = ""
        Select Case e.KeyData
            Case Keys.Control Or Keys.D : t = DateiGruppenC
            Case Keys.Control Or Keys.E : t = McLink
            Case Keys.Control Or Keys.H : t = McHerunterladenC
            Case Keys.Delete : t = McLöschenC
            ' Escape, Back and Left all leave the cloud list.
            Case Keys.Escape, Keys.Back, Keys.Left : t = "Abbrechen"
            Case Keys.Apps, Keys.Shift Or Keys.F10
                e.SuppressKeyPress = True
                cmMc.Show(LsvMc, 20, 20)
                Exit Sub
            Case Else
                Exit Sub
        End Select
        e.SuppressKeyPress = True
        McBefehl(t)
    End Sub

    Private Sub cmMc_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmMc.ItemClicked
        cmMc.Close()
        McBefehl(e.ClickedItem.ToString)
    End Sub

    Private Sub McBefehl(ByVal t As String)
        Dim n As String = ""
        ' The file name is the first token of the selected row. The McIstLeer placeholder gives no
        ' name, and only "Abbrechen" runs without one.
        If LsvMcIndex < LsvMc.Items.Count AndAlso LsvMc.Items(LsvMcIndex).Text <> McIstLeer Then n = LsvMc.Items(LsvMcIndex).Text.Split(" "c)(0)
        If n = "" And t <> "Abbrechen" Then
            xf()
            Exit Sub
        End If
        Select Case t
            Case "Abbrechen"
                VonMcZurückInLaufwerke()
            Case DateiGruppenC
                Dim p As String = DateigruppeWählen(From i As ListViewItem In LsvMc.Items Select i.Text.Split(" "c)(0))
                If p = "" Then Exit Sub
                ' Rows are removed back to front, so RemoveAt never shifts rows not yet checked.
                ' The pattern is lowercase, so names are lowercased for Like. Only the list on
                ' screen is filtered; nothing is uploaded.
                For i = LsvMc.Items.Count - 1 To 0 Step -1
                    If Not LsvMc.Items(i).Text.Split(" "c)(0).ToLower Like p Then LsvMc.Items.RemoveAt(i)
                Next
                If LsvMc.Items.Count = 0 Then LsvMc.Items.Add(McIstLeer)
                LsvMcIndex = 0
                LsvMc.Items(0).Selected = True
                LsvMc.Focus()
            Case McLink
                ' The public link is CloudOrdnerAufHP & McOrdner & the file name.
                Clipboard.SetText(CloudOrdnerAufHP & McOrdner & n)
                Xk()
            Case McHerunterladenC
                ' kopieren receives the single cloud file name in Dateiliste and the cloud folder
                ' URL in EingabeES; the file ends up in ppDownloads.
                Dateiliste.Clear()
                Dateiliste.Add(n)
                EingabeES = McFtp & McOrdner
                OrdnerSammeln = False
                Ausgeschnitten = False
                LöschOderMoveDatei = False
                BitteRunterladen = True
                Dim ok As Boolean = KopierenOk()
                BitteRunterladen = False
                Dateiliste.Clear()
                If Not ok Then Exit Sub
                Prompt = "Die Datei findest Du unter:" & vbCrLf & ppDownloads & n
                mld.ShowDialog()
            Case McLöschenC
                Prompt = n & " in Deiner Cloud löschen?"
                JaNein.DialogResult = DialogResult.None
                JaNein.ShowDialog()
                If JaNein.DialogResult <> DialogResult.Yes Then Exit Sub
                ' The FTP delete result is not checked; the row is removed either way.
                McFtpBefehl(McFtp & McOrdner & n, Net.WebRequestMethods.Ftp.DeleteFile)
                LsvMc.Items.RemoveAt(LsvMcIndex)
                Dim Zeilen As String = ""
                For Each i As ListViewItem In LsvMc.Items
                    Zeilen &= i.Text & vbNewLine
                Next
                ' mcdir.txt and the HTML page are rebuilt from the remaining rows. The placeholder
                ' is added only after the upload, so it never reaches mcdir.txt.
                McListeHochladen(Zeilen)
                If LsvMc.Items.Count = 0 Then LsvMc.Items.Add(McIstLeer)
                ' Keeps the selection in range: deleting the last of three rows at index 2 gives
                ' Min(2, 1) = 1.
                LsvMcIndex = Math.Min(LsvMcIndex, LsvMc.Items.Count - 1)
                LsvMc.Items(LsvMcIndex).Selected = True
                LsvMc.Focus()
        End Select
    End Sub

#End Region

End Class
