Imports System.Reflection
Imports Easy

' J04 scan and read (S: the scanner stand-in yields the page image named in EASYS_SCANNER_IMAGE, tesseract reads it,
' the text lands in the OCR view, Ctrl+S saves it into the Ocr folder), J05 searchable PDF (Q, two pages merged
' into Pdf\ausgabe.pdf) and photocopy to JPG (F), with the rules they rest on.
Public Class ScanTests
    Private Shared Function F() As Form1
        Return Global.Easy.My.MyProject.Forms.Form1
    End Function

    ''' <summary>
    ''' Polls every 100 ms until the condition holds or sek seconds pass. It never fails by itself:
    ''' a timeout only shows up in the assertion that follows.
    ''' </summary>
    Private Shared Sub Warten(bis As Func(Of Boolean), Optional sek As Integer = 40)
        Dim ende = Now.AddSeconds(sek)
        While Not bis() AndAlso Now < ende
            Ui.Warte(100)
        End While
    End Sub

    ''' <summary>Lays a page image (ImageMagick) with the given text into the run folder and names it as the scanner's image.
    ''' One OpenMP thread for tesseract: on a busy machine its threads wait on each other for many seconds.</summary>
    Private Shared Function Seite(text As String) As String
        Dim bild = Module1.PpA & "scanseite.png"
        ' A white 1000x120 image with the text in black. The 1000-pixel width is what the
        ' photocopy test later expects of the JPG. Paths are passed with forward slashes because
        ' the external tools get them as plain arguments.
        Process.Start("convert", "-size 1000x120 xc:white -fill black -pointsize 40 -annotate +20+70 """ & text & """ " & bild.Replace("\", "/")).WaitForExit()
        ' Both variables are set on this process, so tools started from it later inherit them.
        Environment.SetEnvironmentVariable("EASYS_SCANNER_IMAGE", bild.Replace("\", "/"))
        Environment.SetEnvironmentVariable("OMP_THREAD_LIMIT", "1")
        Return bild
    End Function

    ''' <summary>
    ''' S scans and reads the page; ScanErfolg turns true once text recognition succeeded.
    ''' Ui.Eingabe supplies the file name asked for by Ctrl+S, so the text lands in
    ''' Ocr\scantest.txt.
    ''' </summary>
    <Fact>
    Public Sub J04_SLiestDieSeiteUndStrgSSpeichertDenText()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim bild = Seite("Das ist ein Test der Texterkennung")
                   Dim datei = Module1.PpOCR & "scantest.txt"
                   Try
                       Taste(F.tv, Keys.S)
                       Warten(Function() Module1.ScanErfolg)
                       Assert.Contains("Texterkennung", F.rtf.Text)
                       ' Ctrl+P prints the text: its plain lines get their print codes first, or the page never ends
                       Taste(F.rtf, Keys.P Or Keys.Control)
                       Ui.Eingabe = "scantest"
                       Taste(F.rtf, Keys.S Or Keys.Control)
                       Assert.Contains("Das ist ein Test der Texterkennung", File.ReadAllText(datei))
                       ' After saving, the main tree is shown again.
                       Assert.True(F.tv.Visible)
                   Finally
                       File.Delete(datei) : File.Delete(bild)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Only the first JaNein question is answered Yes here; later ones fall through to the default
    ''' handling. The first Q scans one page, and the second Q adds the second page and merges them.
    ''' </summary>
    <Fact>
    Public Sub J05_QFasstZweiSeitenZuEinemDurchsuchbarenPdfZusammen()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim bild = Seite("Erste Seite mit Text")
                   Dim pdf = Module1.PppAPDfDir
                   Dim vorher = Directory.GetFiles(pdf)
                   Dim fragen = 0
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d Is JaNein Then
                                       fragen += 1
                                       If fragen = 1 Then d.DialogResult = DialogResult.Yes : Return True
                                   End If
                                   Return False
                               End Function
                   Try
                       Taste(F.tv, Keys.Q)
                       Warten(Function() fragen = 1)
                       Taste(F.tv, Keys.Q)
                       Warten(Function() Ui.Gezeigt.Contains("Anzahl zusammengefasster Seiten: 2"))
                       Assert.Contains("Anzahl zusammengefasster Seiten: 2", Ui.Gezeigt)
                       ' Code page 28591 (Latin-1) maps each byte to one character, so the binary
                       ' PDF can be searched for its plain-text markers. "/Count 2" is the page
                       ' count of the page tree, and GlyphLessFont marks tesseract's invisible
                       ' text layer that makes the PDF searchable.
                       Dim aus = File.ReadAllText(pdf & "ausgabe.pdf", Text.Encoding.GetEncoding(28591))
                       Assert.Contains("/Count 2", aus)
                       Assert.Contains("GlyphLessFont", aus)
                   Finally
                       ' Only files that appeared during the test are deleted; PDFs that were
                       ' already there stay.
                       For Each d In Directory.GetFiles(pdf).Except(vorher) : File.Delete(d) : Next
                       File.Delete(bild)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Every JaNein question is answered No and counted, while other yes/no prompts get Yes through
    ''' Ui.Antwort. The photocopy comes first, then Q must still scan a single page into a
    ''' searchable ausgabe.pdf.
    ''' </summary>
    <Fact>
    Public Sub J05_QNachEinerFotokopieScanntInsPdf()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim bild = Seite("Nach der Fotokopie")
                   Dim pdf = Module1.PppAPDfDir
                   Dim vorher = Directory.GetFiles(pdf)
                   Dim fragen = 0
                   Ui.Antwort = DialogResult.Yes
                   Ui.Vorher = Function(d As Form) As Boolean
                                   If TypeOf d IsNot JaNein Then Return False
                                   fragen += 1 : d.DialogResult = DialogResult.No
                                   Return True
                               End Function
                   Try
                       Taste(F.tv, Keys.F)
                       Warten(Function() fragen = 1)
                       Taste(F.tv, Keys.Q)
                       Warten(Function() Ui.Gezeigt.Contains("Anzahl zusammengefasster Seiten: 1"))
                       Assert.Contains("GlyphLessFont", File.ReadAllText(pdf & "ausgabe.pdf", Text.Encoding.GetEncoding(28591)))
                   Finally
                       For Each d In Directory.GetFiles(pdf).Except(vorher) : File.Delete(d) : Next
                       File.Delete(bild)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' ausgabe.pdf is pre-filled with "alt" so the test can show that the photocopy leaves it
    ''' untouched. The hook only notes that a JaNein question came; Ui.Antwort answers it No.
    ''' </summary>
    <Fact>
    Public Sub J05_FFotokopiertNachJpgUndLaesstAusgabePdfStehen()
        Ui.Run(Sub()
                   Ui.Starte()
                   Dim bild = Seite("Fotokopie")
                   Dim jpg = Module1.PppAJPGDir, aus = Module1.PppAPDfDir & "ausgabe.pdf"
                   Dim vorher = Directory.GetFiles(jpg)
                   File.WriteAllText(aus, "alt")
                   Dim fertig = False
                   Ui.Antwort = DialogResult.No
                   Ui.Vorher = Function(d As Form) As Boolean
                                   fertig = fertig OrElse TypeOf d Is JaNein
                                   Return False
                               End Function
                   Try
                       Taste(F.tv, Keys.F)
                       Warten(Function() fertig)
                       ' A further second lets the JPG be written completely before it is opened.
                       Ui.Warte(1000)
                       Dim neu = Directory.GetFiles(jpg).Except(vorher).Single()
                       ' The bytes are read first and the bitmap built from a MemoryStream, so
                       ' GDI+ keeps no lock on the file and the cleanup can delete it. Width 1000
                       ' is that of the page image from Seite.
                       Assert.Equal(1000, New Drawing.Bitmap(New MemoryStream(File.ReadAllBytes(neu))).Width)
                       Assert.Equal("alt", File.ReadAllText(aus))
                   Finally
                       For Each d In Directory.GetFiles(jpg).Except(vorher) : File.Delete(d) : Next
                       File.Delete(aus) : File.Delete(bild)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LeereSeiteMeldetLeerseiteUndFuehrtZumBaum()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' An empty text gives a blank white page, which must be refused before
                   ' recognition with the Leerseite message; ScanErfolg stays false and the tree
                   ' is shown again.
                   Dim bild = Seite("")
                   Try
                       Taste(F.tv, Keys.S)
                       Warten(Function() Ui.Gezeigt.Contains("Leerseite - keine Texterkennung."))
                       Assert.Contains("Leerseite - keine Texterkennung.", Ui.Gezeigt)
                       Assert.False(Module1.ScanErfolg)
                       Assert.True(F.tv.Visible)
                   Finally
                       File.Delete(bild)
                   End Try
               End Sub)
    End Sub
End Class
