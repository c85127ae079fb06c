' Hosts a notes editor in a rich text box: the notes file is loaded when the form opens, can be
' synchronised with a cloud copy over FTP, and is written back and uploaded when the form closes
' with OK. Synchronisation compares a locally stored upload stamp with the one on the server, then
' either downloads the newer cloud notes or marks the local notes for upload. Most editing
' behaviour sits in rtf_KeyDown, which dispatches shortcuts, wraps long lines, strips trailing
' spaces on Enter and, on Space, applies auto-text replacement, line breaking and syllable
' hyphenation. Two context menus, Cm for the whole text and CmBlock for a range marked with
' Ctrl+F1 and Ctrl+F2, send their clicks to the same helpers as the shortcuts. Much data passes
' through shared variables declared outside the class, such as Prompt, FokusWort, DruckES and
' BlockInhalt: a helper fills them and the caller reads them right afterwards, so the order of
' calls matters.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class notizen
    ''' <summary>
    ''' Written as the whole content of the notes file when notizen_Load finds no file yet.
    ''' </summary>
    Const NotizHeader = "Hier kannst Du alle Notizen vermerken." & vbNewLine &
                        "Mit ESCAPE verlässt Du das Notizenfenster und die aktuellen Notizen werden gespeichert!"

    Dim client As New WebClient
    ''' <summary>
    ''' Set by rtf_TextChanged; on Escape or Alt+F4 it decides whether the sna dialog is shown
    ''' before closing.
    ''' </summary>
    Dim Geändert As Boolean
    ''' <summary>
    ''' Makes the next SuchLauf reuse SuchWort without opening the input dialog; SuchLauf clears it
    ''' after every run.
    ''' </summary>
    Dim KommeVonF3 As Boolean
    ''' <summary>
    ''' Caret offsets of the marked block; BlockendeMarkieren swaps them so that Anfang is never
    ''' greater than Ende, and cut and delete remove Ende minus Anfang characters.
    ''' </summary>
    Dim NotizBlockAnfang As Integer = 0
    Dim NotizBlockEnde As Integer = 0
    ''' <summary>
    ''' Separate from Geändert because it drives the cloud upload on close; besides rtf_TextChanged,
    ''' notizen_Load also sets it when the cloud stamp is missing or older than the local one.
    ''' </summary>
    Dim NotizWurdeGeändert As Boolean

    ''' <summary>
    ''' DruckAbschnitt receives the caret offset and works on DruckES, which holds the full text at
    ''' that point; the result then goes to Gießkanne with MailenAusFE raised and "@" as the address
    ''' argument.
    ''' </summary>
    Private Sub AlsMailVersenden()
        DruckES = rtf.Text
        DruckAbschnitt(rtf.SelectionStart)
        MailAdresseAusDS = "@"
        MailenAusFE = True
        Gießkanne(MailAdresseAusDS)
    End Sub

    ''' <summary>
    ''' Prepares DruckES the same way as the mail path, then hands it to the SpeicherInEinerDM
    ''' dialog through TextStringFürDm, which must be set before ShowDialog.
    ''' </summary>
    Private Sub ArchiviereInBeliebigerDm()
        DruckES = rtf.Text
        DruckAbschnitt(rtf.SelectionStart)
        TextStringFürDm = DruckES
        SpeicherInEinerDM.ShowDialog()
    End Sub

    ''' <summary>
    ''' Records only the start offset; the selection itself is made later by BlockendeMarkieren.
    ''' </summary>
    Private Sub BlockAnfangMarkieren()
        NotizBlockAnfang = rtf.SelectionStart
        If BASoundI = 1 Then
            Form1.Snd("blockanfang.wav")
        End If

    End Sub

    ''' <summary>
    ''' Ends the block at the caret, whichever side of the start it lies on. Example: start 50 and
    ''' caret 20 are swapped, so 30 characters from offset 20 are selected and copied into
    ''' BlockInhalt.
    ''' </summary>
    Private Sub BlockendeMarkieren()
        Dim t As Integer
        NotizBlockEnde = rtf.SelectionStart
        If NotizBlockAnfang > NotizBlockEnde Then
            t = NotizBlockAnfang
            NotizBlockAnfang = NotizBlockEnde
            NotizBlockEnde = t
        End If
        rtf.SelectionStart = NotizBlockAnfang
        rtf.SelectionLength = NotizBlockEnde - NotizBlockAnfang
        BlockInhalt = rtf.SelectedText
        If BlockInhalt = "" Then
            Prompt = "Kein Block markiert." & vbNewLine &
                "Der Blockanfang und das Blockende sind identisch!"
            mld.ShowDialog()
        Else : If BlockInhalt.ToLower.StartsWith("http") Then
                BlockInhalt = BlockInhalt.Replace(vbLf, "")
                BlockInhalt = BlockInhalt.Replace(vbCr, "")
            End If

            If BESoundI = 1 Then
                Form1.Snd("Blockende.wav")
            End If
            ' CmBlock then offers copy, print, save, cut and delete on BlockInhalt.
            CmBlock.Show()
        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the item's display text, so each Case string must match the text added in
    ''' notizen_Load character for character, including leading and trailing spaces.
    ''' </summary>
    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        Dim sr As String = e.ClickedItem.ToString()
        Select Case sr
            Case "Mail schreiben   Strg+M"
                AlsMailVersenden()
            Case ". Speichere Text in beliebiger Dokumentmappe   Strg+Punkt"
                ArchiviereInBeliebigerDm()

            Case "öffnen mit ...   Strg+Ö"
                ' HolFokuswort leaves the word at the caret in FokusWort; a non-empty selection
                ' replaces it as the name passed to the öffnen dialog.
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                ÖffneDieDatei = FokusWort
                If rtf.SelectionLength > 0 Then
                    ÖffneDieDatei = rtf.SelectedText
                End If
                öffnen.ShowDialog()
            Case "Textbaustein Direktaufruf   Umschalt+F2"
                FügeTbsDirektEin()
            Case "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
                GoogleSuche()
            Case " Prüfung auf guten Schreibstil   Strg+Umschalt+G"
                GuterStilAnalyse(rtf.Text)
            Case "Nächsten Abschnitt anspringen   F4"
                ZumNächstenAbschnitt()
            Case "Vorherigen Abschnitt anspringen   Umschalt+F4"
                ZumVorherigenAbschnitt()
            Case "Suche nach       Strg+F "
                ZeilenAnfangssucheIstAktiv = False
                SuchLauf()
            Case "Zeilenanfänge durchsuchen"
                ZeilenAnfangssucheIstAktiv = True
                SuchLauf()
            Case "Weitersuchen      F3"
                KommeVonF3 = True
                SuchLauf()
            ' Setting DialogResult to OK before closing is what makes notizen_FormClosing write
            ' the file.
            Case "Speichern   Strg+S"
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Case "Drucken   Strg+P"
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case "Textbausteine   F2"
                Tbs()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Cut and delete remove from the current SelectionStart, which BlockendeMarkieren left at
    ''' NotizBlockAnfang, a count of Ende minus Anfang. Example: block 20 to 50 removes 30
    ''' characters starting at 20.
    ''' </summary>
    Private Sub CmBlock_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBlock.ItemClicked
        CmBlock.Close()
        Dim sr As String = e.ClickedItem.ToString()
        Select Case sr
            Case "C Kopieren"
                Clipboard.SetText(BlockInhalt)
                rtf.SelectionLength = 0
            Case "Speichere Block"
                ' SichernUnter and SuffixundOrdnerDran run in this order and leave the target path
                ' in TxtName.
                texte.SichernUnter()
                SuffixundOrdnerDran()
                ' 6 equals MsgBoxResult.Yes, so a file that does not exist yet is written without
                ' a question; only an existing file triggers the Yes/No prompt.
                Dim Frage As Integer = 6
                If File.Exists(TxtName) = True Then
                    Frage = MsgBox(TxtName & " Datei existiert schon!Überschreiben?", MsgBoxStyle.YesNo, "Abfrage")

                End If
                If Frage = 6 Then

                    ' For an .rtf target the box briefly holds only the block so SaveFile writes
                    ' just that range, and the full text is then put back.
                    If TxtName.ToLower.EndsWith(".rtf") Then
                        Dim tex As String
                        tex = rtf.Text
                        rtf.Text = BlockInhalt
                        rtf.SaveFile(TxtName)
                        rtf.Text = tex
                    Else
                        ' Dropping every CR first and then turning each LF into CRLF gives uniform
                        ' CRLF endings whether the block had LF or CRLF; the text is written in
                        ' Windows code page 1252.
                        BlockInhalt = BlockInhalt.Replace(vbCr, "")
                        BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
                        My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, Encoding.GetEncoding(1252))
                    End If

                    Xk()
                    rtf.SelectionLength() = 0
                End If
            Case "X Ausschneiden"
                Clipboard.SetText(BlockInhalt)
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(t, NotizBlockEnde - NotizBlockAnfang)
                rtf.SelectionStart = t
            Case "Y Löschen   Entf."
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(t, NotizBlockEnde - NotizBlockAnfang)
                rtf.SelectionStart = t
            Case "Drucken   Strg+P"
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Lets Delete and Ctrl+P act while the block menu is open, with the same effect as the menu
    ''' entries for deleting and printing.
    ''' </summary>
    Private Sub CmBlock_KeyDown(sender As Object, e As KeyEventArgs) Handles CmBlock.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                e.SuppressKeyPress = True
                CmBlock.Close()
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(t, NotizBlockEnde - NotizBlockAnfang)
                rtf.SelectionStart = t
            Case Keys.Control Or Keys.P
                CmBlock.Close()
                e.SuppressKeyPress = True
                DruckES = BlockInhalt
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Return pressed inside the menu raises the shared IgnorEnter flag.
    ''' </summary>
    Private Sub Cm_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Cm.PreviewKeyDown
        Select Case e.KeyData

            Case Keys.Return
                IgnorEnter = True
            Case Else
        End Select

    End Sub


    ''' <summary>
    ''' Replaces the word just before the caret with a text module. Example: caret at 15 after the
    ''' word "mfg" moves akt back to 12; three characters are removed there, Prompt from
    ''' HoleTBSAusDatei is inserted, and the caret ends after it.
    ''' </summary>
    Private Sub FügeTbsDirektEin()
        Dim akt As Integer
        akt = rtf.SelectionStart
        HolFokuswort(rtf.Text, akt)
        If FokusWort <> "" Then
            akt -= FokusWort.Length
            HoleTBSAusDatei()
            ' HoleTBSAusDatei reports its result in Prompt; an empty Prompt, like an empty focus
            ' word, falls through to xf.
            If Prompt <> "" Then

                rtf.Text = rtf.Text.Remove(akt, FokusWort.Length)
                rtf.Text = rtf.Text.Insert(akt, Prompt)
                rtf.SelectionStart = akt + Prompt.Length
                Xk()
                Exit Sub
            End If
        End If
        xf()
    End Sub

    ''' <summary>
    ''' A selection wins over the focus word, and the term is appended unchanged to SuchMaschinenHP
    ''' after "search?q=" before being handed to Gießkanne.
    ''' </summary>
    Private Sub GoogleSuche()
        HolFokuswort(rtf.Text, rtf.SelectionStart)
        If rtf.SelectionLength > 0 Then FokusWort = rtf.SelectedText
        FokusWort = SuchMaschinenHP & "search?q=" & FokusWort
        Gießkanne(FokusWort)
    End Sub

    ''' <summary>
    ''' Restores the speech and hyphenation settings that notizen_Shown changed, whatever the close
    ''' result; only an OK result saves the notes.
    ''' </summary>
    Private Sub notizen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RskAktiv = MerkeDirAktuelleRsPWert
        If SilbTrennI0 = 1 Then
            SilbTrennI = 1
        End If
        If DialogResult = Windows.Forms.DialogResult.OK Then
            My.Computer.FileSystem.WriteAllText(NotizenDatei, rtf.Text, False)
            ' The caret offset is stored with SaveSetting so notizen_Shown can put the caret back
            ' there next time.
            SaveSetting("AmVvx.exe", "ssl", "notiz", rtf.SelectionStart.ToString)
            If NotizWurdeGeändert Then
                ' The HTML copy is built only when the cloud option is on and pW is set; the
                ' upload below runs whenever the file ndfu.html exists.
                If NotizenOnlineI = 1 And pW <> "" Then
                    NotizWurdeGeändert = False
                    Const htmlh As String = "<html>" & vbNewLine & "<Body>" & vbNewLine &
                        "<h1>Meine Easys-Notizen</h1>" & vbNewLine &
                        "<p>" & vbNewLine
                    Dim htmlText As String = htmlh
                    Dim y As String = rtf.Text.Trim
                    ' Each LF-separated line becomes one HTML line followed by "<br> ", and a line
                    ' starting with "##" becomes an h1 without those two characters. Example: "##
                    ' Einkauf" followed by "Brot" gives "<h1> Einkauf</h1><br> Brot<br> ".
                    Dim x As Array = y.Split(vbLf)
                    For i As Integer = 0 To x.Length - 1
                        If x(i).ToString().StartsWith("##") Then
                            htmlText &= "<h1>" & x(i).ToString.Substring(2) & "</h1>"
                        Else
                            htmlText &= x(i).ToString
                        End If

                        htmlText &= "<br> "
                    Next
                    htmlText &= "</p>" & vbNewLine & "</Body>" & vbNewLine & "</html>"
                    File.WriteAllText(Ppp & "ndfu.html", htmlText, System.Text.Encoding.UTF8)
                End If
                Try
                    If File.Exists(Ppp & "ndfu.html") Then
                        ' Uploads run in this order: the HTML page, then a new stamp (the current
                        ' time as an OLE Automation date string) saved to notizen.upl and
                        ' uploaded, then the text file. notizen_Load compares that stamp on the
                        ' next start.
                        My.Computer.Network.UploadFile(Ppp & "ndfu.html", "ftp://notes@cloud.example/" & pW & "n.html", "FTP_USER", "FTP_PASSWORD")
                        Kill(Ppp & "ndfu.html")
                        Prompt = Date.Now.ToOADate.ToString
                        File.WriteAllText(PpVerschiedenes & "notizen.upl", Prompt)
                        My.Computer.Network.UploadFile(PpVerschiedenes & "notizen.upl", "ftp://notes@cloud.example/" & pW & "n.upl", "FTP_USER", "FTP_PASSWORD")
                        My.Computer.Network.UploadFile(PpVerschiedenes & "notizen.txt", "ftp://notes@cloud.example/" & pW & "n.pc", "FTP_USER", "FTP_PASSWORD")
                    End If

                Catch

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ensures the notes file exists, optionally syncs it with the cloud copy, loads it into the
    ''' box and fills both context menus.
    ''' </summary>
    Private Sub notizen_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not File.Exists(NotizenDatei) Then
            File.WriteAllText(NotizenDatei, NotizHeader)
        End If
        Dim mt As String = ""
        Dim nt As String = ""
        Dim ll As String = ""

        Dim rz As String = Ppp & "notizen.dwl"

        If NotizenOnlineI = 1 Then
            If File.Exists(rz) Then
                ' The downloaded stamp goes to notizen.dwl, so a leftover file from an earlier run
                ' is removed first; otherwise mt could come from an old download.
                Kill(rz)
            End If

            If My.Computer.Network.IsAvailable = False Then
                Prompt = "Aktuell besteht keine Internetverbindung!" & vbNewLine &
                    "Daher ist die neue Einrichtung und / oder Synchronisation" & vbNewLine &
                    "zur Zeit nicht möglich! Versuche es zu einem späteren zeitpunkt erneut," & vbNewLine &
                    "wenn Du wieder online bist!"
                mld.ShowDialog()
                Close()
            End If

            If pW <> "" Then
                Try
                    ' The download overwrites and times out after 30 seconds; any failure leaves
                    ' mt empty.
                    My.Computer.Network.DownloadFile("ftp://notes@cloud.example/" & pW & "n.upl", rz, "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                    mt = File.ReadAllText(rz)
                Catch
                End Try
            Else
                NotizenOnlineI = 0
                Prompt = "Du musst Dich zuerst über das Extramenü für den Cloud-dienst anmelden!" & vbNewLine &
                    "Anderenfalls deaktiviere in der Einstellungsverwaltung bei" & vbNewLine &
                    "den Clouddiensten die aktuelle Voreinstellung!"
                mld.ShowDialog()
                ' Without login data the cloud option is switched off for this session and the
                ' whole sync block is skipped.
                GoTo w
            End If
            If File.Exists(PpVerschiedenes & "notizen.upl") Then
                nt = File.ReadAllText(PpVerschiedenes & "notizen.upl")
            Else
                nt = "11111,222"
            End If
            ' An empty mt means no cloud stamp could be read, so the local notes are marked for
            ' upload on close.
            If mt = "" Then
                NotizWurdeGeändert = True
            End If
            ' The stamps are compared as strings, local nt against cloud mt. Example: local "5,25"
            ' and cloud "5,75": nt is smaller, so the cloud notes and their stamp are downloaded;
            ' if nt is larger, the local notes are marked for upload; if they are equal, nothing
            ' happens.
            If Val(nt) > 0 And Val(mt) > 0 Then
                If nt = mt Then
                ElseIf nt < mt Then
                    Try
                        My.Computer.Network.DownloadFile("ftp://notes@cloud.example/" & pW & "n.pc", PpVerschiedenes & "notizen.txt", "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                        My.Computer.Network.DownloadFile("ftp://notes@cloud.example/" & pW & "n.upl", PpVerschiedenes & "notizen.upl", "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                    Catch
                        Prompt = "Die Synchronisation ist aktuell nicht möglich!" + vbNewLine +
                        "In Deiner Cloud ist jedoch eine aktuellere Fassung vorhanden!"
                        mld.ShowDialog()
                    End Try
                Else : NotizWurdeGeändert = True
                End If
            End If
        End If
w:
        ' Reading the file happens after any download, so the box shows the cloud version when one
        ' was fetched.
        rtf.Text = File.ReadAllText(NotizenDatei)
        ' Filling only an empty menu keeps the items from doubling if the same form instance is
        ' loaded again; these texts are the keys used in the Select Case of the click handlers.
        If Cm.Items.Count = 0 Then
            Cm.Items.Add("Speichern   Strg+S")
            Cm.Items.Add(". Speichere Text in beliebiger Dokumentmappe   Strg+Punkt")
            Cm.Items.Add("Mail schreiben   Strg+M")
            Cm.Items.Add("öffnen mit ...   Strg+Ö")
            Cm.Items.Add("Drucken   Strg+P")
            Cm.Items.Add(" Prüfung auf guten Schreibstil   Strg+Umschalt+G")

            Cm.Items.Add("Suche nach       Strg+F ")
            Cm.Items.Add("Zeilenanfänge durchsuchen")
            Cm.Items.Add("Weitersuchen      F3")
            Cm.Items.Add("Globale Websuche für Fokuswort oder markierten Text  Strg+G")
            Cm.Items.Add("Nächsten Abschnitt anspringen   F4")
            Cm.Items.Add("Vorherigen Abschnitt anspringen   Umschalt+F4")

            Cm.Items.Add("Textbausteine   F2")
            Cm.Items.Add("Textbaustein Direktaufruf   Umschalt+F2")
        End If
        If CmBlock.Items.Count = 0 Then
            CmBlock.Items.Add("C Kopieren")
            CmBlock.Items.Add("Drucken   Strg+P")
            CmBlock.Items.Add("Speichere Block")
            CmBlock.Items.Add("X Ausschneiden")
            CmBlock.Items.Add("Y Löschen   Entf.")
        End If
    End Sub

    ''' <summary>
    ''' Saves RskAktiv so notizen_FormClosing can restore it. When NotizenOhneRSPI is 0, both
    ''' RskAktiv and SilbTrennI are switched off for the notes, and SilbTrennI0 keeps the old
    ''' hyphenation value.
    ''' </summary>
    Private Sub notizen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        MerkeDirAktuelleRsPWert = RskAktiv
        If NotizenOhneRSPI = 0 Then
            RskAktiv = 0
            SilbTrennI0 = SilbTrennI
            SilbTrennI = 0
        Else
            RskAktiv = 1
            If SilbTrennI0 = 1 Then
                SilbTrennI = 1
            End If
        End If

        rtf.Visible = True
        ' Val of an empty setting gives 0, so on first use the caret starts at the beginning of
        ' the text.
        rtf.SelectionStart = Val(GetSetting("AmVvx.exe", "ssl", "notiz", ""))
        rtf.Focus()
        If NotizI = 1 Then
            ' With NotizI set, every opening adds a new dated "##" section on top, which F4 and
            ' Shift+F4 then treat as a section start.
            rtf.Text = "## " & Now.ToString & vbLf & vbLf & vbLf &
            rtf.Text
            Xk()
            ' 23 assumes a header line of 22 characters, e.g. "## " plus a 19-character date,
            ' followed by its LF. This puts the caret on the first empty line. A date of
            ' another length moves it.
            rtf.SelectionStart = 23
        End If
        Me.Text = "Notizen  Easys " & ProgId.ToString

        Form1.TimerSayAbFokus.Enabled = True

    End Sub

    ''' <summary>
    ''' The column-80 wrap below runs on every key press before the shortcut dispatch; the keys that
    ''' need the rest of the method jump to the labels foo, foo1 or x.
    ''' </summary>
    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        Dim ld As Integer = 0
        Dim rab As Integer = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine() + 1
        ' rab is the 1-based column. Past column 80, a line feed goes in after the last ordinary
        ' space before the caret on that line, or at the caret if the line has none, and the caret
        ' moves one to the right to stay on the same character.
        If rab > 80 Then
            Dim t As Integer = rtf.SelectionStart
            ' Example: line start 100, caret 180 gives rab 81; LastIndexOf searches back from 179
            ' over 80 characters, and a space at 170 makes s 171, so the LF goes there and the
            ' caret moves to 181.
            Dim s As Integer = rtf.Text.Substring(0, t).LastIndexOf(" ", t - 1, rab - 1) + 1
            If s = 0 Then s = t
            rtf.Text = rtf.Text.Insert(s, vbLf)
            rtf.SelectionStart = t + 1
        End If

        Select Case e.KeyData

            Case Keys.Alt Or Keys.Z
                e.SuppressKeyPress = True
                ZWLeeren()

            Case Keys.Control Or Keys.Shift Or Keys.J
                e.SuppressKeyPress = True
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()

            Case Keys.Control Or Keys.Shift Or Keys.U
                e.SuppressKeyPress = True
                ZeitAnsageSwitch()

            Case Keys.Control Or Keys.OemPeriod
                e.SuppressKeyPress = True
                ArchiviereInBeliebigerDm()

            Case Keys.Control Or Keys.Oemtilde, Keys.Control Or Keys.Oem1
                e.SuppressKeyPress = True
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                ÖffneDieDatei = FokusWort
                If rtf.SelectionLength > 0 Then
                    ÖffneDieDatei = rtf.SelectedText
                End If
                öffnen.ShowDialog()

            Case Keys.Control Or Keys.G
                e.SuppressKeyPress = True
                GoogleSuche()

            Case Keys.F5
                ' Same new-section header as notizen_Shown; the caret then goes to offset 23 for
                ' the same reason as described there.
                rtf.Text = "## " & Now.ToString & vbLf & vbLf & vbLf &
            rtf.Text
                Xk()
                rtf.SelectionStart = 23

            Case Keys.Control Or Keys.Shift Or Keys.Space
                e.SuppressKeyPress = True
                Dim p1 As Integer = rtf.SelectionStart + 1
                ' ChrW(160) is a non-breaking space, which the wrap search does not treat as a
                ' break point; Exit Sub skips the auto-text handling that a normal Space triggers.
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, ChrW(160))
                rtf.SelectionStart = p1
                Exit Sub

            Case Keys.Control Or Keys.F11
                Form1.AufnahmeStart()

            Case Keys.Control Or Keys.F12
                Form1.AufnahmeEnde()

            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()
            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()
            Case Keys.Control Or Keys.Shift Or Keys.G
                e.SuppressKeyPress = True
                GuterStilAnalyse(rtf.Text)
            Case Keys.Control Or Keys.Shift Or Keys.M
                e.SuppressKeyPress = True
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                memo.ShowDialog()
            Case Keys.Control Or Keys.M
                e.SuppressKeyPress = True
                AlsMailVersenden()

            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                mld.Close()
                Prompt = "## Notizen"
                mld.ShowDialog()
                If mld.DialogResult() <> Windows.Forms.DialogResult.None Then
                    mld.Close()
                End If

            Case Keys.Control Or Keys.Shift Or Keys.L
                e.SuppressKeyPress = True
                Process.Start(LautstärkeProgramm)

            Case Keys.Control Or Keys.Shift Or Keys.Return
                e.SuppressKeyPress = True
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                GeöffneteDatei = NotizenDatei
                Gießkanne(FokusWort)
            Case Keys.Control Or Keys.F1
                e.SuppressKeyPress = True
                BlockAnfangMarkieren()
            Case Keys.Control Or Keys.F2
                e.SuppressKeyPress = True
                BlockendeMarkieren()
            Case Keys.F4
                e.SuppressKeyPress = True
                ZumNächstenAbschnitt()

            Case Keys.Shift Or Keys.F4
                e.SuppressKeyPress = True
                ZumVorherigenAbschnitt()

            Case Keys.Shift Or Keys.F10, Keys.Apps
                e.SuppressKeyPress = True
                Cm.Show()

            Case Keys.Space
                ' Here rab is the 0-based column. At or beyond BreiteImText, ld becomes the room
                ' left on the line after the last space. Example: width 60, last space at column
                ' 50 gives ld 9. Exactly at the width, ld is set to 4711, which foo1 later tests
                ' to end the replacement with a LF instead of a space.
                rab = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine()
                ' TA receives all text before the caret, with every LF turned into a space.
                TA = rtf.Text.Substring(0, rtf.SelectionStart).Replace(vbLf, " ")
                If rab >= BreiteImText Then
                    Dim tex As Integer = rtf.SelectionStart
                    Dim zeilenbeginn As Integer = rtf.GetFirstCharIndexOfCurrentLine
                    ld = BreiteImText - rtf.Text.Substring(zeilenbeginn, tex - zeilenbeginn).LastIndexOf(" ") - 1
                    If rab = BreiteImText Then ld = 4711
                End If
                GoTo foo1
            Case Keys.Return
                ' The Return key itself is not suppressed, so foo strips the spaces before the
                ' caret and the box then inserts the line break.
                GoTo foo

            Case Keys.Control Or Keys.A
                e.SuppressKeyPress = True
                ' Takes the whole text as the block without touching NotizBlockAnfang or
                ' NotizBlockEnde.
                BlockInhalt = rtf.Text
                If BESoundI = 1 Then
                    Form1.Snd("Blockende.wav")
                End If

                CmBlock.Show()
            Case Keys.Control Or Keys.B
                e.SuppressKeyPress = True
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, RechenErgebnis)
                rtf.SelectionStart = t + RechenErgebnis.ToString.Length
                Xa()


            Case Keys.Control Or Keys.C
                e.SuppressKeyPress = True
                ' With no selection, the block copied last is placed on the clipboard again.
                If rtf.SelectionLength > 0 Then
                    BlockInhalt = rtf.SelectedText
                End If
                If BlockInhalt <> "" Then
                    Clipboard.SetText(BlockInhalt)
                    Xk()
                End If
            Case Keys.Control Or Keys.D
                e.SuppressKeyPress = True
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Remove(rtf.SelectionStart, rtf.SelectionLength)
                rtf.SelectionStart = t
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, Date.Now.ToShortDateString)
                ' The +10 assumes a short date of ten characters, just as +5 below assumes a
                ' five-character time.
                rtf.SelectionStart = t + 10
                Xa()
            Case Keys.Control Or Keys.Shift Or Keys.D
                e.SuppressKeyPress = True
                ' AmiDatumVonHeute leaves its result in DruckES, which is inserted here.
                AmiDatumVonHeute()
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, DruckES)
                rtf.SelectionStart = t + 10
                Xa()

            Case Keys.Control Or Keys.I
                e.SuppressKeyPress = True
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, LokalZeit)
                rtf.SelectionStart = t + 5
                Xa()
            Case Keys.Control Or Keys.Shift Or Keys.I
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, WeltZeit)
                rtf.SelectionStart = t + 5
                Xa()
            Case Keys.Control Or Keys.F
                e.SuppressKeyPress = True
                SuchLauf()
            Case Keys.Control Or Keys.Shift Or Keys.F
                e.SuppressKeyPress = True
                Dim t As Integer = rtf.SelectionStart
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, SuchWort)
                rtf.SelectionStart = t + SuchWort.Length
                Xa()

            Case Keys.Control Or Keys.Q
                e.SuppressKeyPress = True
                ' Disposing the default instance before ShowDialog gives a freshly built form on
                ' each call.
                quickies.Dispose()
                quickies.ShowDialog()

            Case Keys.Control Or Keys.V
                ' The key is not suppressed, so BereinigeTextInZWA runs before the box does its
                ' own paste.
                BereinigeTextInZWA()
                Xk()

            Case Keys.Control Or Keys.Y
                e.SuppressKeyPress = True
                Dim Quelle As String = PpVerschiedenes & "Notizen.bak"
                e.SuppressKeyPress = True
                ' LöschDieZeile hands back the new text in Prompt, the removed line in
                ' FokusZeileEs and a position in O. The line is also appended to Notizen.bak,
                ' which is created with a header line on first use.
                LöschDieZeile(rtf.Text, rtf.SelectionStart)
                If Not File.Exists(Quelle) Then
                    File.WriteAllText(Quelle, "Notizen.bak - enthält alle mit Ctrl+y gelöschten Zeilen." + vbNewLine)
                End If
                My.Computer.FileSystem.WriteAllText(Quelle, FokusZeileEs, True)
                rtf.Update()
                rtf.Text = Prompt
                rtf.SelectionStart = O + 1
                Form1.TimerSayAbFokus.Enabled = True
            Case Keys.Control Or Keys.OemBackslash
                e.SuppressKeyPress = True
                Dim t As Integer = rtf.SelectionStart
                ' Puts the line last removed with Ctrl+Y back in at the caret.
                rtf.Text = rtf.Text.Insert(t, FokusZeileEs)
                rtf.SelectionStart = t
                Xk()


            Case Keys.Control Or Keys.Shift Or Keys.H
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)

            Case Keys.F2
                e.SuppressKeyPress = True
                Tbs()
            Case Keys.Shift Or Keys.F2
                e.SuppressKeyPress = True
                FügeTbsDirektEin()

            Case Keys.F3
                e.SuppressKeyPress = True
                KommeVonF3 = True
                SuchLauf()

            Case Keys.Control Or Keys.P
                e.SuppressKeyPress = True
                DruckES = rtf.Text
                DruckAbschnitt(rtf.SelectionStart)
                TauscheEasysDruckbefehle()
                Form1.Druck()

            ' A running MP3 is stopped first and the form stays open, so a second press is needed
            ' to close. Otherwise sna is asked only when something changed, and its result decides
            ' through notizen_FormClosing whether the notes are saved.
            Case Keys.Alt Or Keys.F4, Keys.Escape
                sna.DialogResult = Windows.Forms.DialogResult.None
                e.SuppressKeyPress = True
                If MusikLäuft Then
                    Form1.mp3Stop(FokusWort)
                    Form1.TimerWartenBeep.Enabled = False
                    MusikLäuft = False
                    Exit Sub
                End If
                If Geändert Then
                    sna.ShowDialog()
                    If sna.DialogResult() = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub

                    End If
                    Me.DialogResult = sna.DialogResult
                End If
                Me.Close()


            Case Keys.Control Or Keys.S
                GoTo x
            Case Else
        End Select
        Exit Sub

