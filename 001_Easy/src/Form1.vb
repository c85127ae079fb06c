' Handles clicks on a context menu of file actions by comparing the clicked item's caption with
' the caption constants below. Some actions run inline, such as setting file timestamps from a
' typed value or from JPG metadata, or rewriting PDFs through gswin64.exe. The other actions set
' mode flags and extension fields, then call BgDosStarten. Image conversions first need the
' i_ViewProg executable, and audio and video conversions need ffmpeg.exe under Ppp. State is
' shared through module-level fields such as Dateiliste, Prompt, EingabeES and RichtigeEndung,
' which are filled before dialogs or BgDosStarten are called.
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class DateiEinfügen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These captions must match the menu item text exactly, because the Select Case compares
    ''' e.ClickedItem.ToString() with them. Text that matches no constant goes to Case Else, which
    ''' does nothing.
    ''' </summary>
    Private Const BmpNachJpg As String = "BMP-Bilddatei nach JPG"
    ''' <summary>
    ''' Set to True at the end of every image branch, including HEIC. This handler sets it to False
    ''' only when the image executable is missing.
    ''' </summary>
    Private BmpNachIrgendwasAktiv As Boolean
    Private Const BmpNachPdf As String = "BMP-Bilddatei nach PDF"
    Private Const DatDatumAusListeNehmenC As String = "Dateidatum und -zeit aus Liste ändern"
    Private Const DateiDatumZeitÄndernC As String = "Dateidatum und -zeit ändern"
    Private Const DateinamenNeuvergebenC As String = "Dateinamen gemäß ihrem Datum neu vergeben"
    ''' <summary>
    ''' This and the other Aktiv flags are set just before BgDosStarten is called. The handler
    ''' itself never clears them.
    ''' </summary>
    Private DateinamenNeuvergebenAktiv As Boolean
    Private Const DateinamenZeichenErsetzenC As String = "Dateinamen beliebig ändern"
    Private DateiNamenZeichenErsetzenAktiv As Boolean
    Private Const DurchsuchPdfC As String = "Durchsuchbare mehrseitige PDF erstellen"
    Private Const HeicNachJpgC As String = "HEIC-Bilddatei nach JPG"
    Private Const JpgNachPdfC As String = "JPG-Bilddatei nach PDF"
    Private Const JpgZurücksetzen As String = "JPG-Bilddatei zurücksetzen"
    Private Const M4ANachMP3C As String = "M4A-Audiodatei nach MP3"
    Private Const MovNachMP3C As String = "MOV-Videodatei nach MP3"
    Private Const MP2NachMP3C As String = "MP2-Audiodatei nach MP3"
    Private Const MP3NachWavC As String = "MP3-Audiodatei nach WAV (Stereo 16Bit 44,1Khz)"
    Private Const MP4NachMP3C As String = "MP4-Videodatei nach MP3"
    Private Const OpusNachMP3C As String = "OPUS-Audiodatei nach MP3"
    Private Const PdfLesbarkeit As String = "PDF-Format Lesbarkeit für Screenreader verbessern"
    Private Const PngNachJpgC As String = "PNG-Bilddatei nach JPG"
    Private Const PngNachPdfC As String = "PNG-Bilddatei nach PDF"
    Private Const TifNachJpg As String = "TIF-Bilddatei nach JPG"
    Private Const TifNachPdf As String = "TIF-Bilddatei nach PDF"
    Private Const TxtNachPdfC As String = "Textdatei nach PDF"
    Private Const VobNachMP3C As String = "VOB-Videodatei nach MP3"
    Private Const WavNachMp3 As String = "Wav-Audiodatei nach MP3"
    Private Const WavMaxC As String = "Wav-Audiodatei maximieren"
    Private DatumZeitGemäßListeÄndern As Boolean

    Private DurchSuchPDFmachenAktiv As Boolean
    Private NachWavAktiv As Boolean
    ''' <summary>
    ''' Holds one element per line of Dateiliste.txt. Its length must equal Dateiliste.Count before
    ''' the list-based date change may start.
    ''' </summary>
    Private Zeile As Array

    Private Sub CmKonv_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmKonv.ItemClicked
        Refresh()
        CmKonv.Close()
        cmLstBox.Close()
        ' The default ".m4a" covers M4A to MP3. Each other audio or video case overwrites this
        ' value with its own source extension.
        RichtigeEndung = ".m4a"
        ' Chooses the tail path after the Select: True leads to the image-tool check, False to the
        ' ffmpeg check.
        Dim BildKonvertieren As Boolean = False
        Select Case e.ClickedItem.ToString()
            Case DatDatumAusListeNehmenC
                EingabeES = FileIO.FileSystem.ReadAllText(ppEditor & "Dateiliste.txt")
                ' Each CRLF becomes a single Chr(7) separator, so the split gives one element per
                ' line. A trailing line break adds an empty last element, which counts toward the
                ' length. For example, "a", CRLF, "b", CRLF gives 3 elements against 2 list
                ' entries, so the action is refused.
                EingabeES = EingabeES.Replace(vbNewLine, Chr(7))
                Zeile = EingabeES.Split(Chr(7))
                If Zeile.Length <> Dateiliste.Count Then
                    Prompt = "Dateiliste und elemente in Zwischenablage stimmen nicht überein!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                DatumZeitGemäßListeÄndern = True
                BgDosStarten()
                Exit Sub
            Case DateiDatumZeitÄndernC
                IgnorEnter = True
                ' EingabeES holds the prompt text shown by WortEingabe, and afterwards it is read
                ' back as the entered value.
                EingabeES = "  Dateidatum -zeit? "
                WortEingabe.ShowDialog()
                EingabeES = EingabeES.Trim
                xW()
                Dim CBZeit = EingabeES
                Dim i = 0
                For Each AktDatei As String In Clipboard.GetFileDropList
                    Try
                        ' CDate parses with the current culture, in the TT.MM.JJJJ HH:MM:SS form
                        ' named in the error text. On the first failure the loop exits with a
                        ' message. Files already changed keep their new time, and the list is not
                        ' reloaded.
                        File.SetLastWriteTime(AktDatei, CDate(CBZeit))
                        ' Only successful changes are counted, so the final message reports how
                        ' many files actually got the new time.
                        i = i + 1
                    Catch ex As Exception
                        Prompt = "Die Dateien können nicht mit neuem Datum und neuer Zeit versehen werden." & vbNewLine &
                       "Das nötige Format ist: TT.MM.JJJJ HH:MM:SSTag . Monat . Jahr Leerraum Stunde : Minute : Sekunde!"
                        mld.ShowDialog()
                        Exit Sub
                    End Try
                Next
                Application.DoEvents()
                Form1.TimerWartenBeep.Enabled = False
                Dateiliste.Clear()
                Zeigdateien()
                Prompt = i.ToString & " Dateinamen wurden bearbeitet."
                mld.ShowDialog()
                Exit Sub
            Case DateinamenZeichenErsetzenC
                WortEins = ""
                WortZwei = ""
                ' WortEins and WortZwei are emptied and the dialog is closed first. Cancelling the
                ' dialog leaves the flag unset, so nothing is started.
                ersetzZeichenkette.Close()
                ersetzZeichenkette.ShowDialog()
                If ersetzZeichenkette.DialogResult <> DialogResult.OK Then Exit Sub
                DateiNamenZeichenErsetzenAktiv = True
                BgDosStarten()
                Exit Sub
            Case DateinamenNeuvergebenC
                DateinamenNeuvergebenAktiv = True
                BgDosStarten()
                Exit Sub
            Case DurchsuchPdfC
                DurchSuchPDFmachenAktiv = True
                ' Writes each Dateiliste entry on its own line into PppMachPdfDatei. The working
                ' directory is then switched to Ppp before the start.
                Using Ausgabedatei As New StreamWriter(PppMachPdfDatei)
                    For Each AktZeile As String In Dateiliste
                        Ausgabedatei.Write(AktZeile.ToString)
                        Ausgabedatei.WriteLine()
                    Next
                    Ausgabedatei.Close()
                End Using
                ChDir(Ppp)
                BgDosStarten()
                Exit Sub
            Case BmpNachJpg
                QuellTyp = ".bmp"
                ZielTyp = ".jpg"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case BmpNachPdf
                QuellTyp = ".bmp"
                ZielTyp = ".pdf"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case JpgNachPdfC
                QuellTyp = ".jpg"
                ZielTyp = ".pdf"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case PngNachJpgC
                QuellTyp = ".png"
                ZielTyp = ".jpg"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case PngNachPdfC
                QuellTyp = ".png"
                ZielTyp = ".pdf"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case TifNachJpg
                QuellTyp = ".tif"
                ZielTyp = ".jpg"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case TifNachPdf
                QuellTyp = ".tif"
                ZielTyp = ".pdf"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case TxtNachPdfC
                QuellTyp = ".txt"
                ZielTyp = ".pdf"
                BmpNachIrgendwasAktiv = True
                BildKonvertieren = True
            Case HeicNachJpgC
                QuellTyp = ".heic"
                ZielTyp = ".jpg"
                BildKonvertieren = True
            Case JpgZurücksetzen
                Dim AnzahlJpgs As Integer = 0
                Dim ÄndernJa As Integer = 0
                LblMoment.Text = "Moment bitte"
                LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
                LblMoment.Visible = True
                xW()
                For Each Eintrag As String In Clipboard.GetFileDropList
                    ' The extension test ignores case, so ".JPG" files are counted too.
                    If Eintrag.ToString.ToLower.EndsWith(".jpg") Then
                        AnzahlJpgs = AnzahlJpgs + 1
                        Delname = Eintrag.ToString
                        Prompt = Delname
                        ' JpgInfo is read only after this call, which runs with Delname and Prompt
                        ' both set to the current file.
                        ZeigEchtesDatumDesBildes()
                        Dim ErstesElement As Integer
                        ErstesElement = JpgInfo.IndexOf("Inhalt           Bild")
                        ' Only iPhone pictures whose info contains the marker are changed. The
                        ' marker is 21 characters long, so +25 skips it plus four more characters.
                        ' Remove(21) then keeps the next 21 characters. Example: marker at index
                        ' 100 gives the text from index 125 to 145.
                        If ErstesElement > -1 And JpgInfo.Contains("Apple") And JpgInfo.Contains("iPhone") Then
                            JpgInfo = JpgInfo.Substring(ErstesElement + 25)
                            JpgInfo = JpgInfo.Remove(21)
                        Else
                            JpgInfo = ""
                        End If
                        If JpgInfo <> "" Then
                            ' Removes the left-to-right mark (U+200E) and the right-to-left mark
                            ' (U+200F) so that CDate sees only the date text.
                            JpgInfo = JpgInfo.Replace(ChrW(8206), "")
                            JpgInfo = JpgInfo.Replace(ChrW(8207), "")
                            ÄndernJa = ÄndernJa + 1
                            ' ÄndernJa is increased before the parse. A value CDate cannot read
                            ' raises an error that is not caught in this branch.
                            FileIO.FileSystem.GetFileInfo(Delname).LastWriteTime = CDate(JpgInfo.ToString)
                        End If
                    End If
                Next
                Form1.TimerWartenBeep.Enabled = False
                Dateiliste.Clear()
                LblMoment.Visible = False
                Zeigdateien()
                Prompt = AnzahlJpgs.ToString & " JPG Dateien wurden überprüft." & vbNewLine &
                ÄndernJa & " davon wurden bearbeitet."
                mld.ShowDialog()
                Exit Sub
            Case MP2NachMP3C
                RichtigeEndung = ".mp2"
            Case MP3NachWavC
                RichtigeEndung = ".mp3"
                NachWavAktiv = True
            Case MP4NachMP3C
                RichtigeEndung = ".mp4"
            Case OpusNachMP3C
                RichtigeEndung = ".opus"
            Case VobNachMP3C
                RichtigeEndung = ".vob"
            Case WavNachMp3
                RichtigeEndung = ".wav"
            Case PdfLesbarkeit
                Dim SpeicherD As Integer = 0
                IstOkay = False
                Dim PdfDatei As String = ""
                For Each EinzelDatei As String In Dateiliste
                    If EinzelDatei.ToLower.EndsWith(".pdf") Then
                        ' The output name is the source path with " neu.pdf" added. It is reset
                        ' after each file, so every PDF gets its own name.
                        If PdfDatei = "" Then PdfDatei = EinzelDatei & " neu.pdf"
                        If IstOkay = False Then
                            ' Remembers the list position after the current index the first time a
                            ' PDF is found. With no PDF it stays 0.
                            SpeicherD = LBoxIndex + 1
                            IstOkay = True
                        End If
                        ' gswin64.exe is given bare file names, so the working directory must be
                        ' PpGsOrdner. The fixed input and output names are overwritten for each
                        ' file, and WaitForExit keeps the runs one after another.
                        ChDir(PpGsOrdner)
                        FileIO.FileSystem.CopyFile(EinzelDatei, PpGsOrdner & "\esinput.pdf", True)
                        Dim Argument = "-dBATCH -dNOPAUSE -sDEVICE=pdfwrite -sOutputFile=ausgabe.pdf esinput.pdf"
                        Using GsProzess = Process.Start(PpGsOrdner & "\" & "gswin64.exe", Argument)
                            GsProzess.WaitForExit()
                        End Using
                        FileIO.FileSystem.CopyFile(PpGsOrdner & "\ausgabe.pdf", PdfDatei, True)
                        PdfDatei = ""
                    End If
                Next
                Dateiliste.Clear()
                Zeigdateien()
                ' After the list is reloaded, the remembered row is selected, focused, scrolled
                ' into view and checked.
                LBoxIndex = SpeicherD
                Lsv.Items(LBoxIndex).Selected = True
                Lsv.Items(LBoxIndex).Focused = True
                Lsv.Items(LBoxIndex).EnsureVisible()
                Lsv.Items(LBoxIndex).Checked = True
                Exit Sub
            Case WavMaxC
                RichtigeEndung = ".wav"
                ' Besides WaveMaxAktiv, this path also reaches the ffmpeg check and gets
                ' NachMp3Aktiv set to True.
                WaveMaxAktiv = True
            Case MovNachMP3C
                RichtigeEndung = ".mov"
            Case M4ANachMP3C
                RichtigeEndung = ".m4a"
            Case Else
                Exit Sub
        End Select
        If BildKonvertieren Then
            ' i_ViewI_viewProg is preferred when it exists; otherwise the current i_ViewProg is
            ' kept. If neither file exists, the flag set in the case is cleared again.
            If File.Exists(i_ViewI_viewProg) Then i_ViewProg = i_ViewI_viewProg
            If Not File.Exists(i_ViewProg) Then
                Prompt = "Die Systemdatei ""i_view64.exe"" fehlt!" & vbNewLine &
                "Du musst zuerst das Zip-Archiv namens ""irfanview64.zip"" entpacken." & vbNewLine &
                "Ist easys auf C:\easys123\ installiert lautet der Zielordner:" & vbNewLine &
                "C:\easys123\programmdaten" & vbNewLine &
                "Entpackst Du das Archiv mit Easys lautet der Zielordner:C:\easys123\programmdaten\irfanview64" & vbNewLine &
                "Anschließend wird die Konvertierung klappen!"
                mld.ShowDialog()
                BmpNachIrgendwasAktiv = False
                Exit Sub
            End If
            BmpNachIrgendwasAktiv = True
            BgDosStarten()
            Exit Sub
        End If
        ' Every remaining audio or video case needs this ffmpeg path below Ppp.
        Dim m4anachmp3Ordner As String = Ppp & "m4anachmp3\bin\ffmpeg.exe"
        If Not File.Exists(m4anachmp3Ordner) Then
            Prompt = "Das externe Programm ""FFMpeg.exe"" fehlt." & vbNewLine &
            "Bitte entpacke das im Programmordner enthaltene ZIP-Archiv und kopiere" & vbNewLine &
            "den entstandenen Ordner ""m4aNachMP3"" in den Programmordner von Easys!"
            mld.ShowDialog()
            Exit Sub
        End If
        NachMp3Aktiv = True
        ' NachWavAktiv is not cleared in this handler. Once MP3 to WAV has been chosen, later
        ' conversions started from here also run with NachMp3Aktiv set to False.
        If NachWavAktiv = True Then NachMp3Aktiv = False
        BgDosStarten()
    End Sub

End Class
