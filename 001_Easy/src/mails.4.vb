' Handles the right-click menus of the mail form: the mail body menu, the IMAP list menu, the mail
' list menu and the folder tree menu, and pastes clipboard files into the current folder. Each
' handler closes its menu first and then selects an action by the clicked item's display text, so
' a menu entry's text, including its shortcut hint, must match a case label exactly. The routines
' share form-level state: Prompt feeds the mld dialog, EingabeES carries input from WortEingabe
' and text into formatting, and flags such as NurEinKonto, AllenAntworten and BitteWeiterLeiten
' steer the routines called afterwards. Xk runs after several actions complete, and xf runs in the
' IMAP and error paths.
Imports S22.Imap
Imports OpenPop.Mime
Imports OpenPop.Mime.Header
Imports System.ComponentModel
Imports CommonMark
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports AxWMPLib
Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the mail body menu. Every case starts after the subject has been copied into Rein and
    ''' passed through BetreffBereinigen.
    ''' </summary>
    Private Sub CmBody_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmBody.ItemClicked
        CmBody.Close()
        Rein = betreff
        BetreffBereinigen()
        Select Case e.ClickedItem.ToString
            Case "öffnen mit ...   Strg+Ö"
                ' Opening a file name from the body works only in text view. In HTML view a
                ' message is shown instead.
                If WebBrowser1.Visible Then
                    Prompt = iHthmNichtVerfügbarC
                    mld.ShowDialog()
                Else
                    ' The word at the cursor is the default file name, but a non-empty selection
                    ' takes precedence over it.
                    HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
                    ÖffneDieDatei = FokusWort
                    If RtfBody.SelectionLength > 0 Then ÖffneDieDatei = RtfBody.SelectedText
                    öffnen.ShowDialog()
                End If
            Case "Programme / FAQs"
                MyApps.ShowDialog()
            Case MAdresseInKontakteC
                LadeKontakte()
                AdresseVorbereiten(Von)
                ' An empty first entry means no address could be taken from Von, and nothing
                ' happens.
                If AdressenSchwung(0).ToString <> "" Then
                    IgnorEnter = True
                    EingabeES = "Vorname Zuname?     "
                    WortEingabe.ShowDialog()
                    EingabeES = EingabeES.Trim
                    If EingabeES <> "" Then
                        ' A one-word entry gets "MailKontakt" prepended so the split at the first
                        ' space below always finds a space. For example, "meier" becomes first
                        ' name "MailKontakt" and last name "Meier".
                        If Not EingabeES.Contains(" ") Then EingabeES = "MailKontakt " & EingabeES ' 31.10.22     geändert wegen Exception
                        Dim i As String = EingabeES.Substring(0, EingabeES.IndexOf(" "))
                        ' Uppercases only the first letter of each part. For example, "anna von
                        ' berg" gives first name "Anna" and last name "Von berg", because the last
                        ' name is everything after the first space.
                        i = i.Substring(0, 1).ToUpper & i.Substring(1)
                        Dim z As String = EingabeES.Substring(EingabeES.IndexOf(" ") + 1)
                        z = z.Substring(0, 1).ToUpper & z.Substring(1)

                        ' An existing contact with the same trimmed first and last name ends the
                        ' routine without adding a record. Either the address is already there, or
                        ' it goes to the clipboard so it can be pasted into that contact by hand.
                        For u As Integer = 0 To kTotal
                            If KZuname(u).TrimEnd = z.ToString _
                                    And kVorname(u).TrimEnd = i.ToString Then
                                If kMail(u).ToLower.Contains(AdressenSchwung(0)) Then
                                    Prompt = "Die Mailadresse steht schon in Deinen Kontakten."
                                    mld.ShowDialog()
                                Else
                                    Clipboard.SetText(AdressenSchwung(0).ToString)
                                    Prompt = "Den Kontakt " & i & " " & z & " gibt es bereits!" _
                                    & vbCrLf & "Für die Änderung oder Ergänzung der Mailadressen bitte die Kontakte-DB laden," & vbCrLf _
                                    & "und mit Strg+V die neue Mailadresse zufügen."
                                    mld.ShowDialog()
                                End If
                                Exit Sub
                            End If
                        Next
                        ' Builds the new record at the next free index, with fields separated by
                        ' Chr(7). Only the last name, first name and mail slots get values. The
                        ' record ends with the current time and a number one above KGrößteDsn.
                        kTotal += 1
                        kAlleFelder(kTotal) = ""
                        For u As Integer = 0 To KFMenge - 4
                            Dim ÜK As String = ""
                            If u = ZunameK Then ÜK = z
                            If u = VornameK Then ÜK = i
                            If u = MailK Then ÜK = AdressenSchwung(0).ToString
                            kAlleFelder(kTotal) &= ÜK & Chr(7)
                        Next
                        kAlleFelder(kTotal) &= Date.Now.ToString & Chr(7) & (KGrößteDsn + 1).ToString
                        ' Sorting the whole array orders records by their text. VB's string
                        ' comparison treats Nothing and "" as equal, so the write loop skips both
                        ' empty and unused slots.
                        Array.Sort(kAlleFelder)
                        ' The file is rewritten completely: three header lines, then each filled
                        ' slot from index 0 to 5000, so kAlleFelder must reach index 5000.
                        Using KWri = New System.IO.StreamWriter(KontaktDB)
                            KWri.Write(kKopfEins)
                            KWri.WriteLine()
                            KWri.Write(kKopfZwei)
                            KWri.WriteLine()
                            KWri.Write(kKopfDrei)
                            KWri.WriteLine()
                            For zeile As Integer = 0 To 5000 '29.01.25 geändert 2000 auf 5000
                                If kAlleFelder(zeile) <> Nothing Then
                                    KWri.Write(kAlleFelder(zeile))
                                    KWri.WriteLine()
                                End If
                            Next
                            KWri.Close()
                        End Using
                        Xk()
                    End If
                End If
            Case CmBodySpeicherInBeliebigerDM : ArchiviereMailInEinerDm()
            Case CmBodyArchiviereMailInDM : ArchiviereMailInDm()
            Case CmBodyWeiterleiten
                ' Forwarding sets its flag and then jumps into the reply code, so both share the
                ' HTML-to-text switch and BeantworteMail.
                BitteWeiterLeiten = True
                GoTo b
            Case CmBodyBeantworten