' Removes spaces before the caret one by one until a non-space or the start of the text. Example:
' "abc" followed by three spaces and the caret loses all three spaces.
foo:
        Do
            ld = rtf.SelectionStart

            If ld <= 0 Then
                Exit Do
            End If
            Dim s As String = rtf.Text.Substring(ld - 1, 1)

            If s <> " " Then
                Exit Do
            End If
            rtf.Text = rtf.Text.Remove(ld - 1, 1)
            rtf.SelectionStart = ld - 1
        Loop
        Exit Sub
foo1:
        ' rand is the 0-based column; text is a copy with the space already inserted, used only
        ' when the Rsk flags below insert the space manually.
        Dim pos As Integer = rtf.SelectionStart
        Dim rand As Integer = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine()
        Dim text As String = rtf.Text
        text = text.Insert(pos, " ")
        If rtf.GetFirstCharIndexOfCurrentLine() > 1 Then

            ' A word on a line that follows one ending in "-" plus LF, with no space before the
            ' caret yet, is the second half of a hyphenated word and gets no auto-text handling.
            If rtf.Text.Substring(rtf.GetFirstCharIndexOfCurrentLine() - 2, 2) = "-" & vbLf And
            Not rtf.Text.Substring(rtf.GetFirstCharIndexOfCurrentLine(), rand).Contains(" ") Then Exit Sub
        End If
        ' SuchNachAutoText checks the current line up to the caret and reports a replacement in
        ' Prompt and its length before the caret in AtBI; the code then replaces those AtBI
        ' characters with Prompt.
        SuchNachAutoText(rtf.Text.Substring(pos - rand, rand))

        ' With hyphenation on, a line still shorter than the width and auto-text off, any
        ' replacement is dropped.
        If SilbTrennI = 1 And rand < BreiteImText And AutoTextI = 0 Then
            Prompt = ""
        End If
        Dim rad As Integer = 0

        If Prompt = "" Or RskAktiv = 0 Then
            If RskStoppen Or RskVonVorne Then
                rtf.Text = text
                rtf.SelectionStart = pos + 1
                RskStoppen = False
                RskVonVorne = False
                e.SuppressKeyPress = True
                Exit Sub
            End If
            ' Past the width with speech and hyphenation both off, the LF goes in front of the
            ' last word so it moves to the next line.
            If RskAktiv = 0 And rand > BreiteImText And SilbTrennI = 0 Then
                rad = AtBI
                GoTo bin
            End If
        End If

        ' With no replacement the space keypress is left alone and only the sentence-start check
        ' runs.
        If Prompt = "" Then GoTo Satzanfang
        rad = 0

        If e.KeyData = Keys.Space Then e.SuppressKeyPress = True

        ' Past the width without hyphenation, ld 0 sends the word to the next line at label bin;
        ' at exactly the width, the replacement ends with a LF instead of a space.
        If SilbTrennI = 0 And rand > BreiteImText Then
            ld = 0
        Else
            If ld = 4711 Then
                ld = 0
                Prompt &= vbLf
                GoTo pp
            End If
        End If
        Prompt &= " "
