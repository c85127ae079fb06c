' Runs one file job on a background worker while this form shows a status line: copy, move,
' delete, folder copy, move or delete, zipping, network upload or download, or a word check of
' TmpES. Which job runs is decided by shared global flags, and the items to work on come from the
' shared Dateiliste. Shown picks the status text and clicks Starten, which starts
' BackgroundWorker1. DoWork calls TimeConsumingOperation, which handles and removes one entry of
' Dateiliste per pass. Stoppen asks for a stop by setting WorkerSupportsCancellation, which the
' work loop reads between entries. RunWorkerCompleted writes the summary into Prompt, restores the
' Jaws setting and closes the form.
Imports System.ComponentModel
Imports System.Threading
Imports Ionic.Zip

Public Class kopieren

    ''' <summary>
    ''' Set to True at the start of each pass and to False by Stoppen; nothing in this class reads
    ''' it afterwards.
    ''' </summary>
    Dim blSuccess As Boolean
    ''' <summary>
    ''' Holds the Jaws value from before the run, because the loop turns Jaws off after the first
    ''' entry and must turn it back on.
    ''' </summary>
    Dim JawsStatus As Boolean
    ''' <summary>
    ''' Status text chosen in Shown; the work loop uses it as the fixed prefix for the per-file
    ''' announcement.
    ''' </summary>
    Dim Melde As String = ""
    ''' <summary>
    ''' Becomes True only after the last entry of Dateiliste is handled, and then blocks a second
    ''' run in the same form instance.
    ''' </summary>
    Dim result As Boolean
    ''' <summary>
    ''' Set only by Stoppen.
    ''' </summary>
    Dim UserAbbruch As Boolean
    ''' <summary>
    ''' Status texts for each job; Shown chooses one of them for Melde.
    ''' </summary>
    Const WD As String = " Datei wird heruntergeladen "
    Const WDViele As String = " Dateien werden heruntergeladen"
    Const WDel As String = " Löschen läuft "
    Const WK As String = " Kopieren läuft "
    Const Wl As String = " Upload läuft "
    Const Wv As String = " Verschieben läuft "
    Const wZ As String = " Zippen läuft "



    ''' <summary>
    ''' Starts on the worker thread with the argument 60000 from Starten_Click and passes it on as
    ''' sleepPeriod.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        '' Do some time-consuming work on this thread.
        Dim threadParameters As Integer
        threadParameters = CInt(Fix(e.Argument))
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' CType(True, Integer) is -1 in VB, so after a finished run Cancel becomes True as well;
        ' only an early error exit or the word check returns 0.
        e.Cancel = (0 <> TimeConsumingOperation(worker, threadParameters))
        ' Stoppen sets this flag, so it means that a stop was asked for, and the result is then
        ' always reported as cancelled.
        If worker.WorkerSupportsCancellation Then
            threadParameters = 0
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread once the work is over, whether it finished, stopped or failed. It does
    ''' not read e.Cancelled or e.Error; outcomes arrive through shared globals such as KopierFehler
    ''' and CountES.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        If (UserAbbruch) Then
        End If
        Stoppen.Visible = False
        ' Upload and zip jobs leave Prompt as it is, so the count summary appears only for copy,
        ' move, delete and download jobs.
        If BitteHochladen = False And BitteZippen = False And BitteDateienZippen = False Then
            Prompt = CountES.ToString & " Elemente kopiert bzw. verschoben!" & vbNewLine & IdentischES.ToString & " Dateien waren identisch."
        End If
        ' Restores Jaws even when the worker left through the error label, where it was not
        ' restored.
        Jaws = JawsStatus
        Me.Close()

    End Sub


#Disable Warning IDE1006 ' Benennungsstile
    ''' <summary>
    ''' Does the whole job and returns the result as an Integer. Any runtime error jumps to Md,
    ''' which sets KopierFehler, puts the message and the problem path into EingabeES and returns 0.
    ''' The function must not update controls directly, because it runs on the worker thread.
    ''' </summary>
    Friend Function TimeConsumingOperation(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal sleepPeriod As Integer) As Integer
#Enable Warning IDE1006 ' Benennungsstile


        Dim dat As String = ""
        On Error GoTo md

        If result Then
            Exit Function
        End If

        ' Captured once so the file name added for folder jobs does not pile up on later entries.
        Dim tempStringChef As String = Melde

