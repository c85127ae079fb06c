' Prints the program's text page by page through one PrintDocument. Druck splits DruckES into
' lines, wraps lines longer than zZ characters at a space, and collects up to zS lines in DruckES
' before passing each page to DruckeFormatierteSeite. DruckeFormatierteSeite shows the print
' dialog at most for the first page, or redirects the page to UmleitDatei, and otherwise calls
' docToPrint.Print. Each Print raises document_PrintPage, which reads the current page from
' DruckES, interprets the embedded star codes for position, style and size, and draws the text
' segments. The shared fields DruckES, VieleSeiten, PrinterDialogNichtZeigen and DruckAbbruch
' carry state between these steps, so DruckES holds exactly the page that Print will draw.
Imports Microsoft.VisualBasic.Constants
Imports System.Drawing.Printing
Imports System.IO
Imports Ionic.Zip
Imports S22.Imap
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Drawing.Text
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page from DruckES or, when RtfAktiv is set, the plain text of texte.rtf in its
    ''' selection font at 10,10. Each line is cut into segments at star codes; a segment is drawn at
    ''' XPos/YPos, and XPos then advances by its measured width. As a side effect it writes a
    ''' per-line height log to Ppp + "VertikalAbstand.txt".
    ''' </summary>
    Private Sub document_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles docToPrint.PrintPage
        Dim VertikalAbstand As String = ""

        rtfDruck = texte.rtf
        ' Mono draws on the printer one 1/100 inch as one point (a page of 827 x 1169 on A4's 595 x 842
        ' points), so the text came out 100/72 too large and ran off the page's right edge.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then e.Graphics.ScaleTransform(0.72F, 0.72F)
        If RtfAktiv Then e.Graphics.DrawString(rtfDruck.Text, rtfDruck.SelectionFont, Brushes.Black, 10, 10) : Exit Sub
        Dim DruckArray As Array
        DruckArray = DruckES.Split(vbLf)
        ' These are start values in page units, and a line's X or Y code overrides them. XPos is
        ' not reset for later lines, so a line without an X code continues where the previous
        ' line's text ended.
        YPos = 20 : 'Position oben
        XPos = 25 : '  Position links
        ' aktuelle schrift und Größe setzen
        pFont = New Font(sTyp, sSize, FontStyle.Regular)

        Hüpf = 0
        Dim PrinterText As String = ""

        ' pHHight and YPosTotal start at -1, so a line of five characters or fewer adds the last
        ' measured character height, or -1 if nothing was drawn yet, to YPosTotal.
        Dim pHHight As Integer = -1
        XPosNew = -1
        YPosNew = -1
        YPosTotal = -1
        If PrinterText <> "" Then e.Graphics.DrawString(PrinterText, pFont, Brushes.Black, XPos, YPos)
        For i = 0 To DruckArray.Length - 1
            ' Lines of five characters or fewer are not drawn but still advance YPos by one font
            ' line.
            If Len(DruckArray(i)) > 5 Then

                Hüpf = 0
                XPosNew = -1
                YPosNew = -1
                ' Each pass removes one leading code and/or one text segment from the line and
                ' draws that segment. Continue Do restarts at once when the stripped line begins
                ' with another code, and the loop ends when only whitespace remains.
                Do
                    PrinterText = ""

                    If Len(DruckArray(i)) - 4 < 0 Then Exit Do
                    ' Every path through this For ends in Exit For or Continue Do while n = 0, so
                    ' codes are recognized only at the start of the remaining line.
                    For n = 0 To Len(DruckArray(i)) - 4
                        If Not (n + 6 > Len(DruckArray(i))) Then
                            ' Hier soll überprüft werden, ob die "X"- und /oder "Y"- Koordinaten enthalten sind.
                            If XP.Contains(DruckArray(i).ToString.Substring(n, 6)) Then
                                ' A position code is six characters with three digits after the
                                ' first two, so "*X050*" gives XPosNew 50, which later becomes
                                ' XPos 200. Substring(6) then drops the code from the front of the
                                ' line.
                                XPosNew = Val(DruckArray(i).ToString.Substring(n + 2, 3))
                                DruckArray(i) = DruckArray(i).ToString.Substring(6)

                                Dim Hüpf8 As Integer = DruckArray(i).ToString.IndexOf("*")
                                ' The text runs up to the next star. In Braille printing a star
                                ' after an X code is not a delimiter, and the rest of the line is
                                ' taken as text. A star right after the code means another code
                                ' follows, so the loop starts over.
                                If Hüpf8 <> -1 And BrailleDruck = False Then
                                    If Hüpf8 = 0 Then Continue Do
                                    Hüpf = Hüpf8
                                Else
                                    Hüpf = Len(DruckArray(i.ToString))
                                End If
                                PrinterText = DruckArray(i).ToString.Substring(0, Hüpf)
                                Exit For

                            ElseIf DruckArray(i).ToString.Substring(n, 2) = "*Y" Then
                                YPosNew = Val(DruckArray(i).ToString.Substring(n + 2, 3))
                                DruckArray(i) = DruckArray(i).ToString.Substring(6)

                                Dim Hüpf7 As Integer = DruckArray(i).ToString.IndexOf("*")
                                If Hüpf7 <> -1 Then
                                    If Hüpf7 = 0 Then Continue Do
                                    Hüpf = Hüpf7
                                Else
                                    Hüpf = Len(DruckArray(i.ToString))
                                End If
                                PrinterText = DruckArray(i).ToString.Substring(0, Hüpf)
                                Exit For
                            End If
                        End If
                        If Not (n + 4 > Len(DruckArray(i))) Then
                            IstOkay = False
                            ' Among the four-character style codes, each A code switches to one
                            ' style and any E code returns to regular. A two-digit number from 08
                            ' to 20 sets sSize, so "*12*" gives 12 points. Styles do not combine,
                            ' since each code builds a new Font.
                            Select Case DruckArray(i).ToString.Substring(n, 4)
                                Case "*DA*"
                                    pFont = New Font(sTyp, sSize, FontStyle.Strikeout)
                                    IstOkay = True
                                Case "*FA*"
                                    pFont = New Font(sTyp, sSize, FontStyle.Bold)
                                    IstOkay = True
                                Case "*KA*"
                                    pFont = New Font(sTyp, sSize, FontStyle.Italic)
                                    IstOkay = True
                                Case "*UA*"
                                    pFont = New Font(sTyp, sSize, FontStyle.Underline)
                                    IstOkay = True
                                Case "*DE*", "*FE*", "*KE*", "*UE*"
                                    pFont = New Font(sTyp, sSize, FontStyle.Regular)
                                    IstOkay = True
                                Case "*08*", "*09*", "*10*", "*11*", "*12*", "*13*", "*14*", "*15*", "*16*", "*17*", "*18*", "*19*", "*20*"
                                    sSize = Val(DruckArray(i).ToString.Substring(n + 1, 2))
                                    pFont = New Font(sTyp, sSize, FontStyle.Regular)
                                    IstOkay = True
                            End Select
                            If IstOkay Then
                                ' The code is taken off the front of the line, and the text up to
                                ' the next star becomes the segment.
                                DruckArray(i) = DruckArray(i).ToString.Substring(4)
                                Dim Hüpf2 As Integer = DruckArray(i).ToString.IndexOf("*")
                                If Hüpf2 <> -1 Then
                                    If Hüpf2 = 0 Then Continue Do
                                    Hüpf = Hüpf2
                                Else
                                    Hüpf = Len(DruckArray(i.ToString))
                                End If
                                PrinterText = DruckArray(i).ToString.Substring(0, Hüpf)
                                Exit For
                            End If
                        End If
                        ' A star at the start that is not a known code is printed with the
                        ' segment, so "*abc*def" draws "*abc" and leaves "*def" for the next pass.
                        ' A doubled star drops the first star and retries.
                        If DruckArray(i).ToString.StartsWith("*") Then
                            Dim Hüpf5 As Integer = DruckArray(i).ToString.Substring(1).IndexOf("*")
                            If Hüpf5 <> -1 Then
                                If Hüpf5 = 0 Then DruckArray(i) = (DruckArray(i).ToString.Substring(1)) : Continue Do
                                Hüpf = Hüpf5 + 1
                            Else
                                Hüpf = Len(DruckArray(i.ToString))
                            End If
                            PrinterText = DruckArray(i).ToString.Substring(0, Hüpf)
                        Else

                        End If
                        Exit For
                    Next
                    ' Coordinates in codes are multiplied by 4 to get page units, and the -1 reset
                    ' keeps a code from applying to later segments.
                    If XPosNew <> -1 Then XPos = Int(XPosNew * 4)
                    XPosNew = -1
                    If YPosNew <> -1 Then YPos = Int(YPosNew * 4)
                    YPosNew = -1
                    If PrinterText <> "" Then
                        e.Graphics.DrawString(PrinterText, pFont, Brushes.Black, XPos, YPos)
                        ' XPos moves past the drawn text, so the next segment continues on the
                        ' same line.
                        ' A space before a print code counts: Windows pads the measured width, Mono does not.
                        Dim XHüpf As Integer = e.Graphics.MeasureString(PrinterText, pFont, New PointF(0, 0), New StringFormat(StringFormatFlags.MeasureTrailingSpaces)).Width
                        XPos += XHüpf
                        ' The height of the segment's first character is kept for the line's entry
                        ' in the VertikalAbstand log.
                        pHHight = Int(e.Graphics.MeasureString(PrinterText.Substring(0, 1), pFont).Height)

                        ' Removing the drawn characters lets the next pass start at the following
                        ' code.
                        DruckArray(i) = DruckArray(i).ToString.Substring(Hüpf)
                    End If

                    DruckArray(i) = DruckArray(i).ToString.TrimEnd
                    If DruckArray(i).ToString.Trim = "" Then Exit Do
                Loop
            End If
            YPosTotal += pHHight
            VertikalAbstand += "Zeile " + (i + 1).ToString + " Zeilenhöhe: " + pHHight.ToString + "Y: " + YPosTotal.ToString + vbCrLf
            ' The line advances by the current font's line spacing, so a size code changes the
            ' spacing below its line.
            YPos += pFont.GetHeight(e.Graphics)
        Next
        ' The log is overwritten on each printed page.
        File.WriteAllText(Ppp + "VertikalAbstand.txt", VertikalAbstand)

    End Sub

    ''' <summary>
    ''' Splits DruckES into pages of zS lines with at most zZ characters each and prints them one by
    ''' one, and a line ending in *neueseite* forces a page break. Mail merge uses fixed limits of
    ''' 150 by 200 and Braille uses its own. Otherwise KlapptDerDruck runs first, and a Cancel
    ''' result in mld stops printing.
    ''' </summary>
    Sub Druck()
        ZumEmenüZeichenproZeileUndSeiteBerechnen()
        If SerienBriefIstAktiv Then
            zZ = 150 : zS = 200
        Else
            If Not RtfAktiv Then
                ' The result is set to OK beforehand, so only a Cancel set during KlapptDerDruck
                ' stops the print.
                mld.DialogResult = DialogResult.OK
                KlapptDerDruck(DruckES)
                If mld.DialogResult = DialogResult.Cancel Then Exit Sub
            End If
        End If
        If BrailleDruck Then zS = BrlSeiteI : zZ = BrlZeileI
        If EtikettenDruckIstAktiv Then DruckGrößeI = 11 : DruckFontI = 0
        sTyp = "Arial"
        If DruckFontI = 1 Then
            sTyp = "Courier New"
        End If
        sSize = DruckGrößeI
        Dim SeitenZeile As Integer = 0
        DruckES = DruckES.Replace("*x020*", "*X000*")
        Dim DruckArray As Array
        DruckArray = DruckES.Split(vbLf)
        Dim Zeilenteil As String = ""
        DruckES = ""
        Dim txt As String = ""
        Dim Steuerzeichen As String = ""
        DruckAbbruch = False
        For i = 0 To DruckArray.Length - 1
