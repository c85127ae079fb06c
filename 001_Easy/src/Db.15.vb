' Shows one record of the in-memory database in the RDS text box, one field per line, and sends
' serial mails from prepared files on a background worker. Records are strings whose fields are
' separated by Chr(7). Inside a field, the first Chr(8) separates the visible value from an
' extension text, and any further Chr(8) characters are line breaks within that extension. ZeigDs
' splits a record into the shared Feld and FeldErw arrays and renders the current page, and
' ZeigFeldErweiterung edits FeldErw for the current line in a modal dialog. BgMailStarten starts
' BGMail, whose DoWork sends one mail per file, reports progress through shared counters and
' leaves the summary to RunWorkerCompleted.
Imports System.Threading

Partial Public Class db
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Nummer is 1-based, and 0 or any value above Total leaves the current record untouched. Seite
    ''' is not read; the page comes from bs.
    ''' </summary>
    Private Sub ZeigDs(Nummer As Long, Seite As Long)
        texte.rtf.Text = ""
        TxtStatus.Text = ""
        Form1.TimerWartenBeep.enabled = nein
        ' The Catch branch below sets Analyse when the user asks for the database to be split, so
        ' the next call only clears the flag and shows nothing.
        If Analyse Then
            Analyse = False
            Exit Sub
        End If
        Try  'Hier tritt möglicherweise ein Fehler bei Umbenennungen auf!
            LblMoment.Text = ""
            LblMoment.Visible = False
            If Nummer > Total Or Nummer = 0 Then
                NichtVCountHochzählen = False
                xf()
                RDS.Focus()
                Exit Sub
            End If
            Dim Zeilenstart, Zeilenzähler As Integer
            RDS.Text = ""

            ' The record is split again only when a record is being inserted or loaded from disk;
            ' otherwise Feld and FeldErw from an earlier call are reused, for example when only
            ' the page changes.
            If BitteEinfügen Or LadeVonPlatte = wahr Then
                If BitteEinfügen Then
                    Feld = DsInklusiveFE.ToString.Split(Chr(7))
                Else
                    LadeVonPlatte = nein
                    R = Nummer
                    Feld = Db(Nummer).ToString.Split(Chr(7))
                End If

                Try
                    ' Strips Chr(8) from the record-number field so that the split below does not
                    ' move part of it into FeldErw; a missing field is ignored.
                    Feld(fName.Length - 3) = Feld(fName.Length - 3).Replace(Chr(8), "") 'DS Nr.
                Catch
                End Try


                ' FeldErw is reallocated with 10001 empty slots on each split, so extensions of
                ' the previous record cannot carry over.
                ReDim FeldErw(10000) : nEFelder = 0
                For I As Integer = 0 To FMenge
                    If fName(I).ToString.ToUpper = "ANREDE" Then AnredeFeld = I - 1 : nEFelder += 1
                    If fName(I).ToString.ToUpper = "C.O" Then cOFeld = I - 1 : nEFelder += 1
                    If fName(I).ToString.ToUpper = "MAIL" Then MailFeldI = I - 1
                    If fName(I).ToString = "MGNR" Then MGNRFeld = I
                    If fName(I).ToString.ToUpper = "ORT" Then OrtsFeld = I - 1 : nEFelder += 1
                    If fName(I).ToString.ToUpper = "STRAßE" Then StraßeFeld = I - 1 : nEFelder += 1
                    If fName(I).ToString.ToUpper = "VORNAME" Then VornameFeld = I - 1 : nEFelder += 1
                    If fName(I).ToString.ToUpper = "ZUNAME" Then Zunamefeld = I - 1 : nEFelder += 1
                    ' Only the first Chr(8) splits the field. For "Text" & Chr(8) & "a" & Chr(8) &
                    ' "b", Feld gets "Text" and FeldErw gets "a" & Chr(8) & "b", whose remaining
                    ' Chr(8) later become line breaks.
                    Dim Pos As Integer = Feld(I).ToString.IndexOf(Chr(8))

                    If Pos <> -1 Then
                        FeldErw(I) = Feld(I).ToString.Remove(0, Pos + 1) 'Feld nach links löschen, bis Pos + 1
                        Feld(I) = Feld(I).ToString.Remove(Pos) 'Feld ab Pos rechts löschen
                    Else : FeldErw(I) = ""
                    End If
                Next I
            End If
            OriginalDsOhneDatumundDSN = ""
            Dim Leer As String = ""
            ' Page bs covers Feld(Abfeld) to Feld(bis - 1). With bs = 2 and DefBSI = 15 that is
            ' Feld(15) to Feld(29); on the last page bis is capped at FMenge.
            Abfeld = (bs - 1) * DefBSI : bis = Abfeld + DefBSI
            If bis > FMenge Then bis = FMenge
            Dim FHF As Integer = 0
            If AlleFeldinhalteLöschen Then
                AlleFeldinhalteLöschen = False
                For I As Integer = LöschAnfang To LöschEnde : Feld(I) = "" : Next
            End If

            FHF = 0
            Dim Auswahl As Integer = 0
            Dim Auswahl2 As String = ""
            For I As Integer = Abfeld To bis - 1
                Auswahl = 0 : Auswahl2 = ""
                ' The prefix marks the line: * for an extension, ? for help text, and : for both.
                If FeldErw(I) <> "" Then Auswahl = 1 : Auswahl2 = "*"
                If fHilfe(I) <> "" Then Auswahl += 1 : Auswahl2 = "?"
                If Auswahl = 2 Then Auswahl2 = ":"
                ' Padding makes every value start at column 20, so the name "Ort" with prefix *
                ' gets 20 - 3 - 1 = 16 spaces. If a name plus its prefix is longer than 20, Space
                ' gets a negative count and throws, which leads into the Catch branch.
                Leer = Space(20 - Len(fName(I + 1)) - Auswahl2.Length)
                RDS.Text &= Auswahl2 & fName(I + 1)
                RDS.Text &= Leer & Feld(I) & vbLf
                Zeilenzähler += 1
                ' Zeilenzähler counts the lines already written, so when it equals Linie the text
                ' length is the offset where 0-based line Linie begins. For Linie = 0 it stays 0
                ' and is replaced by 20 below.
                If Linie = Zeilenzähler Then Zeilenstart = RDS.Text.Length
                OriginalDsOhneDatumundDSN &= Feld(I)
                FHF += 1
            Next
            ' The value 99 in Linie stands for the last line of the page.
            If Linie = 99 Then Linie = Zeilenzähler - 1
            ' Shows the name and value of the current line, with fName again one index ahead of
            ' Feld.
            TxtStatus.Text = fName(Linie + 1 + Abfeld).ToString + "  " + Feld(Linie + Abfeld).ToString
            ' Drops the final line feed. On a page without fields LastIndexOf returns -1, Remove
            ' throws, and the Catch branch runs.
            RDS.Text = RDS.Text.Remove(RDS.Text.LastIndexOf(vbLf))
            ' And binds tighter than Or, so F8Gedrückt alone also puts the caret on the first
            ' value at column 20. Otherwise the caret goes to the start of line Linie and
            ' FeldSprung is cleared.
            If DBFokusI = 0 And Not FeldSprung Or F8Gedrückt Then
                RDS.SelectionStart = 20
            Else
                FeldSprung = False
                If Zeilenstart = 0 Then Zeilenstart = 20
                RDS.SelectionStart = Zeilenstart
            End If
            RDS.Show()
            RDS.Focus()
            Form1.TimerSayAbFokus.enabled = wahr
            Geändert = nein
            ' If any of these special fields lies beyond page one, all five indices are set to -1,
            ' which switches off the functions that rely on them.
            If AnredeFeld >= DefBSI Or VornameFeld >= DefBSI Or MailFeldI >= DefBSI Or MGNRFeld > DefBSI Or OrtsFeld >= DefBSI Then
                Prompt = "Die Felder Anrede, Vorname, Mail, MGNR und Ort müssen auf" + vbCrLf + _
                "Bildschirmseite eins liegen. Bei mindestens einem Feld liegt dies nicht vor!" + vbCrLf + _
                "Lösung: Erhöhe die Felderzahl pro Bildschirmseite oder benenne das Feld um!" + vbCrLf + _
                "Aus Sicherheitsgründen sind sämtliche Spezialfeldfunktionen deaktiviert!"
                AnredeFeld = -1 : VornameFeld = -1 : OrtsFeld = -1 : MGNRFeld = -1 : MailFeldI = -1
                mld.ShowDialog()
            End If
            ' Appends the record number to the history Verlauf and points VCount at the newest
            ' entry; with F8Gedrückt every older entry is first increased by one. Callers set
            ' NichtVCountHochzählen to show a record without recording it, and the flag is cleared
            ' after every call.
            If NichtVCountHochzählen = nein Then
                If F8Gedrückt Then
                    For i As Integer = 0 To Verlauf.Count - 1
                        Verlauf(i) += 1
                    Next
                End If
                Verlauf.Add(Nummer.ToString)
                VCount = Verlauf.Count - 1
            End If
            NichtVCountHochzählen = nein
            Xk()
        Catch ex As Exception
            ' Any exception while rendering is treated as a broken database. A leftover import
            ' file is deleted, and the user is offered either a restore from the copy in
            ' pppSecurity or, if no copy exists, a split on the next start through Analyse.
            Dim ImportDatei As String = pppSecurity + "csvimport.daten"
            Dim AlterTitel As String = Text
            ' The window title is emptied while the message is open and is restored after the
            ' Yes/No answer.
            Text = ""
            If IO.File.Exists(ImportDatei) Then Kill(ImportDatei)
            If dBName.ToLower.EndsWith("csvimport.daten") Then
                Prompt = "Der Import in eine DB ist misslungen. Du findest aber eine Textfassung" + vbCrLf + _
                "in Deinem Editorordner vor. Ihr Name: CsvImport.txt"
                xf()
                MessageBox.Show(Prompt, "Information")
            Else
                Prompt = "Diese Datenbank ist beschädigt und kann nicht repariert werden!"
                ' The restore copy is looked up by the database's file name inside pppSecurity and
                ' copied over dBName with overwrite enabled.
                If IO.File.Exists(pppSecurity + My.Computer.FileSystem.GetFileInfo(dBName).Name) Then
                    Prompt += vbLf + "Soll die letzte funktionierende DB wieder hergestellt werden?"
                    Prompt += "Sie entstand vor der letzten Strg+S-sicherung."
                    Dim Antwort As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo)
                    Text = AlterTitel
                    If Antwort = DialogResult.Yes Then My.Computer.FileSystem.CopyFile(pppSecurity + My.Computer.FileSystem.GetFileInfo(dBName).Name, dBName, True)
                Else
                    Prompt += "Soll Die DB beim nächsten Start in Einzeldateien für Deine Analyse zerlegt werden?" + vbLf + _
                    "Vielleicht kannst Du dann die einzelnen Datensätze in eine neue DB wieder einfügen."
                    Dim Antwort As DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo)
                    Text = AlterTitel
                    If Antwort = DialogResult.Yes Then Analyse = True
                End If
            End If
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the extension text of the current field, Feld index Linie + Abfeld, in the modal texte
    ''' dialog and writes it back if the dialog reports a change. It refuses to run while
    ''' BackgroundWorker1 is busy.
    ''' </summary>
    Private Sub ZeigFeldErweiterung()
        If BackgroundWorker1.IsBusy Then
            Prompt = "Eine Aufgabe im Hintergrund läuft noch." + vbCrLf + _
            "Bitte nach 2 oder 3 Sekunden den Arbeitsschritt wiederholen!"
            mld.ShowDialog()
            Exit Sub
        End If

        fEAktiv = wahr : fHAktiv = nein
        ' Stored extensions use Chr(8) as a line break; here they are turned into vbLf and
        ' trailing whitespace is removed.
        DruckES = FeldErw(Linie + Abfeld).Replace(Chr(8), vbLf).TrimEnd
        Application.DoEvents()
        ' Takes the word around the first @ in the page text as the record's mail address for the
        ' dialog; with no @, pos is -1 and HolFokuswort decides the result.
        Dim pos As Integer = RDS.Text.IndexOf("@")
        ' EDK is cleared before the dialog so that only a request made during this dialog triggers
        ' EDKAuslösen at the end.
        EDK = nein
        HolFokuswort(RDS.Text, pos)
        MailAdresseAusDS = FokusWort
        AlleFeldersammeln()
        FeldNamenFürSerienBrief = KopfZeile.Substring(1)
        GeändertES = nein
        RDS.Visible = nein : Form1.TimerWartenBeep.enabled = nein
        ' ShowDialog fails on a form that is already visible, so texte is closed first.
        texte.Close()
        texte.ShowDialog()
        Timer1Status.enabled = wahr
        Xk() : DateiEinfügen.Close()
        ZuletztBesuchteDatei = dBName
        fEAktiv = nein
        If GeändertES Then
            Geändert = wahr
            ' One Replace pass is not enough for runs of spaces, because matches do not overlap:
            ' "ab   " & vbLf becomes "ab  " & vbLf. The loop therefore repeats until no space
            ' precedes a line feed.
            If LZAmZeilenendeI = 1 Then
                Do
                    DruckES = DruckES.Replace(" " + vbLf, vbLf)
                Loop Until Not DruckES.Contains(" " + vbLf)
            End If
            ' Turns line feeds back into Chr(8) so the stored extension has the same form that
            ' ZeigDs splits.
            FeldErw(Linie + Abfeld) = DruckES.Replace(vbLf, Chr(8))
        End If
        RDS.Visible = wahr
        RDS.Focus()
        Felderwechsel()
        If EDK Then EDKAuslösen()
    End Sub

    ''' <summary>
    ''' Splits record GMgnrDs the same way ZeigDs does, into GFelder for values and GFelderw for
    ''' extensions. Both arrays start as the full split, and only indices 0 to FMenge - 3 are
    ''' separated, so higher entries of GFelderw keep the unsplit field.
    ''' </summary>
    Private Sub ZerlegeGesuchtenMgnrDS()
        GFelder = Db(GMgnrDs).ToString.Split(Chr(7))
        GFelderw = Db(GMgnrDs).ToString.Split(Chr(7))
        For I As Integer = 0 To FMenge - 3
            Dim Pos As Integer = GFelder(I).ToString.IndexOf(Chr(8))

            If Pos <> -1 Then
                GFelderw(I) = GFelder(I).ToString.Substring(Pos + 1) 'Feld nach links löschen, bis Pos + 1
                GFelder(I) = GFelder(I).ToString.Remove(Pos) 'Feld ab Pos rechts löschen
            Else : GFelderw(I) = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each file in Dateiliste holds one prepared mail: address, subject
    ''' and body separated by Chr(7). Prompt, SchlussMld, cI and Erfolg are shared with the UI
    ''' handlers; cI and Erfolg are incremented here but not reset, and RunWorkerCompleted compares
    ''' them.
    ''' </summary>
    Private Sub BGMail_DoWork(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGMail.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim ComputedValue As Integer = 0
        Dim CounterI As Integer = 0
        Dim IntervallI As Integer = 5
        BgCounterI = 0 : BgFehlerI = 0 : BgFrequenz = 200
        ' BgTeilI spaces the wait beeps to about 20 per run. With 100 files it is 5, so beeps
        ' sound at files 1, 6, 11 and so on, starting at 240 Hz and rising by 40 Hz each time.
        ' Below 20 files, every file beeps.
        BgTeilI = Dateiliste.Count \ 20
        If Dateiliste.Count < 20 Then BgTeilI = 1
        Select Case Dateiliste.Count
            Case 2 : IntervallI = 50
            Case 3 : IntervallI = 33
            Case 4 : IntervallI = 25
            Case 5 : IntervallI = 20
            Case 6 : IntervallI = 17
            Case 7 : IntervallI = 14
            Case 8 : IntervallI = 12
            Case 9 : IntervallI = 12
            Case 10 : IntervallI = 10
            Case 11 : IntervallI = 11
            Case 12, 13 : IntervallI = 8
            Case 14, 15 : IntervallI = 7
            Case 16, 17 : IntervallI = 6
            Case 18, 19 : IntervallI = 6
        End Select
        BgTotalI = 0 : BgZählerI = 1
        SerienMailStringfürDM = ""
        For Each meinString As String In Dateiliste
            ' Cancellation is checked only at the start of each file, so a send in progress and
            ' its 4-second pause finish first.
            If worker.CancellationPending Then : e.Cancel = True : Exit Sub : End If
            BgCounterI += 1 : BGMail.ReportProgress(BgCounterI)
            If BgZählerI = BgCounterI Then : BgZählerI += BgTeilI
                If WartetonI = 1 Then
                    BgFrequenz += 40
                    Beep(BgFrequenz, 90)
                End If
            End If
            cI += 1
            Prompt = ""
            Dim SerienM As String = IO.File.ReadAllText(meinString.ToString)
            SerienM = SerienM.ToString.Replace(vbCr, vbCrLf)

            Dim Feld() As String = SerienM.ToString.Split(Chr(7))
            ' Only the text before the first space of the first field is used as the recipient.
            Dim fp As Integer = Feld(0).ToString.IndexOf(" ")
            If fp <> -1 Then
                Feld(0) = Feld(0).ToString.Substring(0, fp)
            End If
            AdressenSchwung(0) = Feld(0).ToString
            ' An empty address skips sending; Prompt stays empty, so the file is listed as a send
            ' error.
            If AdressenSchwung(0).ToString <> "" Then
                Try
                    MailSubjekt = Feld(1).ToString  '<--Betreff.
                    MailText = Feld(2).ToString '<--MailText
                    ' With SerienMailAktiv off, nothing is sent and every file is counted as an
                    ' error.
                    If SerienMailAktiv Then
                        Using mysmtp As New System.Net.Mail.SmtpClient
                        Dim newmail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage()
                        mysmtp.UseDefaultCredentials = False
                        mysmtp.Credentials = New System.Net.NetworkCredential(mBenutzername, mPasswort)

                        mysmtp.Port = mSMTPPort
                        ' Any non-blank mSSL value turns SSL on.
                        If mSSL.Trim = "" Then
                            mysmtp.EnableSsl = False
                        Else
                            mysmtp.EnableSsl = True
                        End If
                        mysmtp.Host = mSMTP
                        Using Mailerstellung As New System.Net.Mail.MailMessage
                        Mailerstellung.From = New System.Net.Mail.MailAddress(mEigeneMailadresse, mVorZuname.ToString)
                        Mailerstellung.To.Add(AdressenSchwung(0)) 'Empfängermailadresse
                        Mailerstellung.IsBodyHtml = nein
                        Dim Cl As String = ""
                        Mailerstellung.Subject = MailSubjekt : Cl = MailText
                        Mailerstellung.SubjectEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
                        Cl = Cl.Replace(vbLf, vbCrLf)
                        Dim a As String


                        ' Every top-level file in PpAAnlagenFürSerienmails is attached to every
                        ' mail of the run.
                        If My.Computer.FileSystem.GetFiles(PpAAnlagenFürSerienmails, FileIO.SearchOption.SearchTopLevelOnly, "*.*").Count > 0 Then
                            For Each a In My.Computer.FileSystem.GetFiles(PpAAnlagenFürSerienmails, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                                Dim AttachmentFile As New System.Net.Mail.Attachment(a, "application/octet-stream")
                                Mailerstellung.Attachments.Add(AttachmentFile)
                            Next
                        End If

                        Mailerstellung.Body = Cl
                        Mailerstellung.BodyEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
                        Mailerstellung.Headers.Add("X-Mailer", "Easys Version " + Application.ProductVersion.ToString)
                        Mailerstellung.Priority = System.Net.Mail.MailPriority.Normal
                        mysmtp.Timeout = 30000
                        ' Send blocks for up to the 30-second timeout. Any exception is swallowed
                        ' by the empty Catch, which leaves Prompt empty.
                        mysmtp.Send(Mailerstellung)
                        Prompt = "Mailversand erfolgreich."
                        Erfolg += 1
                        ' The jump leaves both Using blocks, which disposes the client and the
                        ' message, and skips the error line.
                        GoTo Versendet
                        End Using
                        End Using
                    End If
                Catch
                End Try
            End If
            If Prompt <> "Mailversand erfolgreich." Then
                SchlussMld &= "Mail Nummer " + cI.ToString + " an " + AdressenSchwung(0) + " Sendefehler!" + vbCrLf
            Else
            End If

Versendet:
            ' The pause runs after every file, whether it succeeded or not.
            Thread.Sleep(4000)	'Ruhe zwischen den Versendungen.

        Next
    End Sub

    ''' <summary>
    ''' Ignores the reported percentage and shows the shared counter as "n von total".
    ''' </summary>
    Sub BGMail_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGMail.ProgressChanged
        BGMailProgressbar.Text = BgCounterI.ToString + " von " + Dateiliste.Count.ToString
    End Sub

    Sub BGMail_RunWorkerCompleted(ByVal sender As Object, _
    ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles BGMail.RunWorkerCompleted
        BGMailCancel.Visible = nein : BGMailMld.Visible = nein : BGMailProgressbar.Visible = nein : TxtStatus.Visible = wahr
        LsvTab.Visible = wahr : LsvTab.Focus()
        SerienMailAktiv = nein
        ' Equal counts mean every file was sent, so any collected error lines are discarded.
        ' Otherwise the summary puts the attempted and successful counts before them.
        If cI = Erfolg Then
            SchlussMld = ""
        End If
        If SchlussMld = "" Then
            SchlussMld = "Alle Mails wurden erfolgreich versendet."
        Else
            SchlussMld = "Schlussmeldung für den Serienmailversand:" + vbCrLf + _
            "Anzahl gewählte Empfänger: " + cI.ToString + vbCrLf + _
            "Davon erfolgreich versendet: " + Erfolg.ToString + vbCrLf + vbCrLf + _
            "Folgende Probleme traten auf:" + vbCrLf + SchlussMld
        End If
        SupressSound = wahr
        ' One entry is stored for the whole run, with fields separated by Chr(7) and ended by
        ' Chr(6). Its subject, body and recipient come from the last file processed.
        SerienMailStringfürDM = MailSubjekt + Chr(7) + _
        "Von:         " + mEigeneMailadresse + Chr(7) + _
        "Gesendet am: " + Format(Now, "ddd. dd. MMM yyyy HH:mm:ss ").ToString + Chr(7) + _
        "An:          (Serienmail) " + AdressenSchwung(0).ToString + Chr(7) + _
   MailText + Chr(6)

        NeuenStringInDmSpeichern(pPDokumente + "gesendeteMails.esd", SerienMailStringfürDM) 'SerienMaildatenmanager
        Prompt = SchlussMld
        mld.ShowDialog()  'Schluss

    End Sub

    ''' <summary>
    ''' CancelAsync only sets CancellationPending. DoWork stops at its next per-file check, and
    ''' RunWorkerCompleted still runs.
    ''' </summary>
    Sub BGMailCancel_Click(sender As Object, e As EventArgs) Handles BGMailCancel.Click
        If BGMail.WorkerSupportsCancellation Then
            BGMail.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Shows the cancel and progress controls and starts BGMail; RunWorkerAsync throws if the
    ''' worker is already running. When Jaws is set, a Say command announces that sending is in
    ''' progress.
    ''' </summary>
    Sub BgMailStarten()
        TxtStatus.Visible = nein : Prompt = "" : BGMailCancel.Visible = wahr : BGMailCancel.Focus()
        BGMailMld.Visible = wahr : BGMailProgressbar.Visible = wahr
        BGMail.RunWorkerAsync()
        If Jaws Then
            jQuassel = "MailversandLäuft..."
            JawsBefehl("Say(" + jQuassel + ",0,0)")
        End If

    End Sub

End Class
