' Opens a chosen file in the part of the program that fits its kind, and handles the keyboard
' shortcuts of the main rich text box. ÖffneDatei first records the file in the recent-files list
' and in Easys.prv. It then picks a handler by extension: the text viewer, OCR for images,
' database and document forms, browser, media player, or the Windows association as a fallback.
' Unknown extensions can be added to DateiTypenDatei so that later calls open them as text without
' asking. Most handlers pass their target through shared fields such as TxtName, iSeite,
' VideoDatei or Prompt, and then show a form that reads that field.
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Resources
Imports System.Windows.Forms
Imports Ionic.Zip
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.Win32


Partial Public Class Form1
    Inherits Form


    'hier nach jedem Punkt zur Extension einfügen, damit nicht andauernd vorher benötigte Programme überschrieben werden

    'hier nach jedem programmnamen mit leerschritt einfügen, damit es nicht überschrieben wird

    Public Sub ÖffneDatei(öD As String)
        ' A still-open insert dialog is closed so that the newly chosen file replaces its context.
        If DateiEinfügen.Visible Then
            DateiEinfügen.Close()
        End If

        ScanOriginalOrdner = ""
        ZuletztBesuchteDatei = öD
        ' Moves the file to the end of the Chr(7)-separated recent list, ignoring case. With
        ' AltStringES = "a.txt·b.txt·" (· = Chr(7)) and öD = "a.txt", the prefixed string
        ' "·a.txt·b.txt·" becomes "·b.txt·", then "b.txt·" after Mid, and "b.txt·a.txt·" after the
        ' next line.
        AltStringES = Mid(Replace(Chr(7) & AltStringES, Chr(7) & öD & Chr(7), Chr(7), Compare:=CompareMethod.Text), 2)
        AltStringES = AltStringES & öD & Chr(7)
        File.WriteAllText(AltDatei, AltStringES)
        ' Easys.prv keeps the folder and the last file for Z (Zeige letzte Dateiliste) after a restart.
        OrdnerES = öD.Substring(0, öD.LastIndexOfAny("\/".ToCharArray) + 1)
        ' Folder and file name are separated by a tab.
        File.WriteAllText(Ppp & "Easys.prv", OrdnerES & Chr(9) & ZuletztBesuchteDatei)
        TimerWartenBeep.Enabled = False
        mp3Stop(öD)

        ' A name ending in " (doppelklick" is handed to the Windows shell as a double-click would
        ' be. The suffix is removed first.
        If öD.ToLower.EndsWith(" (doppelklick") Then
            öD = öD.Substring(0, öD.Length - 13) '13 ist die länge
            Process.Start("explorer.exe", """" & öD & """")
            rtf.Visible = True
            Exit Sub
        End If

        ' An entry ending in .wwwurl holds a web address, not a file, so it returns before any
        ' existence check.
        If öD.ToString.EndsWith(".wwwurl") Then
            öD = öD.Replace(".wwwurl", "")
            iSeite = öD

            ' With NimmInstallBrowserI = 1 the system browser opens it through explorer.exe, and
            ' start errors are ignored. Otherwise the internal form is closed and reopened so it
            ' loads the new iSeite.
            If NimmInstallBrowserI = 1 Then
                Try
                    Process.Start("explorer.exe", """" & iSeite & """")
                Catch
                End Try
            Else
                internet.Close()
                internet.Show()
            End If

            Exit Sub
        End If

        ' Extensionless names give "", which the text case below accepts.
        Erw = My.Computer.FileSystem.GetFileInfo(öD.ToLower).Extension.ToLower

        ' Bare file names are resolved only for .daten (data folder) and .esd (documents folder).
        ' Other bare names stay relative.
        If Not öD.ToString.Contains("\") Then
            If Erw = ".daten" Then
                öD = PpDaten & öD
            End If

            If Erw = ".esd" Then
                öD = PpDokumente & öD
            End If
        End If

        NichtDieAbbildDatei = öD

        ' A missing file is reported through the shared Prompt field, shown by mld.
        If Not IO.File.Exists(öD) Then
            Prompt = öD & " existiert nicht!"
            mld.ShowDialog()

        Else

            Select Case Erw

                Case "", ".apv", "*.*", ".bat", ".cfg", ".config", ".css", ".dwe", ".dwm", ".enc", ".eml",
                     ".emlu", ".err", ".frm", ".ini", ".konto", ".md", ".mdd", ".mld", ".prx", ".regeln",
                     ".rtf", ".tmp", ".txt"

                    ' When the FUndAImportnachES flag is set, text-like files go to the import
                    ' routine instead of the viewer.
                    If FUndAImportnachES Then
                        FUndAStandardimport(öD)
                    Else
                        DateiEinfügen.Close()
                        TxtName = öD
                        texte.Close()
                        texte.Show()
                        texte.Focus()
                    End If

                ' Images are copied to scan plus their extension in Ppp for OCR. The result is
                ' then opened from scan.txt, which is deleted beforehand so no leftover from an
                ' earlier run is shown.
                Case ".bmp", ".jpeg", ".jpg", ".png", ".tif"
                    xW()
                    ScanTxt = Ppp & "scan.txt"

                    If IO.File.Exists(ScanTxt) Then
                        Kill(ScanTxt)
                    End If

                    FileCopy(öD, Ppp & "scan" & Erw)
                    Tesserract(Erw)
                    Application.DoEvents()

                    TimerWartenBeep.Enabled = False
                    Prompt = "Die Texterkennung ist fertig."
                    mld.ShowDialog()
                    TxtName = ScanTxt
                    texte.Close()
                    texte.Show()

                ' Each of these forms is closed before being shown, so it reads the new name field
                ' when it opens.
                Case ".daten"
                    DateiEinfügen.Close()
                    dBName = öD
                    db.Close()
                    db.Show()

                Case ".esd"
                    Dokumente.Close()
                    dMName = öD
                    Dokumente.Show()

                Case ".htm", ".html", ".php"
                    ' A one-shot flag shows the HTML source as text. It is reset first, so the
                    ' next HTML file goes to the browser again.
                    If HtmlAusQuickstartOhneDoppelklick Then
                        HtmlAusQuickstartOhneDoppelklick = False

                        TxtName = öD
                        texte.Close()
                        texte.Show()
                        Exit Sub
                    End If

                    iSeite = öD

                    If iSeite = "" Then
                        iSeite = öD
                    End If

                    If NimmInstallBrowserI = 1 Then
                        Try
                            Process.Start("explorer.exe", """" & öD & """")
                        Catch
                        End Try
                    Else
                        internet.Close()
                        ' Here the internal browser is modal, unlike the .wwwurl path above.
                        internet.ShowDialog()
                    End If

                Case ".avi", ".mid", ".mpeg", ".mpg", ".ts", ".wma", ".m3u", ".mov", ".pls", ".mp2", ".mp3", ".mp4",
                     ".wav", ".m4a"
                    DateiEinfügen.Close()
                    video.Close()
                    VideoDatei = öD
                    video.Show()

                Case ".cda"
                    DateiEinfügen.Close()
                    CdPlayer.Close()
                    CdPlayer.ShowDialog()

                Case ".xml"
' Target of the GoTo in the .docx branch, which reuses the XML conversion for the Word document
' body.
xMl:
                    ' Xml2Txt leaves its text in the shared field B, which is written to Abbild
                    ' and shown from there.
                    Xml2Txt(öD)
                    File.WriteAllText(Abbild, B)
                    TxtName = Abbild
                    texte.Show()

                ' Any other extension is checked against Programmliste, which keeps names wrapped
                ' in spaces. Searching for " name.exe " therefore matches only whole entries.
                Case Else
                    'dieses Programm kann nicht separat gestartet werden!
                    If Programmliste.ToString.Contains(" " & My.Computer.FileSystem.GetFileInfo(öD.ToLower).Name.ToLower & " ") Then
                        Prompt = "dieses Programm kann nicht separat gestartet werden!"
                        mld.ShowDialog()
                        Exit Sub
                    End If

                    ' DateiTypenDatei holds extensions that each end in a dot, for example
                    ' "..log..abc.". The trailing dot keeps ".do" from matching a stored ".doc.".
                    If Not IO.File.Exists(DateiTypenDatei) Then
                        IO.File.WriteAllText(DateiTypenDatei, ".")
                    End If

                    ' The loop runs at most twice. After a Yes, the extension is stored, and the
                    ' next pass reads the file again, finds it and opens the file as text.
                    Do
                        Dim Inhalt = IO.File.ReadAllText(DateiTypenDatei)

                        If Inhalt.Contains(Erw & ".") Then
                            TxtName = öD

                            If Erw = ".docx" Then
                                If IO.File.Exists(Ppp & "docx.docx") Then
                                    Kill(Ppp & "docx.docx")
                                End If

                                ' The document is copied under a fixed name, and the external tool
                                ' is run from Ppp. Shell waits up to 10000 ms with a hidden
                                ' window, and then the unpacked word\document.xml is converted.
                                IO.File.Copy(öD, Ppp & "docx.docx", True)
                                Application.DoEvents()
                                ChDir(Ppp)
                                Me.iE = Shell("easysdocx.exe", AppWinStyle.Hide, True, 10000)
                                TxtName = Ppp & "wordtmp\word\document.xml"
                                öD = TxtName
                                GoTo xMl
                            End If

                            If Erw = ".doc" Then
                                ' WordNachText writes its text to Abbild, which the viewer then
                                ' opens.
                                WordNachText(öD, 2)
                                TxtName = Abbild
                            End If

                            If texte.Visible Then
                                texte.Close()
                            End If

                            texte.Show()
                            Exit Sub
                        Else
                            ' Extensions in ImmerAnWindows skip the question and always go to the
                            ' Windows association.
                            If ImmerAnWindows.Contains(Erw & ".") Then
                                Exit Do
                            Else
                                Dim ms = MessageBox.Show("Diesen unbekannten Dateityp mit Easys als Text öffnen?",
                                                         "Abfrage", MessageBoxButtons.YesNo, MessageBoxIcon.None,
                                                         MessageBoxDefaultButton.Button1)

                                If ms = DialogResult.Yes Then
                                    Inhalt &= Erw & "."
                                    IO.File.WriteAllText(DateiTypenDatei, Inhalt)
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop
                    ' Fallback: the file opens through its Windows association, and the insert
                    ' dialog is shown for its folder with the file name prefilled.
                    Process.Start("explorer.exe", """" & öD & """")
                    rtf.Visible = True

                    ' Folder part including the trailing backslash. Puste gets the file name after
                    ' it.
                    DirektOrdner = öD.Substring(0, öD.LastIndexOf("\") + 1)
                    DokumentOrdner = ""
                    Explorer = False
                    Puste = öD.Substring(öD.LastIndexOf("\") + 1)
                    JokerES = "*.*"
                    DateiEinfügen.Close()
                    DateiEinfügen.Show()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' While the box holds only the welcome text, focus moves to the tree view so keys act on the
    ''' file list.
    ''' </summary>
    Private Sub Rtf_GotFocus(sender As Object, e As EventArgs) Handles rtf.GotFocus
        If rtf.Text = WillkommenText & DemoVersion Then
            If tv.Visible Then
                tv.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' e.KeyData includes modifiers, so "Keys.F8" matches only plain F8, while "Keys.F8 Or
    ''' Keys.Shift" matches Shift+F8.
    ''' </summary>
    Private Sub Rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        ' The caret is saved first because assigning rtf.Text below resets SelectionStart.
        Dim SelS = rtf.SelectionStart

        Select Case e.KeyData
            ' Ctrl+F11 and Ctrl+F12 start and stop recording.
            Case Keys.F11 Or Keys.Control
                e.SuppressKeyPress = True
                AufnahmeStart()

            Case Keys.F12 Or Keys.Control
                e.SuppressKeyPress = True
                AufnahmeEnde()

            ' Ctrl+F1 and Ctrl+F2 mark block start and end, but only after a successful scan.
            ' Ctrl+F1 does not suppress the key press.
            Case Keys.F1 Or Keys.Control
                If ScanErfolg Then
                    BlockAnfang = rtf.SelectionStart

                    If BASoundI = 1 Then
                        Snd("blockanfang.wav")
                    End If
                End If

            Case Keys.F2 Or Keys.Control
                e.SuppressKeyPress = True

                If ScanErfolg Then
                    BlockEndeMarkieren()
                End If

            Case Keys.F8
                e.SuppressKeyPress = True
                makros.Show()

            Case Keys.F8 Or Keys.Shift
                e.SuppressKeyPress = True
                MakroausListeStarten.ShowDialog()

            ' The context-menu key, Shift+F10 and Ctrl+S save an OCR result. The name gets ".txt"
            ' if it lacks it, and without a backslash it goes to PpOCR, so "brief" becomes PpOCR &
            ' "brief.txt". An existing file shows the choice list instead of being overwritten.
            Case Keys.Apps, Keys.F10 Or Keys.Shift, Keys.S Or Keys.Control

                e.SuppressKeyPress = True
                If ScanErfolg Then
                    EingabeES = ScanErgebnisSpeichern & StartEingabe0
                    WortEingabe.ShowDialog()
                    EingabeES = EingabeES.Trim

                    If EingabeES.Length > 0 Then
                        If Not EingabeES.ToLower.EndsWith(".txt") Then
                            EingabeES &= ".txt"
                        End If

                        If Not EingabeES.ToString.Contains("\") Then
                            EingabeES = PpOCR & EingabeES
                        End If

                        If IO.File.Exists(EingabeES) Then
                            rtf.Visible = False
                            LstWahl.Visible = True
                            LstWahl.Show()
                            LstWahl.Focus()
                        Else
                            Überschreiben()
                        End If
                    End If
                Else
                    ' Without a scan result, the key only brings back the status line, the tree
                    ' view and optionally the help label.
                    If SprechblasenI = 1 Then
                        LblHilfe.Visible = True
                    End If

                    TxtStatus.Visible = True
                    tv.Visible = True
                End If

            Case Keys.Escape

                ' Escape resets the box to the welcome text when a scan is being cancelled or
                ' other text is shown. It restores the editor folder saved before scanning.
                ' Otherwise it only returns focus to the tree and stops playback of TxtName.
                If LblMoment.Text = ScannenAbbrechen Or Not rtf.Text.Contains(WillkommenText) Then
                    rtf.Text = WillkommenText & DemoVersion
                    LblMoment.Text = ""
                    LblMoment.Visible = False

                    If ScanOriginalOrdner <> "" Then
                        EditorOrdner = ScanOriginalOrdner
                    End If

                    ScanOriginalOrdner = ""

                    If Not ScanErfolg Then
                        SendKeys.Send("e")
                    End If

                    ScanErfolg = False
                    TimerWartenBeep.Enabled = False

                    If SprechblasenI = 1 Then
                        LblHilfe.Text = hText
                        LblHilfe.Visible = True
                        LblHilfe.Refresh()
                    End If

                    TxtStatus.Visible = True
                    tv.Visible = True
                    tv.Focus()
                Else
                    TxtStatus.Visible = True
                    tv.Visible = True
                    tv.Focus()
                    mp3Stop(TxtName)
                End If

            Case Keys.Space
                ' zie is the caret's column in the current line. With the caret at 20 and the line
                ' starting at 15, zie is 5 and the five characters before the caret are searched
                ' for an auto-text.
                Dim zie As Int32 = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine

                SuchNachAutoText(rtf.Text.Substring(SelS - zie, zie))

                ' On a match, the AtBI characters before the caret are replaced by the expansion
                ' plus a space. The typed space is suppressed because the expansion already ends
                ' with one.
                If Prompt <> "" Then
                    e.SuppressKeyPress = True
                    Prompt &= " "
                    rtf.Text = rtf.Text.Remove(rtf.SelectionStart - AtBI, AtBI)
                    rtf.Text = rtf.Text.Insert(SelS - AtBI, Prompt)
                    rtf.SelectionStart = SelS - AtBI + Prompt.Length
                Else
                    ' Without an auto-text, the text up to the caret is checked for a sentence
                    ' start. On a hit, the single character at AtBI + 2 is replaced by Prompt, and
                    ' the caret stays where it was.
                    SuchSatzanfang(rtf.Text.Substring(0, rtf.SelectionStart))

                    If Prompt <> "" Then
                        rtf.Text = rtf.Text.Remove(AtBI + 2, 1)
                        rtf.Text = rtf.Text.Insert(AtBI + 2, Prompt)
                        rtf.SelectionStart = SelS
                    End If
                End If

            Case Keys.D Or Keys.Control

                ' The caret is advanced by a fixed 10 characters past the insertion.
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, Date.Now.ToShortDateString)
                rtf.SelectionStart = SelS + 10
                Xa()

            Case Keys.D Or Keys.Shift Or Keys.Control
                AmiDatumVonHeute()
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, DruckES)
                rtf.SelectionStart = SelS + 10
                Xa()

            Case Keys.I Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, LokalZeit)
                rtf.SelectionStart = SelS + 5
                Xa()

            Case Keys.I Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                AmiDatumVonHeute()
                rtf.Text = rtf.Text.Insert(rtf.SelectionStart, WeltZeit)
                rtf.SelectionStart = SelS + 5
                Xa()

            Case Keys.F5
                notizen.Show()

            Case Keys.T Or Keys.Control
                e.SuppressKeyPress = True
                Termin.Show()

            Case Keys.W Or Keys.Shift Or Keys.Control
                Wissen.Show()

            ' LöschDieZeile returns the text without the caret's line in Prompt and a position in
            ' O. The caret goes to O + 1.
            Case Keys.Y Or Keys.Control
                e.SuppressKeyPress = True
                LöschDieZeile(rtf.Text, rtf.SelectionStart)
                rtf.Text = Prompt
                rtf.SelectionStart = O + 1

            Case Keys.OemBackslash Or Keys.Control
                Dim SelS1 = rtf.SelectionStart

                ' Inserts FokusZeileEs at the caret but leaves the caret before the inserted text.
                rtf.Text = rtf.Text.Insert(SelS1, FokusZeileEs)
                rtf.SelectionStart = SelS1
                Xk()

            Case Keys.H Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)

            Case Keys.F2
                Tbs()

            Case Keys.P Or Keys.Control
                ' Printing works on a copy of the box text in DruckES, whose Easys print commands
                ' are swapped before Druck runs.
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Druck()

            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                mld.Close()
                ' mld interprets the "## OCR" prompt. It is closed afterwards if the dialog
                ' returned a result.
                Prompt = "## OCR"
                mld.ShowDialog()

                If mld.DialogResult <> DialogResult.None Then
                    mld.Close()
                End If

            Case Keys.L Or Keys.Shift Or Keys.Control
                Process.Start(LautstärkeProgramm)

            Case Keys.M Or Keys.Shift Or Keys.Control
                e.SuppressKeyPress = True
                ' HolFokuswort takes the word at the caret before the memo dialog opens.
                HolFokuswort(rtf.Text, rtf.SelectionStart)
                memo.ShowDialog()
        End Select
    End Sub
End Class