' A mail shown as HTML is first turned into read-only text in RtfBody. DoEvents lets the view
' switch repaint before the reply starts.
b:              If WebBrowser1.Visible Then
                    WebBrowser1.Visible = False
                    RtfBody.Text = HtmlText()
                    RtfBody.ReadOnly = True
                    Application.DoEvents()
                End If
                RtfBody.Focus()
                BeantworteMail()
            Case "Globale Websuche für Fokuswort oder markierten Text  Strg+G"
                GoogleSuche()
            Case CmBodyGruppenAntwort
                If WebBrowser1.Visible Then
                    WebBrowser1.Visible = False
                    RtfBody.Text = HtmlText()
                    RtfBody.ReadOnly = True
                    Application.DoEvents()
                End If
                ' A group reply uses the same conversion and differs only by the AllenAntworten
                ' flag.
                AllenAntworten = True
                BeantworteMail()
            Case SolltenLinksNichtGehnC
                ' With IMAP active this entry only calls xf. Otherwise the current mail is shown
                ' again with LinksGehenNicht set, and two Tab keys move the focus on from the
                ' subject.
                If ImapAktiv Then
                    xf()
                    Exit Sub
                End If
                RtfBetreff.Focus()
                LinksGehenNicht = True
                DisplayMessage(Messages(LsvMailIndex))
                SendKeys.Send(vbTab & vbTab)
            Case "HTML-Ansicht" : ZeigMailAlsHtmlAn()
            Case LeseModusC
                If WebBrowser1.Visible Then
                    WebBrowser1.Visible = False
                    EingabeES = HtmlText()
                Else : EingabeES = RtfBody.Text
                End If
