' Handles the IMAP side of the mail form: listing IMAP account files, loading a server folder into
' a list, marking and hiding mails, renaming folders and storing a composed mail on the server.
' Each server action opens its own ImapClient from the loaded account fields mPop, mPopPort,
' mBenutzername and mPasswort, with automatic authentication and SSL. LstImap and anzahlImap are
' parallel by index, and the UIDs in IDl (marked) and IDlKill (hidden) refer to the folder that
' ZeigeImapMails loaded, which clears both. Messages reach the user by setting Prompt before
' showing mld.
Imports S22.Imap
Imports System.IO
Imports System.Security.Cryptography
Imports S22.Imap.ImapClient
Imports OpenPop.Mime

Partial Public Class mails
    Inherits System.Windows.Forms.Form


    Private Sub ZeigeImapKontenListe()
        ImapKontenzeigen = False
        tv.Visible = False
        LstKonten.Items.Clear()
        With My.Computer.FileSystem
            ' Only account files ending in ".imap" count as IMAP accounts; with none, the form
            ' closes after the hint.
            For Each File As String In Kontodateien("*.imap")
                Me.LstKonten.Items.Add(.GetFileInfo(File).Name)
            Next
        End With
        If LstKonten.Items.Count = 0 Then
            Prompt = "Du hast noch kein Imap-Konto eingerichtet!" & vbCrLf _
                     & "Das geht genau so wie bei einem pop3 konto." & vbCrLf _
                     & "Dem Kontennamen musst du allerdings die Erweiterung " & Chr(34) & ".imap" & Chr(34) & " geben!"
            mld.ShowDialog() : Close() : Exit Sub
        End If
        ImapAktiv = True
        lsvOrdner.Visible = False
        LstKonten.SelectedIndex = 0
        LstKonten.Visible = True
        LstKonten.Focus()
    End Sub

    Private Sub SvrOrdnerUmbenennen()
        'Umbennung nur bei Online-Status möglich
        If Not OnlineStatus Then Exit Sub
        ImapOrdnerEasy = tv.SelectedNode.Name
        'Die Systemordner dürfen nicht umbenannt werden!
        If ImapGesperrteOrdner.ToUpper.Contains(tv.SelectedNode.Text.ToUpper) Then
            Prompt = "Folgende Ordner können nicht umbenannt werden:" & vbCrLf _
                & "Ordner für den Posteingang (Inbox)" & vbCrLf _
                & "Ordner für Deine Entwürfe (DRAFTS)" & vbCrLf _
                & "Ordner für die gelöschten Mails (Papierkorb, Trash, Deleted Messages)" & vbCrLf _
                & "Ordner für deine gesendeten Mails (GesendeteMails, Sent, Gesendete Objekte!"
            mld.ShowDialog() : Exit Sub
        End If
        'Eingabe des Ordnername vorbereiten
        EingabeES = "        Ordnername: "
        ' EingabeES serves both as the dialog's label going in and as the typed text coming back.
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim.ToUpper : Prompt = ""
        If EingabeES = "ENTWÜRFE" Then EingabeES = "ENTWUERFE"
        Dim aa As Integer = EingabeES.Length - 1
        ' Every character must be A–Z or 0–9. For example, "ALT-2" stops at the hyphen and only
        ' the first offending character is reported. An empty input passes this loop.
        For n As Integer = 0 To aa
            If Not "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".
                Contains(EingabeES.Substring(n, 1).ToUpper) Then
                Prompt = "Im ordnernamen sind nur die Zeichen " & "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789" & " erlaubt"
                Exit For
            End If
        Next
        If Prompt <> "" Then Prompt &= "!" : mld.ShowDialog() : Exit Sub

        'Hier wird der Eingabetext als Ordnername auf dem Server übergeben und 
        'so der Ordner erstellt
        Using client As New S22.Imap.ImapClient(mPop, Val(mPopPort), _
                 mBenutzername, mPasswort, AuthMethod.Auto, True)
            Try
                ' An empty name or a cancelled dialog leaves the server unchanged.
                If EingabeES <> "" And WortEingabe.DialogResult <> DialogResult.Cancel Then
                    client.RenameMailbox(ImapOrdnerEasy, EingabeES)
                    'Nun wird die Anzeige des Servers aktualisiert
                    SvrOrdner = client.ListMailboxes.ToArray
                End If
            Catch
                Prompt = ErrorToString() : mld.ShowDialog()
            End Try
            client.Dispose()
        End Using
        'Hier endet das Umbenennen auf dem Server
    End Sub

    Private Sub TimerImapMailVerschieben_Tick(sender As Object, e As EventArgs) Handles TimerImapMailVerschieben.Tick
    End Sub

    Private Sub ImapMailAufServerSpeichern(Wo As String)
        If Wo = "" Then
            Prompt = "Es fehlt der Ordner ""Entwürfe"" oder ""GesendeteMails"". Speicherung nicht möglich!"
            mld.ShowDialog() : Exit Sub
        End If

        'Nacheinander die Inhalte der Konto bezogenen Felder in Variable speichern
        'Soll-Konto laden
        LadeKonto(ImapKonto) 'Konto-Daten laden
        'Inhalt der RichtextBoxen speichern
        Prompt = RtfBody.Text
        ' CcDurchgang is true only during the Cc call, so that call alone runs with it set. It is
        ' reset before anything else prepares addresses.
        AdresseVorbereiten(RtfAn.Text)
        CcDurchgang = True
        AdresseVorbereiten(RtfCc.Text)
        CcDurchgang = False
        BetrefffeldInhalt = RtfBetreff.Text
        Using client As New S22.Imap.ImapClient(mPop, Val(mPopPort), _
                 mBenutzername, mPasswort, AuthMethod.Auto, True)
            Dim message As Net.Mail.MailMessage = CreateSimpleMessage()
            ' The mail is stored in folder Wo with the seen flag set, so it does not show up as
            ' unread.
            client.StoreMessage(message, True, Wo)
            client.Dispose()
        End Using
    End Sub

    Private Sub ImapMailOptischLöschen()
        Dim n As Integer = LstImap.SelectedIndex
        ' The new selection stays at the same index, or moves back one when the last entry goes.
        ' For example, with 3 entries and index 2 removed, index 1 is selected.
        If n + 1 = LstImap.Items.Count Then n -= 1
        Dim num As Integer = LstImap.SelectedIndex
        ' The UID is only queued in IDlKill; removing it from anzahlImap and LstImap at the same
        ' index keeps the two lists aligned.
        IDlKill.Add(anzahlImap.Item(num))
        anzahlImap.RemoveAt(num)
        LstImap.Items.RemoveAt(num)
        If LstImap.Items.Count > 0 Then LstImap.SelectedIndex = n
    End Sub

    Private Sub ImapMarkiereMail()
        QuellOrdnerImap = tv.SelectedNode.Name
        ImapUid = anzahlImap(LstImap.SelectedIndex)
        IstOkay = False
        ' Toggles the mail's UID in IDl: a found UID is removed, an absent one is added.
        For Each pr As UInt32 In IDl
            If pr = ImapUid Then
                IstOkay = True
                ' Leaving the loop right after Remove is required, because enumerating a List
                ' after changing it throws.
                IDl.Remove(ImapUid) : Exit For
            End If
        Next
        If Not IstOkay Then IDl.Add(ImapUid) : xM()
    End Sub

    Private Sub ZeigeImapMails()
        If Not OnlineStatus Then Exit Sub
        IDl.Clear()
        IDlKill.Clear()
        LstImap.Items.Clear()
        ImapOrdnerEasy = tv.SelectedNode.Name 'Ordnername merken

        ' The progress label gets focus so the wait message is announced before the blocking
        ' fetch.
        BrailleMeldung_MomentBitte()
        LblProgress.Text = "Moment bitte"
        LblProgress.Visible = True
        LblProgress.AccessibleName = "Moment bitte"
        LblProgress.Focus()

        ' A value of 0 fetches without attachments, and any other value fetches with them.
        If ImapAnlagenZeigenI = 0 Then
            ImapHoleMails()
        Else
            ImapHoleMailsMitAnlagen()
        End If
        LblProgress.Visible = False
        JawsBefehl("BrailleClearMessage ()")


        If LstImap.Items.Count > 0 Then
            tv.Visible = False : LstImap.Visible = True
            LstImap.SelectedIndex = 0 : LstImap.Focus() : Xk()
        Else
            xf() 'ordnerbezogenen Makro/Kommando lesen...
        End If
    End Sub

End Class