' After a split the code jumps back here, so the rest of the long line is checked again for a full
' page and for length.
Wiederhol:
            ' A page-break marker empties the line and marks the page as full, so the collected
            ' page is printed first and an empty line begins the next page.
            If DruckArray(i).ToString.ToLower.EndsWith("*neueseite*") Then
                DruckArray(i) = ""
                SeitenZeile = zS
            End If
            ' When the page is full it is printed, DruckES is reset for the next page, and
            ' VieleSeiten is set so later pages skip the print dialog. A Cancel in that dialog
            ' ends the whole job.
            If SeitenZeile = zS Then
                DruckeFormatierteSeite()
                If DruckAbbruch Then
                    DruckAbbruch = False : VieleSeiten = False : Exit Sub
                End If
                DruckES = ""
                SeitenZeile = 0
                VieleSeiten = True
            End If
            If Not DruckArray(i).ToString.ToLower.EndsWith("*neueseite*") Then

                ' The line wraps at the last space before zZ, and any leading code counts toward
                ' zZ. With zZ 10, "aaaa bbbb cccc" emits "aaaa bbbb" and keeps "cccc"; with no
                ' space after position 0 the cut is hard at zZ. The first six characters, when
                ' they start with a star, are put before the remainder again.
                If DruckArray(i).ToString.Length > zZ Then
                    Steuerzeichen = DruckArray(i).ToString.Substring(0, 6)
                    If Not Steuerzeichen.StartsWith("*") Then Steuerzeichen = ""
                    txt = DruckArray(i)
                    Zeilenteil = txt.Remove(zZ)
                    Dim Xi As Integer = Zeilenteil.LastIndexOf(" ")

                    If Xi <= 0 Then Xi = zZ
                    DruckES = DruckES & Zeilenteil.Remove(Xi) + vbLf
                    SeitenZeile = SeitenZeile + 1
                    DruckArray(i) = Steuerzeichen + txt.Remove(0, Xi).TrimStart
                    GoTo Wiederhol
                Else
                    DruckES = DruckES & DruckArray(i) & vbLf
                    SeitenZeile = SeitenZeile + 1
                End If
            End If
        Next
        ' The last page, which may be partial, is printed after the loop, and VieleSeiten is
        ' cleared so the next job shows the dialog again.
        DruckeFormatierteSeite()
        VieleSeiten = False
    End Sub
    ''' <summary>
    ''' Outputs the page currently in DruckES. On the first page (VieleSeiten not set) it either
    ''' writes DruckES to UmleitDatei, replacing the file, or shows PrintDialog1. Later pages are
    ''' appended to UmleitDatei or printed directly, and each Print call raises document_PrintPage,
    ''' which reads DruckES.
    ''' </summary>
    Private Sub DruckeFormatierteSeite()
        Try

            'also schauen wir, ob wir Druck Zeigen oder gleich drucken
            If PrinterDialogNichtZeigen Then
                docToPrint.Print()
                Exit Sub
            End If
            PrinterDialogNichtZeigen = False

            If Not VieleSeiten Then
                If UmleitDatei <> "" Then
                    File.WriteAllText(UmleitDatei, DruckES)
                    Prompt = "Druckdatei wurde nach " + UmleitDatei + " umgeleitet."
                    mld.ShowDialog()
                Else
                    PrintDialog1.AllowPrintToFile = False
                    PrintDialog1.AllowSomePages = True
                    PrintDialog1.ShowHelp = False
                    PrintDialog1.Document = docToPrint
                    Dim dr As DialogResult = PrintDialog1.ShowDialog()
                    If dr = Windows.Forms.DialogResult.OK Then
                        ' In mail merge this OK is remembered, so later calls print without the
                        ' dialog.
                        If SerienBriefIstAktiv Then PrinterDialogNichtZeigen = True
                        ' Mono's dialog wraps the controller in a "Printing" window that keeps the keyboard.
                        docToPrint.PrintController = New StandardPrintController
                        docToPrint.Print()
                    End If
                    ' Druck checks DruckAbbruch after each page and stops the job.
                    If dr = DialogResult.Cancel Then DruckAbbruch = True
                End If
            Else
                If UmleitDatei <> "" Then
                    My.Computer.FileSystem.WriteAllText(UmleitDatei, DruckES, True)
                Else
                    docToPrint.Print()
                End If
            End If
        Catch
            ' Any failure in writing or printing is reported in a message box, and error number 5
            ' adds a question about whether the printer is ready.
            Prompt = "Es gibt Probleme beim Drucken."
            If Err.Number = 5 Then Prompt += " Ist der Drucker betriebsbereit?"
            xf()
            MessageBox.Show(Prompt + vbLf + ErrorToString(), "Information")
        End Try
    End Sub
End Class