' Every later entry comes back here by GoTo weiter, so a stop request is checked once before each
' entry.
weiter:
        Do While bw.WorkerSupportsCancellation = False


            blSuccess = True

            ' Word check: TmpES is rewritten into EingabeES. Each token found in Rsk (upper-cased)
            ' is kept in the form that matched, and each unknown token is logged and kept
            ' unchanged.
            If ÄÖÜAktiv Then
                Dim T1 As Single
                Dim UnbekanntesWort As String = ""
                T1 = CType(DateAndTime.Timer, Single)
                Prompt = ""
                ' Punctuation is padded with spaces so it splits off as its own token. Example:
                ' "Hallo, Welt" becomes "Hallo ,  Welt", giving the tokens "Hallo", ",", "" and
                ' "Welt".
                TmpES = TmpES.Replace("-", " - ")
                TmpES = TmpES.Replace("(", " ( ")
                TmpES = TmpES.Replace(")", " ) ")
                TmpES = TmpES.Replace("=", " = ")
                TmpES = TmpES.Replace(".", " . ")
                TmpES = TmpES.Replace(",", " , ")
                TmpES = TmpES.Replace("!", " ! ")
                TmpES = TmpES.Replace("?", " ? ")
                TmpES = TmpES.Replace(";", " ; ")
                Dim WorteArray As Array = TmpES.Split(" ")
                EingabeES = ""
                Dim anzWorte As Integer = WorteArray.Length - 1
                Dim AktWort As String = ""
                Dim zählWorte As Integer = 0
                IstOkay = False
                For i As Integer = 0 To anzWorte
                    Dim OriginalWort As String
                    Dim SuchIndex As Integer
                    Dim Wurdeschon As Boolean
                    zählWorte += 1
                    ' Xk is called once per 2500 tokens.
                    If zählWorte = 2500 Then
                        Xk()
                        zählWorte = 0
                    End If
                    AktWort = WorteArray(i).ToString
                    ' Tokens shorter than 2 or longer than 30 characters, such as punctuation and
                    ' empty tokens, skip the check but are still appended to the output.
                    If AktWort.Trim().Length < 2 Or AktWort.Trim.Length > 30 Then GoTo naechstes
                    If AktWort.StartsWith("#") Then GoTo naechstes
                    If AktWort.EndsWith("%") Then GoTo naechstes
                    OriginalWort = AktWort
                    IstOkay = False
                    Wurdeschon = False
' The lookup runs up to three times. First it tries the word as written. Then it replaces ae, oe
' and ue with umlauts, so "Gruesse" becomes "Grüsse". Then it also replaces ss with ß, so it
' becomes "Grüße".
Prüfe:
                    SuchIndex = Rsk.IndexOf(AktWort.ToUpper)
                    If SuchIndex >= 0 Then
                        IstOkay = True
                    End If
                    If IstOkay = False And Wurdeschon = False Then
                        AktWort = AktWort.Replace("ae", "ä")
                        AktWort = AktWort.Replace("AE", "Ä")
                        AktWort = AktWort.Replace("Ae", "Ä")
                        AktWort = AktWort.Replace("oe", "ö")
                        AktWort = AktWort.Replace("OE", "Ö")
                        AktWort = AktWort.Replace("Oe", "Ö")
                        AktWort = AktWort.Replace("ue", "ü")
                        AktWort = AktWort.Replace("UE", "Ü")
                        AktWort = AktWort.Replace("Ue", "Ü")
                        Wurdeschon = True
                        GoTo Prüfe
                    End If
                    If Wurdeschon And IstOkay = False Then
                        AktWort = AktWort.Replace("ss", "ß")
                        SuchIndex = Rsk.IndexOf(AktWort.ToUpper)
                        If SuchIndex >= 0 Then
                            IstOkay = True
                            GoTo naechstes
                        End If
                    End If
                    ' Only a word that fails all three tries is logged, and the output gets the
                    ' original spelling back.
                    If IstOkay = False Then
                        UnbekanntesWort &= OriginalWort & vbNewLine
                        AktWort = OriginalWort
                    End If
