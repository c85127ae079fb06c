' Part of the main form that turns documents into plain text and runs page scanning in the
' background. WordNachText filters a binary Word file line by line into the file named by Abbild.
' Xml2Txt strips the tags from a Word XML file and leaves the text in B. BWNachPDF_DoWork scans
' one page with i_view32.exe and, when NachPdfScannen is set, makes it a numbered PDF whose name
' it appends to PdfDateikette. BWNachPDF_RunWorkerCompleted then counts the page and asks for
' another; on "no" it merges the collected PDFs with Ghostscript and resets that shared state.
Imports System.Data.OleDb
Imports CommonMark
Imports System.Threading 'möglicherweise für Thread.Sleep(zeit) nötig

Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

    Private Sub WordNachText(Condatei As String, ConFormat As Integer) 'ENTFERNT WORDDOKUMENT ALLES UNGÜLTIGE ..Konfile ist bereits da (wie auch in xml)  davon wird alles kopiert ConfFormat wird nicht verwendet
        ' L1 holds the read position, L4 counts lines written since the start or the last form
        ' feed, HG counts characters outside the allowed set and CF collects the allowed ones.
        Dim SS$ = "", ll% = 0, F1% = FreeFile(), S1$ = "", CF$ = "", IP% = 0, L1& = 0, L3& = 0, L4& = 0, L6% = 0, HG% = 0, B2$ = ""
        FileOpen(F1, Condatei, OpenMode.Binary)
        Dim l2& = LOF(F1), F2% = FreeFile()
        FileOpen(F2, Abbild, OpenMode.Output)
        ' Seek is 1-based, so the first 999 bytes are never read as text.
        Seek(F1, 1000)