' Collapses every run of three or more line breaks to two. Each pass replaces non-overlapping
' triples, so five CRLFs go to four, then three, then two.
lm:             EingabeES = EingabeES.Replace(vbCrLf & vbCrLf & vbCrLf, vbCrLf & vbCrLf)
                If EingabeES.Contains(vbCrLf & vbCrLf & vbCrLf) Then GoTo lm
                ' Wraps the text to BreiteImText, and the dialog then shows DruckES.
                FormatierAuf100(EingabeES, BreiteImText)
                Prompt = DruckES
                mld.ShowDialog()
            Case CmBodyInfosZurMail
                If WebBrowser1.Visible Then
                    Prompt = "Diese Funktion steht nur in Textmails zur Verfügung!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' Header information appears only when the body is read-only. For POP it is the
                ' stored mail file found by HolDateinamen; for IMAP it is HeaderKomplett. It
                ' replaces the body text.
                If RtfBody.ReadOnly = True Then
                    If ImapAktiv = False Then
                        HolDateinamen()
                        Prompt = My.Computer.FileSystem.ReadAllText(AktPfad & Delname)
                    Else
                        Prompt = HeaderKomplett
                    End If
                    RtfBody.Text = ("Informationen zur Mail:" & ChrW(10) & Prompt)
                End If
            Case CmBodyMailKopf
                ZeigMailKopf()
            Case "Speichern unter    Strg+U"
                SpeicherdieMailUnter()
            Case YSpamC
                Dim x As String = Von.Substring(Von.IndexOf("@"))
                x = x.Substring(0, x.IndexOf(">"))
                Prompt = "Mails der Domäne " & x & " immer ungelesen löschen?"
                Dim msgB As MessageBoxButtons = MessageBoxButtons.YesNo
                Dim antwort As MsgBoxResult = MessageBox.Show(Prompt, "Abfrage", msgB)
                If antwort = DialogResult.Yes Then
                    ' A Yes appends the domain as a new line to the DomäneKillen file.
                    My.Computer.FileSystem.WriteAllText(DomäneKillen, x & ChrW(10), True)
                End If
            Case "Drucken   Strg+P"
                AusDruck()
        End Select
    End Sub

    ''' <summary>
    ''' Runs the IMAP list menu, moving the selection to either end of the list or copying, deleting
    ''' or copying all messages.
    ''' </summary>
    Private Sub CmImapLst_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmImapLst.ItemClicked
        CmImapLst.Close()
        Select Case e.ClickedItem.ToString
            Case ÄltesteMail : LstImap.SelectedIndex = 0 : LstImap.Refresh()
            Case JüngsteMail : LstImap.SelectedIndex = LstImap.Items.Count - 1 : LstImap.Refresh()
            Case "C Markieren und Kopieren   Leertaste" : ImapMarkiereMail()
            Case "Element löschen   Entf."
                ' Deleting removes the item from the list view. When the list becomes empty,
                ' ImapMailLöschen runs and the view returns to the folder tree.
                ImapMailOptischLöschen()
                If LstImap.Items.Count = 0 Then
                    ImapMailLöschen()
                    KommeVonLstImap = False
                    StatusB = ""
                    StatusC = ""
                    tv.Visible = True
                    tv.Focus()
                    LstImap.Visible = False
                End If
            Case "Alle Elemente kopieren   Strg+A"
                ' Copying all takes the source folder from the selected tree node's Name and the
                ' message ids from anzahlImap.
                QuellOrdnerImap = tv.SelectedNode.Name
                IDl = anzahlImap.ToList
                Xk()
        End Select
    End Sub

    ''' <summary>
    ''' Runs the mail list menu. Some entries send keystrokes so that the list's own key handling
    ''' does the work.
    ''' </summary>
    Private Sub CmMailListe_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmMailListe.ItemClicked
        CmMailListe.Close()