naechstes:
                    EingabeES = EingabeES & AktWort.ToString & " "
                Next i
                Application.DoEvents()
                ' Undoes the padding. The example gives "Hallo ,  Welt ", which becomes "Hallo,
                ' Welt " with a trailing space.
                EingabeES = EingabeES.Replace(" - ", "-")
                EingabeES = EingabeES.Replace(" ( ", "(")
                EingabeES = EingabeES.Replace(" ) ", ")")
                EingabeES = EingabeES.Replace(" = ", "=")
                EingabeES = EingabeES.Replace(" . ", ".")
                EingabeES = EingabeES.Replace(" , ", ",")
                EingabeES = EingabeES.Replace(" ! ", "!")
                EingabeES = EingabeES.Replace(" ? ", "?")
                EingabeES = EingabeES.Replace(" ; ", ";")

                ' The file is overwritten on each check, so it lists only the words from this run.
                IO.File.WriteAllText(ppEditor & "nichterkannteWorte.txt", UnbekanntesWort)
                Dim T2 As Single
                T2 = CType(DateAndTime.Timer, Single)
                Prompt = "Überprüfung beendet. " & vbNewLine & "Benötigte Zeit in Sekunden: " & (T2 - T1).ToString & vbNewLine & "Eine Liste der nichterkanntenworte findest du im Editor."

                Return CType(result, Integer)    '' Ende der Funktion

            Else

                ' The current entry is always the first one left in Dateiliste, because each entry
                ' is removed at Weiter1 after it is handled.
                dat = Dateiliste(0)

            End If

            ' Any path containing desktop.ini is skipped without action but is still removed from
            ' the list.
            If dat.ToString.ToLower.Contains("desktop.ini") Then
            Else
                '' es geht weiter
                If NurExeMp3PdfZipMöglich Then
