' Code-behind for a file-browser form: keyboard shortcuts, menu setup on load, the first view on
' show, zipping and unzipping, saving a file list, and a folder properties report. Almost all
' state is shared through module-level variables. Prompt holds the text that mld and JaNein show.
' EingabeES carries a question into WortEingabe and the typed answer back out. Flags such as
' DirektOrdner, NurOrdnerZeigen and DateilisteJetztHochladen are set before the form opens and
' consumed in Shown. ErstelleKontextMenü must run before the other menus are filled, because it
' sets BrennerIstDa, which they test.
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes form-level shortcuts. Each handled case sets SuppressKeyPress so the key does not
    ''' also reach the focused list or tree. F8 opens makros without blocking, while Shift+F8 opens
    ''' MakroausListeStarten modally.
    ''' </summary>
    Private Sub DateiEinfügen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()
            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()
            Case Keys.Shift Or Keys.Control Or Keys.J
                e.SuppressKeyPress = True
                ' Sends the command text to JawsBefehl, then calls Xk.
                JawsBefehl("BrailleMarkingOnOff()")
                Xk()
            Case Keys.Shift Or Keys.Control Or Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
            ' Announces the active view. The checks run in order and later ones overwrite earlier
            ' ones, so a visible TVLW showing the MDIDC node beats Tv, Tv beats LsvMc, LsvMc beats
            ' Lsv, and "Computer" remains only when none is visible. Prompt and prompt are the
            ' same variable, since VB names are case-insensitive.
            Case Keys.Control Or Keys.Space
                e.SuppressKeyPress = True
                Prompt = "## Computer"
                If Lsv.Visible Then prompt = "## Dateiliste"
                If LsvMc.Visible Then prompt = "## Meine Dateien in der Cloud "
                If Tv.Visible Then prompt = "## Ordneransicht"
                If TVLW.Visible Then
                    If TVLW.SelectedNode.Text = MDIDC Then
                        prompt = "## Meine Dateien in der Cloud"
                    End If
                End If
                mld.ShowDialog()
            Case Keys.Alt Or Keys.Z
                e.SuppressKeyPress = True
                ZWLeeren()
            ' Acts only when IchBins is True. It builds a report on each entry in cn.txt: usage in
            ' MB for folders whose listing can be downloaded, a separate list for folders the
            ' server reports as unavailable, and any other errors.
            Case Keys.Shift Or Keys.Control Or Keys.F17 Or Keys.Shift Or Keys.Control Or Keys.MButton Or Keys.Back Or Keys.ShiftKey Or Keys.Space
                e.SuppressKeyPress = True
                If IchBins Then
                    Prompt = "Hol aus DS E Lizenzen alle User komplett raus und speicher Block" & vbCrLf
                    Prompt = Prompt & "unter " & ppEditor & "cn.txt"
                    mld.ShowDialog()
                    BytesInDerCloud = 0
                    Dim BytesTotal As Single = 0
                    Dim infos As Array
                    Dim Zeile As String = ""
                    Dim I As Integer = 0
                    Dim MC As String = ""
                    Prompt = ""
                    Dim Zeilen As Array
                    Dim active As String = "Aktive Nutzer - Nutzung in MB" + vbCrLf
                    Dim NichtAktiv As String = "Inaktive Nutzer:" + vbCrLf
                    nFile = Ppp & "mcdir.txt"
                    ' The outer loop stops at the first empty line or at end of file, because
                    ' ReadLine then returns Nothing, and Nothing compares equal to "" in VB.
                    Using reader As System.IO.StreamReader = New System.IO.StreamReader(ppEditor & "cn.txt")
                        Do
                            MC = reader.ReadLine
                            If MC = "" Then
                                Exit Do
                            End If
                            ' Fields are split on single spaces. Fields 0 and 1 are copied
                            ' unchanged into the report, and field 2 becomes the folder name. A
                            ' line with fewer than three fields throws outside the Try.
                            Zeilen = MC.Split(" ")
                            ' Example: a field "AB12" becomes "ab12", then "abb2", then "abbe",
                            ' and finally "abbe/" after the slash is appended.
                            Dim ordner = Zeilen(2).ToString.Tolower
                            ordner = ordner.ToString.Replace("1", "b")
                            ordner = ordner.replace("2", "e")
                            ordner = ordner & "/"
                            Try
                                ' Downloads that folder's mcdir.txt into the same local file nFile
                                ' on every pass. The UI is off, the timeout is 30000 ms, and the
                                ' last argument overwrites the previous user's copy.
                                My.Computer.Network.DownloadFile("ftp://FTP_USER@cloud.example/" & ordner & "mcdir.txt", nFile, "FTP_USER", "FTP_PASSWORD", (False), 30000, (True))
                                ' Reset for each folder, so each line of the report shows only
                                ' that folder's bytes.
                                BytesInDerCloud = 0
                                Using reader2 As System.IO.StreamReader = New System.IO.StreamReader(nFile.ToString)
                                    Do
                                        Zeile = reader2.ReadLine
                                        If Zeile = "" Then
                                            Exit Do
                                        End If
                                        infos = Zeile.Split(" ")
                                        ' Adds the third space-separated field of each listing
                                        ' line. Val returns 0 for non-numeric text, so bad lines
                                        ' add nothing.
                                        BytesInDerCloud += Val(infos(2).ToString)
                                    Loop
                                    reader2.Close()
                                End Using
                                ' The raw bytes are added to the grand total before the per-folder
                                ' value is scaled. Example: 2,500,000 bytes adds 2500000 to
                                ' BytesTotal and prints 2.5.
                                BytesTotal += BytesInDerCloud
                                BytesInDerCloud /= 1000000
                                active = active & Zeilen(0).ToString & " " & Zeilen(1).ToString & " " & ordner & " " & BytesInDerCloud.ToString & vbCrLf
                            Catch
                                ' FTP status 550 means the requested file is unavailable, so such
                                ' folders are listed as inactive rather than as errors.
                                If ErrorToString.Contains("(550)") = True Then
                                    NichtAktiv = NichtAktiv & Zeilen(0).ToString & " " & Zeilen(1).ToString & " " & ordner & vbCrLf
                                Else
                                    Prompt = Prompt & MC & "Fehler:" & vbCrLf & ErrorToString() & vbCrLf
                                End If
                            End Try
                            ' Counts every line processed, including failed ones. The report ends
                            ' with this count.
                            I += 1
                        Loop
                        reader.Close()
                    End Using
                    BytesTotal /= 1000000
                    Prompt = active & vbCrLf & NichtAktiv & Prompt
                    Prompt = Prompt & "Bytestotal in MB: " & BytesTotal.ToString() & vbCrLf
                    Prompt = Prompt & I.ToString
                    mld.ShowDialog()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' If NichtDieAbbildDatei matches ODSDatei, the flag is cleared and Close is requested. The
    ''' rest of Load still runs.
    ''' </summary>
    Private Sub DateiEinfügen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If NichtDieAbbildDatei = ODSDatei Then
            NichtDieAbbildDatei = ""
            Me.Close()
        End If
        ' Must come first: it rebuilds cmLstBox and sets BrennerIstDa when a CD drive exists,
        ' which the cm and CmLW blocks below read.
        ErstelleKontextMenü()

        ' Each menu is filled only while empty, so a second Load of the same form instance does
        ' not add duplicate entries.
        If cm.Items.Count = 0 Then
            cm.Items.Add("Eigenschaftendialog   Alt+Enter")
            cm.Items.Add(HardwareSicherEntf)
            cm.Items.Add(OrdnerEinfügen)
            cm.Items.Add(NWOAnlegenC)
            cm.Items.Add("Ordner anlegen   Strg+N")
            cm.Items.Add("Ordner löschen   Entf.")
            cm.Items.Add("Ordner umbenennen   F2")
            cm.Items.Add(ZippenC)
            If BrennerIstDa = True Then cm.Items.Add(Brennen)
            cm.Items.Add("C Markieren und Kopieren   Leertaste")
            cm.Items.Add(CopieAnfertigenC)
            cm.Items.Add(ÄOrdnerC)
            cm.Items.Add(jOrdnerC)
            cm.Items.Add(ChronVor)
            cm.Items.Add(Chronrück)
            cm.Items.Add("Quickstartverknüpfung erstellen   Strg+Umschalt+Q")
            cm.Items.Add("X Markierte Elemente ausschneiden   Strg+X")
            cm.Items.Add(MarkierungAufheben)
        End If
        If CmKonv.Items.Count = 0 Then
            CmKonv.Items.Add(BmpNachJpg)
            CmKonv.Items.Add(BmpNachPdf)
            CmKonv.Items.Add(DateinamenNeuvergebenC)
            CmKonv.Items.Add(DateiDatumZeitÄndernC)
            CmKonv.Items.Add(DatDatumAusListeNehmenC)
            CmKonv.Items.Add(DateinamenZeichenErsetzenC)
            CmKonv.Items.Add(DurchsuchPdfC)
            CmKonv.Items.Add(HeicNachJpgC)
            CmKonv.Items.Add(JpgZurücksetzen)
            CmKonv.Items.Add(JpgNachPdfC)
            CmKonv.Items.Add(M4ANachMP3C)
            CmKonv.Items.Add(MovNachMP3C)
            CmKonv.Items.Add(MP3NachWavC)
            CmKonv.Items.Add(MP2NachMP3C)
            CmKonv.Items.Add(MP4NachMP3C)
            CmKonv.Items.Add(OpusNachMP3C)
            CmKonv.Items.Add(PdfLesbarkeit)
            CmKonv.Items.Add(PngNachJpgC)
            CmKonv.Items.Add(PngNachPdfC)
            CmKonv.Items.Add(TifNachJpg)
            CmKonv.Items.Add(TifNachPdf)
            CmKonv.Items.Add(TxtNachPdfC)
            CmKonv.Items.Add(VobNachMP3C)
            CmKonv.Items.Add(WavNachMp3)
            CmKonv.Items.Add(WavMaxC)
        End If
        If CmLW.Items.Count = 0 Then
            CmLW.Items.Add(LFormatC)
            CmLW.Items.Add("Eigenschaftendialog   Alt+Enter")
            CmLW.Items.Add(HardwareSicherEntf)
            CmLW.Items.Add(OrdnerEinfügen)
            CmLW.Items.Add(NWOAnlegenC)
            CmLW.Items.Add("Ordner anlegen   Strg+N")
            CmLW.Items.Add(ZippenC)
            If BrennerIstDa = True Then CmLW.Items.Add(Brennen)
        End If
        If LstBrenner.Items.Count = 0 Then
            LstBrenner.Items.Add("Audio-CD für die Stereoanlage erstellen")
            LstBrenner.Items.Add("Nicht finalisierte Computer- oder Daten-CD erstellen")
            LstBrenner.Items.Add("Finalisierte Computer- oder Daten-CD erstellen")
            LstBrenner.Items.Add("Abbrechen")
        End If
        ' Preselects the first burn option every time the form loads.
        LstBrenner.SelectedIndex = 0
        If cmMc.Items.Count = 0 Then
            cmMc.Items.Add(DateiGruppenC)
            cmMc.Items.Add(McLink)
            cmMc.Items.Add(McHerunterladenC)
            cmMc.Items.Add(McLöschenC)
            cmMc.Items.Add("Abbrechen")
        End If
    End Sub
    ''' <summary>
    ''' Chooses the first view. With DirektOrdner set, it shows either that folder's parent with the
    ''' folder as target (NurOrdnerZeigen) or that folder's files. Otherwise it shows drives and
    ''' folders.
    ''' </summary>
    Private Sub DateiEinfügen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Delname = ""
        If SprechblasenI = 1 Then LblHilfe.Visible = True
        TxtStatus.Visible = True

        DirektOrdner = DirektOrdner.Replace("   ", "")
        If DirektOrdner <> "" Then
            If NurOrdnerZeigen = True Then
                NurOrdnerZeigen = False
                Pfad = DirektOrdner
                ' Drops the trailing backslash before splitting. Example: "C:\Daten\Bilder\" gives
                ' RichtigerOrdner "Bilder" and Pfad "C:\Daten\". For "C:\", Pfad becomes "C:",
                ' which has no backslash, so Pfad ends up "" and the drive view is used with Lw
                ' set to "C:\".
                Pfad = Pfad.Remove(Pfad.Length - 1)
                RichtigerOrdner = Pfad.Remove(0, Pfad.LastIndexOf("\") + 1)
                Pfad = Pfad.Substring(0, Pfad.LastIndexOf("\") + 1)
                If Pfad = "" Then
                    Lw = DirektOrdner
                    RichtigerOrdner = Lw
                    GoTo Laufwerke
                Else
                    ZeigAktuellenOrdner(Pfad)
                    DirektOrdner = ""
                    GoTo Gezeigt
                End If
            End If
            ' Splits off a wildcard file name. Example: "D:\Musik\*.mp3" sets JokerES to "*.mp3"
            ' and DirektOrdner to "D:\Musik\".
            If DirektOrdner.Contains("*") Then
                JokerES = DirektOrdner.Substring(DirektOrdner.LastIndexOf("\") + 1)
                DirektOrdner = DirektOrdner.Substring(0, DirektOrdner.Length - JokerES.Length)
            End If
            AktPfad = DirektOrdner
            AktPfad = AktPfad.Replace("   ", "")
            Zeigdateien()
        Else
Laufwerke:
            ZeigLaufwerkeUndOrdner()
        End If
Gezeigt:
        Text = Header
        Form1.Visible = False
        ' A pending cloud upload runs once after the form is shown, and the flag is cleared either
        ' way.
        If DateilisteJetztHochladen = True Then
            McAbInMeineCloud()
        End If
        DateilisteJetztHochladen = False
    End Sub
    ''' <summary>
    ''' Zips the files on the clipboard's file-drop list. The user is asked for an archive name,
    ''' with the first file's name as a suggestion. The optional " pw:" suffix in the answer becomes
    ''' the ZIP password.
    ''' </summary>
    Private Sub DateienZippen()
        If Clipboard.ContainsFileDropList = True Then
            Dateiliste = Clipboard.GetFileDropList
            ZipPasswort = ""
            EingabeES = "  Archivname (pw:)? " & Dateiliste(0).ToString.Substring(Dateiliste(0).ToString.LastIndexOf("\") + 1)
            WortEingabe.ShowDialog()
            EingabeES = EingabeES.Trim
            If EingabeES.Length > 0 And WortEingabe.DialogResult <> vbCancel Then
                ' InStr is 1-based. Example: for "Urlaub pw:abc", x is 7, Substring(10) gives
                ' "abc", and Remove(6) leaves "Urlaub". The marker is found regardless of case,
                ' but the password keeps the case it was typed in.
                Dim x As Integer = InStr(EingabeES.ToLower, " pw:")
                If x > 0 Then
                    ZipPasswort = EingabeES.Substring(x + 3)
                    EingabeES = EingabeES.Remove(x - 1)
                End If
                xW()
                Me.Refresh()
                ' A name without a backslash goes into PpGezippt, and ".zip" is always appended.
                If EingabeES.Contains("\") = False Then EingabeES = PpGezippt & EingabeES
                EingabeES = EingabeES & ".zip"
                ' BitteDateienZippen is True only while the kopieren dialog is open modally. It is
                ' reset right after the dialog closes.
                BitteDateienZippen = True
                My.Forms.kopieren.Close()
                My.Forms.kopieren.ShowDialog()
                BitteDateienZippen = False
                Dateiliste.Clear()
                Form1.TimerWartenBeep.Enabled = False
                Prompt = "Das ZIP-Archiv findest du unter: " & vbCrLf & EingabeES
                mld.ShowDialog()
                ' Returns early, so focus goes back to Lsv only after a cancel, empty input, or
                ' empty clipboard.
                Exit Sub
            End If
        Else
            Prompt = "Dateien mit Leertaste markieren, dann zippen!"
            mld.ShowDialog()
        End If
        Lsv.Focus()
    End Sub
    ''' <summary>
    ''' Writes the visible Lsv item texts to Dateiliste.txt under a header with the folder and
    ''' today's date. Any existing file is overwritten.
    ''' </summary>
    Private Sub DateiListeSpeichern()
        Dim DL As String = "Dateiliste des Ordners:" & AktPfad & vbCrLf & "Erstellt am: " & Date.Now.ToShortDateString & vbCrLf & vbCrLf
        For i = 0 To Lsv.Items.Count - 1
            DL = DL & Lsv.Items(i).Text & vbCrLf
        Next
        ' Removes the marker made of Chr(7) and two spaces from item texts before saving.
        DL = DL.Replace(Chr(7) & "  ", "")
        FileIO.FileSystem.WriteAllText(ppEditor & "Dateiliste.txt", DL, False)
        Prompt = "Die Dateiliste findest Du im Ordner \Editor." & vbCrLf & "Ihr Name: Dateiliste.txt"
        mld.ShowDialog()
    End Sub
    ''' <summary>
    ''' Shows a properties report for the folder selected in whichever tree is visible. If both are
    ''' visible, Tv's selection wins.
    ''' </summary>
    Private Sub EigenschaftenAufOrdnerebene()
        Dim Ort As String = ""
        If TVLW.Visible Then Ort = TVLW.SelectedNode.Text.Replace("   ", "")
        If Tv.Visible Then Ort = Tv.SelectedNode.Text.Replace("   ", "")
        If ort <> "" Then
            Dim größeAlle As Single = 0
            xW()
            AktPfad = Pfad & Ort
            ' Cuts off anything after the space, Chr(7), space marker in the node text, so only
            ' the path remains.
            If AktPfad.Contains("  " & Chr(7) & "  ") Then AktPfad = AktPfad.Substring(0, AktPfad.IndexOf("  " & Chr(7) & "  "))
            Dim I As Integer = 0
            Dim größe As Long = 0
            Try
                ' If this fails, the report is dropped entirely. Otherwise the first size line
                ' uses GrößeEs as it stands after this call.
                OrdnerGrößeBestimmen(AktPfad)
                Form1.TimerWartenBeep.Enabled = False
            Catch
                Form1.TimerWartenBeep.Enabled = False
                Prompt = ErrorToString() & vbCrLf & "Die Funktion ist aktuell nicht verfügbar!"
                mld.ShowDialog()
                Exit Sub
            End Try
            Dim Erstellt As String = FileIO.FileSystem.GetDirectoryInfo(AktPfad).CreationTime.ToString
            Prompt = "Größe des Ordners " & AktPfad & " = " & GrößeEs & vbCrLf
            Prompt = Prompt & "Erstellt am: " & Erstellt & vbCrLf
            ' The top-level count applies the current JokerES filter, so it counts only matching
            ' files.
            Prompt = Prompt & "Anzahl Elemente in diesem Ordner: " & FileIO.FileSystem.GetFiles(AktPfad, FileIO.SearchOption.SearchTopLevelOnly, JokerES).Count.ToString & vbCrLf
            Try
                ' A drive-format lookup failure only leaves this line out of the report.
                Prompt = Prompt & "Dateisystem des Datenträgers: " & FileIO.FileSystem.GetDriveInfo(AktPfad).DriveFormat.ToString & vbCrLf & vbCrLf
            Catch
            End Try
            I = 0
            größeAlle = 0
            ' Without subdirectories the recursive totals are skipped and the report jumps to EE.
            ' If any subfolder cannot be enumerated, the whole report is abandoned.
            If FileIO.FileSystem.GetDirectories(AktPfad).Count > 0 Then
                Try
                    For Each datei In FileIO.FileSystem.GetFiles(AktPfad, (FileIO.SearchOption.SearchAllSubDirectories), "*.*")
                        größeAlle += FileIO.FileSystem.GetFileInfo(datei).Length
                        I = I + 1
                    Next
                Catch
                    Form1.TimerWartenBeep.Enabled = False
                    Prompt = "Diese Funktion ist für den Ordner bzw. das Laufwerk nicht verfügbar!" & vbCrLf & "Vermutlich hat Windows den Zugriff auf einen der Unterordner verweigert!"
                    mld.ShowDialog()
                    Exit Sub
                End Try
            Else
                Prompt = Prompt & "Zum gewählten Ordner gibt es keine Unterordner."
                GoTo EE
            End If
            ' GrößeUmrechnen is called with the recursive byte total, and GrößeEs is read again
            ' right after it for the second size line.
            GrößeUmrechnen(größeAlle)
            Prompt = Prompt & "Größe inklusiver aller Unterordner = " & GrößeEs & vbCrLf
            Prompt = Prompt & "Anzahl vorhandener Unterordner = " & FileIO.FileSystem.GetDirectories(AktPfad).Count.ToString & vbCrLf
            Prompt = Prompt & "Anzahl aller Elemente in allen Unterordnern = " & I.ToString
EE:
            Form1.TimerWartenBeep.Enabled = False
            mld.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Extracts the archive Delname. When Prompt equals Ppp &amp; "tmp", that value is used as the
    ''' target without asking, and the archive is deleted afterwards if it lies under PppTmp.
    ''' </summary>
    Public Sub EntzippeArchiv()
        ZipPasswort = ""
        If Prompt = Ppp & "tmp" Then
        Else
            IgnorEnter = True
            Dim DateiName As String = ""
            ' Suggests the archive name minus its last four characters, for example "Fotos.zip"
            ' becomes "Fotos". It is only computed when Delname is longer than four characters.
            If Delname.Length > 4 Then DateiName = FileIO.FileSystem.GetFileInfo(Delname).Name : DateiName = DateiName.Substring(0, DateiName.Length - 4)
            ' When GsMussnochInstalliertWerden is True, archive and target are fixed and control
            ' jumps straight to extraction. This skips the question and the existing-folder check.
            If GsMussnochInstalliertWerden = True Then
                Delname = Ppp & "gs.zip"
                EingabeES = ppp & "gs"
                GoTo Entpacken
            Else
                EingabeES = "Entzippe in Ordner? " & DateiName
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                If WortEingabe.DialogResult = vbCancel Then Exit Sub
                Prompt = EingabeES
                TauscheOrdnerKurzangaben()
            End If
        End If
        ' The target always comes from Prompt here: the temp path, or the answer as left after
        ' TauscheOrdnerKurzangaben.
        EingabeES = Prompt
        If EingabeES.Length > 0 Then
            If EingabeES.Contains("\") = False Then EingabeES = PPEntzippt & EingabeES
            ' If the target folder already exists, it is deleted with all its contents after a
            ' Yes. No or Cancel ends the method before anything is extracted.
            If System.IO.Directory.Exists(EingabeES) = True Then
                JaNein.DialogResult = DialogResult.None
                Prompt = "Der Ordner existiert schon! Überschreiben?"
                JaNein.ShowDialog()
                If JaNein.DialogResult = vbNo Or JaNein.DialogResult = vbCancel Then Exit Sub
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(EingabeES, (Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents))
            End If
            Dim Versuch2 As Boolean
Entpacken:
            Using VonZip = Ionic.Zip.ZipFile.Read(Delname)
                For Each E As Ionic.Zip.ZipEntry In VonZip
ZWEI:
                    Try
                        ' Once a password is known, it is applied to every later entry as well.
                        If ZipPasswort <> "" Then E.Password = ZipPasswort
                        E.Extract(EingabeES, (Ionic.Zip.ExtractExistingFileAction.OverwriteSilently))
                    Catch
                        If ErrorToString.Contains("The password did not match") Then
                            Prompt = "Das angegebene Passwort ist nicht richtig!"
                            mld.ShowDialog()
                            Exit Sub
                        ElseIf ErrorToString.Contains("Ionic.Zip.BadPasswordException") = True Then
                            IgnorEnter = True
                            Dim temp As String = EingabeES
                            EingabeES = "          Passwort: "
                            WortEingabe.ShowDialog()
                            ZipPasswort = EingabeES
                            EingabeES = temp
                            Versuch2 = True
                            GoTo ZWEI
                        Else
                            Form1.TimerWartenBeep.Enabled = False
                            ' Other errors abort only before any password retry. After a retry,
                            ' they are skipped and the next entry is tried.
                            If Versuch2 = False Then
                                Prompt = "Das Archiv kann nicht im Ordner " & EingabeES & vbCrLf & "entpackt werden. Vielleicht ist der Zielordner ungültig!"
                                mld.ShowDialog()
                                Exit Sub
                            End If
                        End If
                    End Try
                Next
            End Using
            Form1.TimerWartenBeep.Enabled = False
            If Prompt = Ppp & "tmp" Then
                If Delname.StartsWith(PppTmp) Then FileSystem.Kill(Delname)
            Else
                ' Collapses doubled backslashes for display. If the target folder still does not
                ' exist, a failure message is shown instead.
                EingabeES = EingabeES.Replace("\\", "\")
                Prompt = "Das ZIP-Archiv wurde entpackt in den Ordner:" & vbCrLf & EingabeES
                If System.IO.Directory.Exists(EingabeES) = False Then Prompt = "Das Entpacken des Archivs war nicht möglich!" & vbCrLf & "Vermutlich wurde ein falsches Passwort angegeben!"
                mld.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds cmLstBox from scratch on each call. Entries depend on JokerES, and the burn entry
    ''' appears once a CD-ROM drive is found.
    ''' </summary>
    Private Sub ErstelleKontextMenü()
        If DirektOrdner.ToString = ppVMakros Then JokerES = "makro*.txt"
        ' DbUndDmAktiv is only ever set to True here. While it is True, the DateiAsc2Win entry is
        ' left out.
        If JokerES = "*.daten" Or JokerES = "*.esd" Then DbUndDmAktiv = True
        cmLstBox.Items.Clear()
        cmLstBox.Update()
        cmLstBox.Items.Add("C Markieren und Kopieren   Leertaste")
        cmLstBox.Items.Add("Alle Elemente kopieren   Strg+A")
        cmLstBox.Items.Add(DateiGruppenC)
        ' The "new item" entry follows the filter: a database for *.daten, a DM for *.esd, a macro
        ' for makro*.txt. Any other filter gets NeueDatei plus QuellcodeC.
        If JokerES = "*.daten" Then
            cmLstBox.Items.Add(NeueDBAnlegen)
        ElseIf JokerES = "*.esd" Then
            cmLstBox.Items.Add(NeueDMAnlegen)
        ElseIf JokerES = "makro*.txt" Then
            cmLstBox.Items.Add(NeuesMakroAnlegenC)
        Else
            cmLstBox.Items.Add(NeueDatei)
            cmLstBox.Items.Add(QuellcodeC)
        End If
        cmLstBox.Items.Add("öffnen mit ...   Strg+Ö")
        cmLstBox.Items.Add("Quickstartverknüpfung erstellen   Strg+Umschalt+Q")
        If DbUndDmAktiv = False Then
            cmLstBox.Items.Add(DateiAsc2Win)
        End If
        cmLstBox.Items.Add(DiaSchauC)
        cmLstBox.Items.Add(DateiListeSpeichernC)
        cmLstBox.Items.Add(OCRC)
        cmLstBox.Items.Add("Speichern in meiner Cloud  Strg+Umschalt+S")
        cmLstBox.Items.Add(CopieAnfertigenC)
        cmLstBox.Items.Add(Umbenennen)
        cmLstBox.Items.Add("Element löschen   Entf.")
        cmLstBox.Items.Add(KonvMarkEleC)
        cmLstBox.Items.Add(MP3VerbindenC)

        cmLstBox.Items.Add(PdfErzeugen)
        cmLstBox.Items.Add(HpUpload)
        Dim I As Integer
        ' Stops at the first drive whose type is CDRom, so the burn entry is added at most once.
        For I = 0 To Microsoft.VisualBasic.FileIO.FileSystem.Drives.Count - 1
            If Microsoft.VisualBasic.FileIO.FileSystem.Drives(I).DriveType.ToString = "CDRom" Then
                cmLstBox.Items.Add(Brennen)
                BrennerIstDa = True
                Exit For
            End If
        Next
        cmLstBox.Items.Add("Eigenschaftendialog   Alt+Enter")
        cmLstBox.Items.Add("V Markierte Elemente einfügen   Strg+V")
        cmLstBox.Items.Add(MarkAnfangC)
        cmLstBox.Items.Add(MarkEndeC)
        cmLstBox.Items.Add("X Markierte Elemente ausschneiden   Strg+X")
        cmLstBox.Items.Add(MarkierungAufheben)
        cmLstBox.Items.Add(AudioWiedergabeC)
        cmLstBox.Items.Add(ZippenC)
        cmLstBox.Items.Add(GehZuElement)
        cmLstBox.Items.Add(Chronrück)
        cmLstBox.Items.Add(ChronVor)
        cmLstBox.Items.Add(ÄDatei)
        cmLstBox.Items.Add(jDatei)
    End Sub
End Class