c:      Select Case e.ClickedItem.ToString
            Case ÄltesteMail
                LsvMailIndex = 0
                LsvMails.Items(LsvMailIndex).EnsureVisible()
                ' The first-item sound plays only when ErstesElementI is 1.
                If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav")
                LsvMails.Items(LsvMailIndex).Focused = True
                LsvMails.Refresh()
                LsvMails.Items(LsvMailIndex).Selected = True
            Case JüngsteMail
                LsvMailIndex = LsvMails.Items.Count - 1
                LsvMails.Items(LsvMailIndex).EnsureVisible()
                LsvMails.Items(LsvMailIndex).Focused = True
                LsvMails.Refresh()
                LsvMails.Items(LsvMailIndex).Selected = True
            Case "Element löschen   Entf." : SendKeys.Send("{Delete}")
            Case LöschenEndgültig
                ' ShiftEntf marks the deletion in LöschinLsvMail as permanent rather than an
                ' ordinary delete.
                ShiftEntf = True
                LöschinLsvMail()
            Case "C Markieren und Kopieren   Leertaste" : SendKeys.Send(Space(1))
            Case "Alle Elemente kopieren   Strg+A" : AlleElementeMarkieren()
            Case XMarkiertesElementAusschneiden : AusSchneidenUmschalter()
        End Select
    End Sub

    ''' <summary>
    ''' Runs the folder tree menu. DoEvents and Refresh redraw the form after the menu closes,
    ''' before the chosen action starts.
    ''' </summary>
    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Cm.Close()
        Application.DoEvents()
        Me.Refresh()