pp:
        rtf.Text = rtf.Text.Remove(pos - AtBI, AtBI)
        rtf.Text = rtf.Text.Insert(pos - AtBI, Prompt)


        If ld = 0 Then

            If rand > BreiteImText Then GoTo bin
            If pos = BreiteImText Then
                Prompt = ""
                AtBI = 0
                rtf.SelectionStart = pos + 1
                Exit Sub
            End If
        End If

        If ld > 0 Then
            Dim x1 As Integer = 0
            Dim x2 As Integer = 0
            ' Silben holds one digit per syllable length; lengths are added while they still fit
            ' into ld. Example: Silben "323" with ld 6 gives 3, then 5, then stops because 8 > 6,
            ' so the word splits after 5 characters with "-" and a LF.
            For i As Integer = 0 To Silben.Length - 1
                x1 = Val(Silben.ToString.Substring(i, 1))
                If x2 + x1 <= ld Then
                    x2 += x1
                Else
                    Exit For
                End If

            Next
            If x2 > 0 Then
                rtf.Text = rtf.Text.Remove(pos - AtBI, AtBI)
                rtf.Text = rtf.Text.Insert(pos - AtBI, Prompt.Substring(0, x2) & "-" & vbLf & Prompt.Substring(x2))
                ' rad counts characters added after Prompt: 2 for hyphen and LF, or 1 for a LF
                ' inserted at bin.
                rad = 2
                GoTo weiter
            End If