EINLESEN:
        ' The loop ends once fewer than three bytes remain after the last line read; each GoTo
        ' EINLESEN re-enters here and skips the L4 increment at the end.
        Do While L1 + 2 < l2 'hier werden Text und Tabellen verarbeitet Schleife geht über alle Absätze   
            SS = LineInput(F1)
            L1 = Seek(F1)
            If SS = Chr(12) Then SS = " " : L4 = 0 '12=ZeilenvorschubCr  
            SS = SS.Replace(Chr(172), ChrW(128))'nur zum Verständnis von B2   172=klamer Aff senkrecht unten halbkreis offen
            SS = SS.Replace(Chr(7) & Chr(7), vbCrLf) 'Zweierstrich 7 =beep macht einen Zeilenvorschub im Word 
            SS = SS.Replace(Chr(7), " ") 'einerstrich  entspricht einem Leerzeichen
            HG = InStr(SS, vbCrLf)
            If HG > 0 Then Print(F2, SS) : Print(F2, vbCrLf) : GoTo EINLESEN
            If SS = "" Then Print(F2, vbCrLf) : GoTo EINLESEN
            HG = 0
            L6 = Len(SS)
            CF = ""
            If L6 < 9 And L4 = 0 Then GoTo EINLESEN 'verhindert allerersten falschen Satzspiegel (danach ist L4 größer 0)
            If L6 < 3 And L4 < 10 Then GoTo EINLESEN 'verhindert Ende des Dokuments (nur in Tabellen kleiner 3)
            For L5 As Integer = 1 To L6
                B2 = Mid(SS, L5, 1)      'Buchstabe wird für Vergleich großgeschrieben
                S1 = UCase(B2)
                ' Codes 132 and 147 are looked up as a double quote so they are kept, but the
                ' original character goes into CF.
                If Asc(S1) = 132 Or Asc(S1) = 147 Then S1 = Chr(34)
                ll = InStr(gZ & sZ & " -ÄÖÜ" & ChrW(128) & "@ß", S1) 'ChrW(128) = verändertes zeichen 172, 'gZ Gesperrte Zeichen im XML aufrufen und prüfen
                If ll = 0 Then HG += 1 Else CF &= B2              'ChrW(128) = klammer Aff senkrecht unten halbkreis offen
            Next
            ' Lines made almost wholly of disallowed characters are dropped: with L6 = 10, HG = 8
            ' gives 10 >= 10 and the line is skipped, while HG = 7 keeps it.
            If HG + 2 >= L6 Then GoTo EINLESEN
            If L6 = 1 Then
                Print(F2, CF)
                Print(F2, vbCrLf)
            Else
                If Len(CF) = 2 Then
                    B2 = CF.Substring(CF.Length - 1)
                    ll = InStr("J", B2)
                    If ll <> 0 Then GoTo EINLESEN
                End If
                ' FormatierAuf100 leaves its result in DruckES, which is written instead of CF.
                FormatierAuf100(CF, 80) : Print(F2, DruckES)
                Print(F2, vbCrLf)
            End If
            ' Only written lines raise L4, so lines shorter than 3 characters are dropped until
            ' ten lines have gone out since the last form feed.
            L4 += 1
        Loop
        FileClose(F2)
        FileClose(F1)
    End Sub

    Private Sub Xml2Txt(Dname As String) 'für Media  nach Docx

        Application.DoEvents()
        B = IO.File.ReadAllText(Dname)
        ' Whitespace is placed right after tab and paragraph tags so it survives the tag stripping
        ' below; any tag ending in ":p>" gets two carriage returns.
        B = B.Replace(":tab>", ":tab>" & Chr(9))
        B = B.Replace(":tabs>", ":tabs>" & Chr(9) & Chr(9))
        B = B.Replace(":p>", ":p>" & vbCr & vbCr)
        B = B.Replace("Â§", "§")
        Dim S$ = "", N1% = 0, ds$ = "", GA As Boolean
        B &= " "
        ' GA is true from "<" to its ">", and every character in that span, brackets included, is
        ' dropped: "<w:t>Hi</w:t>" gives "Hi". An unclosed "<" drops everything after it.
        For N1 = 0 To Len(B) - 1
            S = B.Substring(N1, 1)
            If S = "<" Then GA = True
            If S = ">" Then GA = False : S = ""
            If GA = True Then S = ""
            ds &= S
        Next
        B = ds

    End Sub

    Private Sub BWNachPDF_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BWNachPDF.DoWork

        Try
            ' Old scan.jpg files are deleted in both folders so a stale image is never copied.
            If File.Exists(Ppp & "scan.jpg") Then Kill(Ppp & "scan.jpg")
            ' ChDir sets the process's current folder, so the relative "scan.jpg" and i_view32.exe
            ' below resolve in the viewer folder.
            ChDir(Ppp & "iview438g\")
            If File.Exists("scan.jpg") Then Kill("scan.jpg")
            If ScanResult = DialogResult.Yes Then
                ' Print scan: hidden window (style 0), waits at most 30 s, and no file is copied
                ' in this branch.
                iE = Shell($"""i_view32.exe"" /print /scanhidden", 0, True, 30000)
            Else
                ' Shell waits for IrfanView without a time limit, so scan.jpg is written by now, or
                ' the copy below fails into the Catch.
                iE = Shell($"""i_view32.exe"" /scanhidden /convert=scan.jpg", 3, True, -1)
                xW()
                ' Without PDF mode the image is kept under iName in the JPG folder; in PDF mode it
                ' goes to Ppp for the OCR step.
                If NachPdfScannen = False Then FileCopy("scan.jpg", PppAJPGDir & iName) Else FileCopy("scan.jpg", Ppp & "scan.jpg")
                If NachPdfScannen Then
                    If File.Exists(PdfDatei) = True Then Kill(PdfDatei)
                    xW()
                    Tesserract(".jpg")
                    ' Polls every 100 ms until Tesserract's PDF appears or iE is zero.
                    Do Until File.Exists(PdfDatei) = True Or iE = 0
                        Thread.Sleep(100)
                    Loop
                    Dim bb% = 1000, newpdf$
                    ' Takes the first free name counting up from img1000.pdf: if img1000 and
                    ' img1001 exist, img1002.pdf is used.
                    Do
                        newpdf = "img" & Val(bb.ToString) & ".pdf"
                        If File.Exists(PppAPDfDir & newpdf) = False Then Exit Do
                        bb += 1
                    Loop
                    FileCopy(PdfDatei, PppAPDfDir & newpdf)
                    ' The leading space keeps the chain ready to append to the Ghostscript
                    ' arguments.
                    PdfDateikette &= " " & newpdf
                    TimerWartenBeep.Enabled = False
                End If
            End If

        Catch
            ' A non-Nothing Result marks failure; on success it stays Nothing, which
            ' RunWorkerCompleted tests.
            Prompt = ErrorToString() & vbCrLf & "Fehler beim Scannen oder Kopieren!" : e.Result = False
        End Try

    End Sub

    Private Sub BWNachPDF_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BWNachPDF.RunWorkerCompleted
        Application.DoEvents()
        TimerWartenBeep.Enabled = False
        If e.Result IsNot Nothing Then mld.ShowDialog()
        LblMoment.Visible = False : TxtStatus.Visible = True : tv.Visible = True : tv.Focus()
        JaNein.DialogResult = DialogResult.None
        Prompt = "nächste Seite scannen?" : JaNein.ShowDialog()
        ' The count is raised before the answer is read, so a page scanned without error is counted.
        If NachPdfScannen AndAlso e.Result Is Nothing Then WievieleBlätter += 1
        If JaNein.DialogResult = DialogResult.Yes Then
            WarteBisAktiv(Me)
            ' Mono sends keys to the window focused when they are sent, so the question that "f" asks
            ' dropped the "n" sent with it to the main window: the "n" follows once the question is
            ' active and has its German buttons ("&Nein").
            If NachPdfScannen = False Then
                SendKeys.Send("f")
                Dim t As New Windows.Forms.Timer With {.Interval = 100}, bis As Date = Now.AddSeconds(2)
                AddHandler t.Tick, Sub()
                                       If (ActiveForm Is Nothing Or ActiveForm Is Me) And Now < bis Then Exit Sub
                                       ' Disposing stops the timer, so the keys below are sent
                                       ' only once.
                                       t.Dispose()
                                       FormenAnschließen(Nothing, Nothing)
                                       SendKeys.Send("n")
                                   End Sub
                t.Start()
            Else
                SendKeys.Send("q")
            End If
        ElseIf NachPdfScannen Then
            ' The inputs come from PdfDateikette; ausgabe.pdf is written to the current folder set
            ' on the next line.
            Dim pdfPara As String = "-dBATCH -dNOPAUSE -sDEVICE=pdfwrite -sOutputFile=ausgabe.pdf" & PdfDateikette
            ChDir(PpA & "Pdf")
            Dim psi As Process = Process.Start(PpGsOrdner & "\gswin64.exe", pdfPara)
            ' Waiting here means ausgabe.pdf is complete before it is inserted.
            psi.WaitForExit()
            Prompt = "Anzahl zusammengefasster Seiten: " & WievieleBlätter.ToString : mld.ShowDialog()
            ' Resetting lets the next PDF scan start with an empty chain and a zero count.
            NachPdfScannen = False : PdfDateikette = "" : WievieleBlätter = 0
            WarteBisAktiv(Me)
            SendKeys.Send("a")
            WarteBisAktiv(My.Forms.DateiEinfügen)
            SendKeys.Send("pdf{ENTER}ausgabe.pdf")
        End If

    End Sub

    ' SendKeys goes to the active form. Under Mono the window manager makes a form active only some
    ' time after the dialog before it has closed or after it is shown, so each SendKeys waits for
    ' its form (at most 2 s).
    Private Sub WarteBisAktiv(f As Form)
        Dim bis As Date = Now.AddSeconds(2)
        ' DoEvents lets activation messages arrive; after 2 s the loop returns anyway and the keys
        ' go to whatever form is active.
        Do Until ActiveForm Is f Or Now > bis : Application.DoEvents() : Loop
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base disposal sits in Finally, so it runs even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LstWahl = New System.Windows.Forms.ListBox()
        Me.rtf = New System.Windows.Forms.RichTextBox()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.CmExtras = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmBlock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LstNeue = New System.Windows.Forms.ListBox()
        Me.LblHilfe = New System.Windows.Forms.Label()
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerZeitStartzurMinute = New System.Windows.Forms.Timer(Me.components)
        Me.TimerNotification = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Timerbeta = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCloudWatch = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDemo = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMakro = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProc = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSayAbFokus = New System.Windows.Forms.Timer(Me.components)
        Me.Timertermin = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWartenAufTif = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWartenBeep = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWiaDialogClose = New System.Windows.Forms.Timer(Me.components)
        Me.LblMoment = New System.Windows.Forms.Label()
        Me.TimerSayAll = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSay = New System.Windows.Forms.Timer(Me.components)
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        Me.LabelVorRichEditNötig = New System.Windows.Forms.Label()
        Me.TimerNachVideoEnde = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUSB = New System.Windows.Forms.Timer(Me.components)
        Me.BWNachPDF = New System.ComponentModel.BackgroundWorker()
        Me.BgNachPDFLbl = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.LstWahl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstWahl.FormattingEnabled = True
        Me.LstWahl.Location = New System.Drawing.Point(10, 100)
        Me.LstWahl.Name = "LstWahl"
        Me.LstWahl.Size = New System.Drawing.Size(120, 93)
        Me.LstWahl.TabIndex = 0
        Me.LstWahl.Visible = False
        Me.rtf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtf.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtf.Location = New System.Drawing.Point(8, 7)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(1020, 500)
        Me.rtf.TabIndex = 1
        Me.rtf.Text = ""
        Me.tv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tv.Location = New System.Drawing.Point(100, 100)
        Me.tv.Name = "tv"
        Me.tv.Size = New System.Drawing.Size(350, 300)
        Me.tv.TabIndex = 2
        Me.tv.Visible = False
        Me.CmExtras.Name = "CmExtras"
        Me.CmExtras.Size = New System.Drawing.Size(61, 4)
        Me.CmBlock.Name = "CmBlock"
        Me.CmBlock.Size = New System.Drawing.Size(61, 4)
        Me.LstNeue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstNeue.FormattingEnabled = True
        Me.LstNeue.Location = New System.Drawing.Point(100, 100)
        Me.LstNeue.Name = "LstNeue"
        Me.LstNeue.Size = New System.Drawing.Size(350, 288)
        Me.LstNeue.TabIndex = 5
        Me.LstNeue.UseTabStops = False
        Me.LstNeue.Visible = False
        Me.LblHilfe.AutoSize = True
        Me.LblHilfe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblHilfe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHilfe.Location = New System.Drawing.Point(510, 200)
        Me.LblHilfe.Name = "LblHilfe"
        Me.LblHilfe.Size = New System.Drawing.Size(2, 19)
        Me.LblHilfe.TabIndex = 7
        Me.LblHilfe.UseCompatibleTextRendering = True
        Me.LblHilfe.UseMnemonic = False
        Me.LblHilfe.Visible = False
        Me.TimerUpdate.Interval = 10000
        Me.TimerNotification.Interval = 90000
        Me.PictureBox1.AccessibleName = "Grafikanzeige"
        Me.PictureBox1.Location = New System.Drawing.Point(0, 1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 600)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        Me.PrintDialog1.UseEXDialog = True
        Me.Timerbeta.Interval = 60000
        Me.TimerCloudWatch.Interval = 5000
        Me.TimerDemo.Interval = 60000
        Me.TimerMakro.Interval = 400
        Me.TimerProc.Interval = 2000
        Me.TimerSayAbFokus.Interval = 300
        Me.Timertermin.Interval = 60000
        Me.TimerWartenAufTif.Interval = 1000
        Me.TimerWartenBeep.Interval = 5000
        Me.TimerWiaDialogClose.Interval = 4000
        Me.LblMoment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblMoment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblMoment.Location = New System.Drawing.Point(20, 250)
        Me.LblMoment.Name = "LblMoment"
        Me.LblMoment.Size = New System.Drawing.Size(300, 100)
        Me.LblMoment.TabIndex = 9
        Me.LblMoment.Text = "Label1"
        Me.LblMoment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblMoment.UseCompatibleTextRendering = True
        Me.LblMoment.UseMnemonic = False
        Me.LblMoment.Visible = False
        Me.TimerSayAll.Interval = 300
        Me.TimerSay.Interval = 300
        Me.TxtStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtStatus.Location = New System.Drawing.Point(10, 600)
        Me.TxtStatus.MaxLength = 200
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ShortcutsEnabled = False
        Me.TxtStatus.Size = New System.Drawing.Size(600, 20)
        Me.TxtStatus.TabIndex = 10
        Me.TxtStatus.TabStop = False
        Me.LabelVorRichEditNötig.AutoSize = True
        Me.LabelVorRichEditNötig.Location = New System.Drawing.Point(0, 0)
        Me.LabelVorRichEditNötig.Name = "LabelVorRichEditNötig"
        Me.LabelVorRichEditNötig.Size = New System.Drawing.Size(10, 13)
        Me.LabelVorRichEditNötig.TabIndex = 11
        Me.LabelVorRichEditNötig.Text = " "
        Me.TimerUSB.Interval = 5000
        Me.BgNachPDFLbl.AutoSize = True
        Me.BgNachPDFLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BgNachPDFLbl.Location = New System.Drawing.Point(240, 100)
        Me.BgNachPDFLbl.Name = "BgNachPDFLbl"
        Me.BgNachPDFLbl.Size = New System.Drawing.Size(73, 13)
        Me.BgNachPDFLbl.TabIndex = 12
        Me.BgNachPDFLbl.Text = "Scannen läuft"
        Me.BgNachPDFLbl.Visible = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1012, 766)
        Me.Controls.Add(Me.BgNachPDFLbl)
        Me.Controls.Add(Me.LabelVorRichEditNötig)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.LblMoment)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LblHilfe)
        Me.Controls.Add(Me.LstNeue)
        Me.Controls.Add(Me.tv)
        Me.Controls.Add(Me.rtf)
        Me.Controls.Add(Me.LstWahl)
        Me.Name = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