st:     Select Case e.ClickedItem.ToString
            Case "Programme / FAQs" : MyApps.ShowDialog()
            Case Mailsabrufen : NurEinKonto = False : Abruf()
            Case "Ordner anlegen   Strg+N" : NeuenOrdnerAnlegen()
            Case "Ordner löschen   Entf." : OrdnerKillen()
            Case WähleMailKontenC
                Prompt = "Aktiviere oder deaktiviere im folgenden Listenfeld das Mailkonto," & vbCrLf _
                    & "mit der Leertaste, das Du derzeit mit ""F9"" nicht abrufen oder wieder" & vbCrLf _
                    & "abrufen möchtest. Die Auswahl verlässt Du mit ""ESCAPE""." & vbCrLf _
                    & "Ein deaktiviertes Konto kann mit ""Ktx N"" nicht separat abgerufen werden!"
                mld.ShowDialog()
                lsvOrdner.Visible = False
                LstKonten.Items.Clear()
                ' Lists all files, not only *.konto, so that accounts without that extension also
                ' appear and can be switched back on. The single-account choice below offers only
                ' *.konto files. In name order, as Windows lists them, also after Space renamed one (Linux
                ' lists a renamed file elsewhere, and the selection kept by index would be another account).
                For Each Konto As String In Kontodateien()
                    LstKonten.Items.Add(My.Computer.FileSystem.GetFileInfo(Konto).Name)
                Next
                ' Both account lists set NurEinKonto. WähleMailkontoI marks this one as the list
                ' for switching accounts on or off, not for fetching a single account.
                NurEinKonto = True
                WähleMailkontoI = True
                LstKonten.Visible = True
                LstKonten.SelectedIndex = 0
                LstKonten.Focus()
            Case NurEinKontoAbrufenC
                ' The single-account choice starts with no account chosen.
                EinzelKonto = ""
                lsvOrdner.Visible = False
                LstKonten.Items.Clear()
                For Each Konto As String In Kontodateien("*.konto")
                    LstKonten.Items.Add(My.Computer.FileSystem.GetFileInfo(Konto).Name)
                Next
                NurEinKonto = True
                LstKonten.Visible = True
                LstKonten.SelectedIndex = 0
                LstKonten.Focus()
            Case "V Markierte Elemente einfügen   Strg+V" : DateienEinfügenAufOrdnerEbene()
            Case "Ordner umbenennen   F2" : IgnorEnter = True : OrdnerUmbenennenSub()
            Case Regeln : RegelFenster.Show()
            Case RegelnAnwenden
                ' Rules are applied only when the first rule is not empty.
                If Regel(0) <> "" Then
                    If ThemenWahl Then
                        ' In topic mode, files from every subfolder of the inbox are moved back
                        ' into it, overwriting files of the same name, and the subfolder is then
                        ' deleted. The Substring drops the path's last character, for example
                        ' "C:\Post\" becomes "C:\Post".
                        For Each verz As String In My.Computer.FileSystem.GetDirectories(PpMPostEingang.Substring(0, PpMPostEingang.Length - 1))
                            For Each Datei In My.Computer.FileSystem.GetFiles(verz)
                                My.Computer.FileSystem.MoveFile(Datei, PpMPostEingang.Substring(0, PpMPostEingang.Length - 1) _
                                & "\" & My.Computer.FileSystem.GetFileInfo(Datei).Name, True)
                            Next Datei
                            My.Computer.FileSystem.DeleteDirectory(verz, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                        Next
                    End If
                    ' After topic mode is turned off, the inbox is shown, the list is hidden
                    ' behind the RWA progress text, and the rules run.
                    ThemenWahl = False
                    ZeigOrdnerInhalt(PpMPostEingang)
                    LsvMails.Visible = False
                    LblProgress.Text = RWA
                    LblProgress.Visible = True
                    LblProgress.Focus()
                    Regelanwenden()
                    Xk()
                End If
            Case "Mail schreiben   Strg+M" : tv.Visible = False : NeueMailSchreiben()
        End Select
    End Sub

    ''' <summary>
    ''' Pastes files from the clipboard into the folder AktPfad, either by copying them or by moving
    ''' them if they were cut.
    ''' </summary>
    Private Sub DateienEinfügenAufOrdnerEbene()
        Try
            If Clipboard.ContainsFileDropList Then
                ' Pasting happens only while Dateiliste holds entries from an earlier copy or cut.
                ' Otherwise a file list on the clipboard is ignored silently.
                If Dateiliste.Count > 0 Then
                    xW()
rpt:                Dim i As Integer = 0
                    For Each datei As String In Clipboard.GetFileDropList()
                        With My.Computer.FileSystem
                            ' Falls die zu kopierende Datei fertig kopiert im Ordner steht, ist sie in der Regel
                            ' Schreibgeschützt kopiert und muss entsperrt werden.
                            If System.IO.File.Exists(AktPfad & .GetFileInfo(datei).Name) Then
                                .GetFileInfo(AktPfad & .GetFileInfo(datei).Name).Attributes = IO.FileAttributes.Normal
                            End If
                            ' Ausgeschnitten decides between copying and moving. Both overwrite a
                            ' file of the same name.
                            If Ausgeschnitten = False Then
                                .CopyFile(datei, AktPfad & .GetFileInfo(datei).Name, True)
                            Else
                                .MoveFile(datei, AktPfad & .GetFileInfo(datei).Name, True)
                            End If
                        End With
                    Next datei
                    ' After a paste, the cut flag and Dateiliste are reset and the waiting beep
                    ' timer stops, so a second paste needs a new copy or cut.
                    Ausgeschnitten = False
                    Dateiliste.Clear()
                    Form1.TimerWartenBeep.Enabled = False
                    Xk()
                End If
            Else
                Prompt = "Die Zwischenablage ist leer!"
                mld.ShowDialog()
            End If
            ' The folder view is refreshed after every attempt, whether or not a paste happened.
            AlleLöschen = False
            OrdnerAnsicht()
        Catch : Dateiliste.Clear() : Form1.TimerWartenBeep.Enabled = False : xf() : MessageBox.Show(ErrorToString)
        End Try
    End Sub

End Class