enr:
                    Dim k As Integer = dat.LastIndexOf(".")
                    If k = -1 Then
                        GoTo Weiter1
                    End If

                    If (" .aom .asmx .asp .aspx .atom .cdx .cer .cfc .cfm .cfml .cgz .csn .csr .db .dochtml .docmhtml .frm .htc .htm .html .iis .js .jsf .jsp .lasso .master .mht .mso .php .php3 .php4 .php5 .ppthtml .pptmhtml .psp .scp .sht .shtm .shtml .ssi .stl .stm .stm .tpl .vtm .vtml .xhtml .xlshtml .xlsmhtml .xlthtml").Contains(" " & dat.Substring(k).ToLower & " ") = False Then
                        McMitZählen += FileSystem.FileLen(dat.ToString)
                        If McMitZählen > CloudGröße Then
                            GoTo Weiter1
                        End If
                    Else
                        GoTo Weiter1
                    End If
                End If

                If OrdnerSammeln = False Then
                    Melde = tempStringChef
                Else
                    Melde = tempStringChef & dat.ToString.Substring((dat.LastIndexOf("\") + 1))
                End If
                ' Before it is spoken, Melde has the listed suffixes removed, and commas and
                ' spaces become line feeds.
                If Jaws = True Then
                    Dim Mld As String = Melde
                    Mld = Mld.Replace(" smv1", "")
                    Mld = Mld.Replace(",", vbLf)
                    Mld = Mld.Replace(".smv", "")
                    Mld = Mld.Replace(" ", vbLf)
                    JawsBefehl("Say(" & Mld & ",0,0)")
                End If
                ' Zips every remaining entry into one archive at the path in EingabeES and empties
                ' the list, so the loop ends after this pass. With a password set, the archive
                ' uses WinZip AES-256.
                If BitteDateienZippen Then
                    Using zip1 As ZipFile = New ZipFile()
                        While Dateiliste.Count > 0
                            If ZipPasswort <> "" Then
                                zip1.Password = ZipPasswort
                                zip1.Encryption = EncryptionAlgorithm.WinZipAes256
                            End If
                            zip1.AddFile(Dateiliste(0).ToString)
                            Dateiliste.Remove(Dateiliste(0))
                        End While
                        zip1.Save(EingabeES)
                        zip1.Dispose()
                    End Using


                Else
                    ' Copies the folder in entry 0 to the path in entry 1 and overwrites what is
                    ' there; the list is then cleared.
                    If BitteOrdnerkopieErstellen Then
                        My.Computer.FileSystem.CopyDirectory(dat, Dateiliste(1), True)
                        Dateiliste.Clear()

                    Else
                        ' Same as the file zip, but each entry is added as a folder with its
                        ' contents.
                        If BitteZippen Then
                            Using zip1 As ZipFile = New ZipFile()
                                While Dateiliste.Count > 0
                                    If ZipPasswort <> "" Then
                                        zip1.Password = ZipPasswort
                                        zip1.Encryption = EncryptionAlgorithm.WinZipAes256
                                    End If

                                    zip1.AddDirectory(Dateiliste(0).ToString) ' nicht AddEntry
                                    Dateiliste.Remove(Dateiliste(0))
                                End While

                                zip1.Save(EingabeES)
                                zip1.Dispose()
                            End Using
                        Else
                            ' Folder jobs: delete permanently, or copy or move into AktPfad under
                            ' the folder's own name. Anhang keeps the leading separator, so
                            ' "C:\a\b" becomes AktPfad & "\b".
                            If OrdnerSammeln = True Then
                                If OrdnerLöschenBool Then
                                    My.Computer.FileSystem.DeleteDirectory(dat, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                                    CountES += 1
                                Else
                                    Dim Anhang As String = dat.Substring(dat.LastIndexOfAny("\/"))
                                    If Ausgeschnitten = False Then
                                        My.Computer.FileSystem.CopyDirectory(dat, AktPfad & Anhang, True)
                                    Else
                                        My.Computer.FileSystem.MoveDirectory(dat, AktPfad & Anhang, True)
                                    End If
                                    CountES += 1
                                End If
                            Else
                                If Ausgeschnitten Then
                                    ' Example: if a.txt is already in PppPapierkorb, the target
                                    ' gets one KopieVon prefix; if that name exists too, the
                                    ' prefix is added again until the name is free.
                                    If LöschOderMoveDatei Then
                                        ' Deletion is done by moving the file into PppPapierkorb. A file
                                        ' of the same name there stays; the new one gets "Kopie von ".
                                        Dim Ziel As String = PppPapierkorb & My.Computer.FileSystem.GetFileInfo(dat).Name
                                        While IO.File.Exists(Ziel)
                                            Ziel = PppPapierkorb & DateiEinfügen.KopieVon & Ziel.Substring(PppPapierkorb.Length)
                                        End While
                                        My.Computer.FileSystem.MoveFile(dat, Ziel, True)
                                        CountES += 1
                                    Else
                                        My.Computer.FileSystem.MoveFile(dat, NichtSieSelbst(dat, AktPfad & My.Computer.FileSystem.GetFileInfo(dat).Name), True)
                                        CountES += 1
                                    End If
                                Else
                                    ' Not moving, so this delete is permanent. Load sets
                                    ' Ausgeschnitten False for entries already inside
                                    ' PppPapierkorb, so those end up here.
                                    If LöschOderMoveDatei Then
                                        My.Computer.FileSystem.DeleteFile(dat)
                                        CountES += 1
                                    Else
                                        If BitteRunterladen Then
                                            ' Here dat is a name relative to the address in
                                            ' EingabeES. The call overwrites the local file, shows
                                            ' no UI and uses a 30000 ms timeout.
                                            My.Computer.Network.DownloadFile((EingabeES & dat.ToString), ppDownloads & dat.ToString, FtpCloudBN, FtpCloudPW, False, 30000, True)
                                            CountES += 1
                                        Else
                                            If BitteHochladen Then
                                                ' Uploads to EingabeES plus the file name. In cloud
                                                ' mode, spaces become underscores and a line with
                                                ' name, size and last write time is added to
                                                ' ErfolgreicherMcUpload.
                                                If NurExeMp3PdfZipMöglich = False Then
                                                    My.Computer.Network.UploadFile(dat, (EingabeES & My.Computer.FileSystem.GetFileInfo(dat).Name), FtpBenutzerVariable, FtpPasswortVariable)
                                                Else
Mächtig:
                                                    Dim ListenName As String = My.Computer.FileSystem.GetFileInfo(dat).Name
                                                    ListenName = ListenName.Replace(" ", "_")
                                                    My.Computer.Network.UploadFile(dat, (EingabeES & ListenName), FtpCloudBN, FtpCloudPW)
                                                    ErfolgreicherMcUpload &= ListenName & "  " & FileSystem.FileLen(dat) & "  " & FileIO.FileSystem.GetFileInfo(dat).LastWriteTime & vbNewLine
                                                End If
                                            Else
                                                FileIO.FileSystem.CopyFile(dat, NichtSieSelbst(dat, AktPfad & FileIO.FileSystem.GetFileInfo(dat).Name), True)
                                            End If
                                            CountES += 1
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If '' Ende Desktop.ini
' Skipped entries also come here, so each pass removes exactly the entry it handled, if it is
' still in the list.
Weiter1:
            Dateiliste.Remove(dat)

            If Dateiliste.Count > 0 Then
                ' After the first entry, announcements are switched off, except for zip and folder
                ' jobs.
                If BitteDateienZippen = False And BitteZippen = False And OrdnerSammeln = False Then
                    Jaws = False
                End If
                GoTo weiter

            End If
                ' Reached only when the list is empty: restore Jaws and mark the run complete.
                Jaws = JawsStatus
                result = True
                Exit Do

            Loop

        Return CType(result, Integer)    '' Ende der Funktion
' Error exit: the rest of Dateiliste stays unhandled, and the function returns 0.
Md:
        KopierFehler = True
        EingabeES = ErrorToString() & vbNewLine & "Problemdatei: " & dat &
                            vbNewLine & "Möglicherweise kann die Datei vom Quelllaufwerk nicht in den Papierkorb" &
                          vbNewLine & "verschoben werden oder es liegt ein Zugriffsfehler vor!"
        Exit Function

    End Function

    Private Sub kopieren_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' Escape stops the run the same way as clicking the button.
            Case Keys.Escape
                Stoppen.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Resets the shared error and stop flags before the run.
    ''' </summary>
    Private Sub kopieren_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'JAWS-Ausgaben sind möglich
        JawsStatus = Jaws
        KopierFehler = False
        CopyBreak = False
        If LöschOderMoveDatei Then
            ' Delete jobs whose first entry already lies in PppPapierkorb turn off moving, so
            ' those files are deleted for good instead of moved into the folder again.
            If Dateiliste(0).ToString.ToLower.StartsWith(PppPapierkorb.ToLower) Then
                Ausgeschnitten = False
            End If
        End If

    End Sub

    Private Sub kopieren_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If BackgroundWorker1.IsBusy = True Then
            Prompt = "Vorgang aktuell nich tmöglich,"
            mld.ShowDialog()
            Me.Close()
        End If

        ' Each later check overrides the earlier one. Zipping beats delete, delete beats upload
        ' and download, and a list starting with "ImapHoleMails" beats them all.
        If Ausgeschnitten Then
            Melde = Wv
        Else
            Melde = WK
        End If
        If ÄÖÜAktiv Then
            Melde = "Überprüfung läuft ..."
        End If
        If BitteRunterladen Then
            If Dateiliste.Count = 1 Then
                Melde = WD
            Else
                Melde = WDViele
            End If
        End If
        If BitteHochladen Then
            Melde = Wl
        End If
        If LöschOderMoveDatei Or OrdnerLöschenBool Then
            Melde = WDel
        End If
        If BitteZippen Or BitteDateienZippen Then
            Melde = wZ
        End If
        If Dateiliste.Count > 0 Then
            If Dateiliste(0).StartsWith("ImapHoleMails") Then
                Melde = "Mailabruf läuft..."
            End If
        End If
        ' Starts the work at once; the user does not need to press Starten.
        Starten.PerformClick()
    End Sub

    ''' <summary>
    ''' The worker is not cancelled here. Only the flag the loop checks is set, so the current entry
    ''' finishes first, which is why the button shows a wait message.
    ''' </summary>
    Private Sub Stoppen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Stoppen.Click
        Stoppen.Text = "Moment bitte"
        Stoppen.Refresh()
        Stoppen.Focus()
        blSuccess = False
        UserAbbruch = True
        CopyBreak = True
        BackgroundWorker1.WorkerSupportsCancellation = True

    End Sub

    Private Sub Starten_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Starten.Click
        Starten.Visible = False
        Stoppen.Visible = True
        ' The label gets its text only once; the per-file text from the loop goes only to Jaws.
        Lbl.Text = Melde
        Lbl.Focus()
        BackgroundWorker1.RunWorkerAsync(60000)
    End Sub


End Class