bin:
            ' Reached also when no syllable fits (x2 is 0); the whole word then moves to the next
            ' line.
            rtf.Text = rtf.Text.Insert(pos - AtBI, vbLf)
            Xk()
            rad += 1
weiter:
        End If
        ' Example: pos 70, AtBI 4 and Prompt "Haus " with rad 0 put the caret at 71, right after
        ' the replacement and its space.
        rtf.SelectionStart = pos - AtBI + Prompt.Length + rad
Satzanfang:
        ' SuchSatzanfang looks at the text before the caret; a non-empty Prompt then replaces the
        ' single character at AtBI plus EinsDazu, and the caret returns to pos.
        SuchSatzanfang(rtf.Text.Substring(0, rtf.SelectionStart))
        If Prompt <> "" Then
            rtf.Text = rtf.Text.Remove(AtBI + EinsDazu, 1)
            rtf.Text = rtf.Text.Insert(AtBI + EinsDazu, Prompt)

            rtf.SelectionStart = pos
        End If

        Exit Sub
x:
        e.SuppressKeyPress = True
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' NimmInstallBrowserI chooses between the system's default handler, with start errors ignored,
    ''' and the program's own internet form, which is closed and shown again so it opens for the new
    ''' iSeite.
    ''' </summary>
    Private Sub rtf_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtf.LinkClicked
        iSeite = e.LinkText.ToString
        If NimmInstallBrowserI = 1 Then
            Try
                Process.Start(iSeite)
            Catch
            End Try
        Else : internet.Close()
            internet.Show()
        End If
        Application.DoEvents()
        Refresh()
    End Sub

    ''' <summary>
    ''' Sounds when the 1-based caret column equals RandTonI times 5. Example: RandTonI 14 sounds at
    ''' column 70; 0 never sounds because columns start at 1.
    ''' </summary>
    Private Sub rtf_SelectionChanged(sender As Object, e As EventArgs) Handles rtf.SelectionChanged
        If rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine() + 1 = RandTonI * 5 Then
            Form1.Snd("randton.wav")
        End If
    End Sub

    ''' <summary>
    ''' Both flags are raised by any text change, including the ones the code makes itself through
    ''' rtf.Text.
    ''' </summary>
    Private Sub rtf_TextChanged(sender As Object, e As EventArgs) Handles rtf.TextChanged
        Geändert = True
        NotizWurdeGeändert = True
    End Sub


    ''' <summary>
    ''' F3 reuses SuchWort directly; because a VB string compared with Nothing counts an empty
    ''' string as Nothing, an empty search word still opens the dialog.
    ''' </summary>
    Private Sub SuchLauf()
        Dim ab As Integer
        If KommeVonF3 And SuchWort <> Nothing Then
            EingabeES = SuchWort
        Else
            If rtf.SelectionLength > 0 Then SuchWort = rtf.SelectedText

            EingabeES = "        Suche nach: " & SuchWort
            WortEingabe.ShowDialog()
        End If
        KommeVonF3 = False
        ab = 0


        ' An empty result from WortEingabe cancels the search; line-start mode puts a LF in front
        ' of the word, so it only matches directly after a line break.
        If EingabeES.Length > 0 Then
            SuchWort = EingabeES
            If ZeilenAnfangssucheIstAktiv Then
                If Not SuchWort.StartsWith(vbLf) Then SuchWort = vbLf + SuchWort
            End If
            ' An all-lowercase word searches case-insensitively and any capital letter forces an
            ' exact case match. Example: "haus" finds "Haus", but "Haus" does not find "haus".
            If SuchWort = SuchWort.ToLower Then
                ' Starting one past the caret lets repeated searches move past the current hit;
                ' Finde returns -1 when nothing is found.
                ab = Finde(rtf, SuchWort, rtf.SelectionStart + 1, rtf.Text.Length, RichTextBoxFinds.None)
            Else
                ab = Finde(rtf, SuchWort, rtf.SelectionStart + 1, rtf.Text.Length, RichTextBoxFinds.MatchCase)
            End If
            If ab = -1 Then
                xf()
            Else
                Form1.TimerSayAbFokus.Enabled = True
                Xk()
            End If
        End If
    End Sub

    Private Sub Tbs()
        ' The caret is saved before the dialog opens, and the Bausteine dialog provides
        ' InsertBlock and InsertBlockLänge.
        Dim ll As Integer = rtf.SelectionStart
        Bausteine.ShowDialog()
        If Bausteine.DialogResult = Windows.Forms.DialogResult.OK Then
            rtf.Text = rtf.Text.Insert(ll, InsertBlock)
            rtf.SelectionStart() = ll + InsertBlockLänge
        End If
    End Sub

    ''' <summary>
    ''' Section starts are LF followed by "##"; the caret lands on the first "#", one past the LF.
    ''' If nothing follows the caret but the marker occurs earlier, the loop runs once more from
    ''' offset 0 and so wraps to the first section.
    ''' </summary>
    Private Sub ZumNächstenAbschnitt()
        Dim trenner As String = vbLf + "##"
        OffsetimDS = rtf.SelectionStart
        Do

            Dim c As Integer = rtf.Text.Substring(OffsetimDS).IndexOf(trenner)
            If c <> -1 Then
                rtf.SelectionStart = OffsetimDS + c + 1
                Form1.TimerSayAbFokus.Enabled = True

                Xk()
                If ErstesElementI = 1 Then
                    ' c is relative to OffsetimDS and is compared with the absolute first
                    ' position, so the sound plays for instance after a wrap to offset 0.
                    If c = rtf.Text.IndexOf(trenner) Then
                        Form1.Snd("erstesdatenfeld.wav")
                    End If
                End If
                Exit Sub
            End If
            If Not rtf.Text.Contains(trenner) Then
                Exit Do
            Else
            End If
            OffsetimDS = 0
        Loop
        Prompt = "Das Texttrennzeichen " + Chr(34) + "##" + Chr(34) + " ist nicht vorhanden!"
        mld.ShowDialog()
    End Sub

    ''' <summary>
    ''' Searches backward from the text start to the caret for LF followed by "##". On a hit the
    ''' caret moves one position forward, which places it on the first "#" when the caret is at the
    ''' found LF. With no earlier marker the caret goes to offset 0, with the first-element sound if
    ''' ErstesElementI is set.
    ''' </summary>
    Private Sub ZumVorherigenAbschnitt()
        Dim hatgesprungen As Boolean
        Dim akt As Integer
        If rtf.Text.Contains(vbLf + "##") Then
            akt = Finde(rtf, vbLf + "##", 0, rtf.SelectionStart, RichTextBoxFinds.Reverse)

            If akt = -1 Then
                rtf.SelectionStart = 0
                hatgesprungen = True
                If rtf.Text.StartsWith("##") Then
                    GoTo L1O
                End If
                GoTo L1O
            End If
            rtf.SelectionStart += 1
            Form1.TimerSayAbFokus.Enabled = True
            Xk()
L1O:        If hatgesprungen Then
                hatgesprungen = False
                If ErstesElementI = 1 Then
                    Form1.Snd("erstesdatenfeld.wav")
                End If
            End If

        Else
            Prompt = "Das Texttrennzeichen " + Chr(34) + "##" + Chr(34) + " ist nicht vorhanden!"
            mld.ShowDialog()
        End If
    End Sub
End Class
