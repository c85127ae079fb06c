Imports System.IO
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports OpenPop.Mime

Partial Public Class mails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the mail: header fields, the text part in RtfBody (or the HTML part in WebBrowser1 when
    ''' there is no text part or LinksGehenNicht is set) and the attachment names in LstAnlagen. With
    ''' AnlagenSpeichern the attachments are written to PpAAnlagen under free names (renamed ones are
    ''' collected in Prompt), with NurÖffnen as well to PppTmp under their own names.
    ''' </summary>
    Private Sub DisplayMessage(m As Message)
        HolDateinamen()
        Dim h = m.Headers
        KopfSetzen(h.From.DisplayName, h.From.Address, h.DateSent.ToLocalTime.ToString("ddd. dd. MMM yyyy HH:mm:ss"),
                   String.Join("; ", h.To.Select(Function(a) a.Address)), String.Join("; ", h.Cc.Select(Function(a) a.Address)), h.Subject,
                   If(h.ReplyTo Is Nothing, "", h.ReplyTo.Address), h.MessageId, String.Join(" ", h.References.Select(Function(r) "<" & r & ">")))
        EingepackteMailadresse = If(h.UnknownHeaders("Delivered-To"), "")
        lBestätAdresse = String.Join("; ", h.DispositionNotificationTo.Select(Function(a) a.Address))
        ZTo = If(File.Exists(AktPfad & Delname), File.ReadAllText(AktPfad & Delname), "")
        Dim t = m.FindFirstPlainTextVersion, w = m.FindFirstHtmlVersion
        RtfBody.ReadOnly = True
        If w IsNot Nothing And (t Is Nothing Or LinksGehenNicht) Then
            File.WriteAllText(Ppp & mHtml, w.GetBodyAsText, System.Text.Encoding.UTF8)
            RtfBody.Visible = False : WebBrowser1.Navigate(Ppp & mHtml) : WebBrowser1.Visible = True
        Else
            WebBrowser1.Visible = False : RtfBody.Text = If(t Is Nothing, "", t.GetBodyAsText) : RtfBody.Visible = True
        End If
        LinksGehenNicht = False
        LstAnlagen.Items.Clear()
        If AnlagenSpeichern Then Prompt = ""
        For Each Anl In m.FindAllAttachments()
            Dim n = Path.GetFileName(Anl.FileName)
            If AnlagenSpeichern And NurÖffnen Then
                Anl.Save(New FileInfo(PppTmp & n))
            ElseIf AnlagenSpeichern Then
                n = n.Replace(":", ".")
                Dim neu = n, z = 0
                While File.Exists(PpAAnlagen & neu)
                    z += 1 : neu = Path.GetFileNameWithoutExtension(n) & "." & z & Path.GetExtension(n)
                End While
                If neu <> Anl.FileName Then Prompt &= neu & vbCrLf
                n = neu : Anl.Save(New FileInfo(PpAAnlagen & n))
            End If
            LstAnlagen.Items.Add(n)
        Next
        LblAnlagen.Text = HAnlagen
        LstAnlagen.Visible = LstAnlagen.Items.Count > 0 : LblAnlagen.Visible = LstAnlagen.Visible
    End Sub

    ''' <summary>The header fields of a received mail (POP3 or IMAP) and Kopfdaten built from them.</summary>
    Private Sub KopfSetzen(vName As String, vAdr As String, Datum As String, An As String, Cc As String, Betr As String, Antwort As String, MsgId As String, Refs As String)
        Von = (vName & " <" & vAdr & ">").Trim
        SendeDatum = Datum : GesendetAn = An & vbCrLf : GesendetCC = Cc : betreff = Betr
        ReplyAdresse = Antwort : MsgIdDerAngekommenenMail = If(MsgId, "") : RefString = Refs
        Kopfdaten = "Von:         " & Von & vbCrLf & "Gesendet am: " & SendeDatum & vbCrLf & "An:          " & GesendetAn &
            If(Cc = "", "", HCC & Cc & vbCrLf) & "Betreff:     " & betreff & "<br><br>"
    End Sub

    ''' <summary>The sub-folders of Pfad (ending in a separator) as Pfad &amp; name, whatever separator the system returns,
    ''' in name order as Windows gives them: the callers take the inbox's index in this order for the sorted folder list.</summary>
    Private Function Unterordner(Pfad As String) As IEnumerable(Of String)
        Return My.Computer.FileSystem.GetDirectories(Pfad).Select(Function(d) Pfad & Path.GetFileName(d)).OrderBy(Function(d) d)
    End Function

    Private Sub HolDateinamen()
        Delname = If(LsvMailIndex >= 0 And LsvMailIndex < LSVShadow.Items.Count, LSVShadow.Items(LsvMailIndex).Text, "")
    End Sub

    Private Sub GibtEsAnlagen()
        AnlagenVorhanden = LstAnlagen.Items.Count > 0
        AnlagenKette = ""
        If AnlagenVorhanden Then AnlagenKette = FAWB & String.Join(Chr(7), LstAnlagen.Items.Cast(Of Object)) & Chr(7) & Chr(7)
    End Sub

    Private Sub LöscheDieAnlage()
        If LstAnlagen.SelectedIndex >= 0 Then LstAnlagen.Items.RemoveAt(LstAnlagen.SelectedIndex)
        If LstAnlagen.Items.Count > 0 Then LstAnlagen.SelectedIndex = 0 : Exit Sub
        LstAnlagen.Visible = False : LblAnlagen.Visible = False
        RtfBody.Focus()
    End Sub

    Private Sub FelderFürDasMailschreibenEinschalten()
        lsvOrdner.Visible = False : LsvMails.Visible = False : LsvThemen.Visible = False
        WebBrowser1.Visible = False : LstImap.Visible = False : tv.Visible = False
        For Each c As Control In New Control() {TxtAn, RtfAn, TxtCc, RtfCc, TxtBcc, RtfBcc, TxtBetreff, RtfBetreff, LstWichtig, ChkLesBestätigung, RtfBody}
            c.Visible = True
        Next
        RtfAn.Text = "" : RtfCc.Text = "" : RtfBcc.Text = "" : RtfBetreff.Text = "" : RtfBody.Text = ""
        LadeMailadressen()
        LstKonten.Visible = Not ImapAktiv
        LstWichtig.SelectedIndex = 1 : ChkLesBestätigung.Checked = False
        RtfBody.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Hides the compose fields. Back in a mail list the body stays; a mail written from the folder
    ''' view returns to it (IMAP callers go back to their list themselves).
    ''' </summary>
    Private Sub FelderFürDasMailschreibenAusschalten()
        For Each c As Control In New Control() {TxtAn, RtfAn, TxtCc, RtfCc, TxtBcc, RtfBcc, TxtBetreff, RtfBetreff, LstWichtig, ChkLesBestätigung, LstKonten}
            c.Visible = False
        Next
        RtfBody.ReadOnly = True
        If LsvMails.Visible Then Exit Sub
        RtfBody.Visible = False : RtfBody.Text = ""
        LstAnlagen.Items.Clear() : LstAnlagen.Visible = False : LblAnlagen.Visible = False
        AktionNeueMailSchreiben = False
        If Not ImapAktiv Then OrdnerAnsicht()
    End Sub

    ''' <summary>LstKonten: the POP3 accounts in name order. Lsv: "Vorname Zuname address" of each contact with a mail address.</summary>
    Private Sub LadeMailadressen()
        LstKonten.Items.Clear()
        For Each k In Kontodateien("*.konto")
            LstKonten.Items.Add(My.Computer.FileSystem.GetFileInfo(k).Name)
        Next
        LadeKontakte()
        Lsv.Items.Clear()
        For i = 0 To kTotal
            If kMail(i) <> "" Then Lsv.Items.Add((kVorname(i) & " " & KZuname(i)).Trim & " " & kMail(i))
        Next
    End Sub

    Private Sub GoogleSuche()
        HolFokuswort(RtfBody.Text, RtfBody.SelectionStart)
        If RtfBody.SelectionLength > 0 Then FokusWort = RtfBody.SelectedText
        FokusWort = SuchMaschinenHP & "search?q=" & FokusWort
        Gießkanne(FokusWort)
    End Sub

    Private Sub FügeTbsDirektEin()
        Dim akt = RtfBody.SelectionStart
        HolFokuswort(RtfBody.Text, akt)
        If FokusWort <> "" And Not RtfBody.ReadOnly Then
            akt -= FokusWort.Length
            HoleTBSAusDatei()
            If Prompt <> "" Then
                RtfBody.Text = RtfBody.Text.Remove(akt, FokusWort.Length).Insert(akt, Prompt)
                RtfBody.SelectionStart = akt + Prompt.Length
                Xk()
                Exit Sub
            End If
        End If
        xf()
    End Sub

    Private Sub FügeTextEin()
        If RtfBody.ReadOnly Then xf() : Exit Sub
        Dim S = RtfBody.SelectionStart
        RtfBody.Text = RtfBody.Text.Insert(S, DruckES)
        RtfBody.SelectionStart = S + DruckES.Length
    End Sub

    ''' <summary>The mail of the compose fields as ImapMailAufServerSpeichern prepared them (AdressenSchwung, AdressenSchwungCc, BetrefffeldInhalt, body in Prompt).</summary>
    Private Function CreateSimpleMessage() As MailMessage
        Dim m As New MailMessage With {.From = New MailAddress(mEigeneMailadresse, mVorZuname), .Subject = BetrefffeldInhalt.Trim, .Body = Prompt}
        For i = 0 To MaxAdr : m.To.Add(AdressenSchwung(i)) : Next
        For i = 0 To MaxAdrCc : m.CC.Add(AdressenSchwungCc(i)) : Next
        Return m
    End Function

    ''' <summary>The text of the HTML view: of the page's first element, or of the second when that has
    ''' fewer than 10 characters. Mono's WebBrowser has no engine and no Document (nor Url, nor a print
    ''' dialog): the text is then taken from the page file the view shows (mail.html), without its tags.</summary>
    Private Function HtmlText() As String
        If WebBrowser1.Document IsNot Nothing Then
            HtmlText = WebBrowser1.Document.All.Item(0).InnerText
            If HtmlText.Length < 10 And WebBrowser1.Document.All.Count > 0 Then HtmlText = WebBrowser1.Document.All.Item(1).InnerText
            Exit Function
        End If
        Dim h = Regex.Replace(File.ReadAllText(Ppp & mHtml), "<(head|script|style)\b[\s\S]*?</\1\s*>", "", RegexOptions.IgnoreCase)
        h = Regex.Replace(h, "<br\s*/?>|</(p|div|h\d|li|tr)\s*>", vbCrLf, RegexOptions.IgnoreCase)
        Return Net.WebUtility.HtmlDecode(Regex.Replace(h, "<[^>]*>", "")).Trim
    End Function
End Class
