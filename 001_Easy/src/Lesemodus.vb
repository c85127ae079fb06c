''' <summary>
''' Shows the table in EingabeES as a read-only view that fits the Braille line width BzbI.
''' TSpaltenAngleichenSub splits each row on runs of two or more spaces and pads every column to its
''' widest cell. ZeigabSpalte then cuts out the columns from VonSpalte onward that fit into BzbI
''' characters and puts them into rtf, and BauStatusAuf maps the caret to a row and column for the
''' status label. Key handlers move the caret between columns or slide the window, while the context
''' menu changes alignment, prints or saves. All of these share the widths in sB and the window
''' bounds VonSpalte/BisSpalte, so the padding must run before the window is drawn.
''' </summary>
Public Class Lesemodus
    Const LBündig = "Linksbündige Spaltenausrichtung"
    Const RBündig = "Rechtsbündige Spaltenausrichtung"
    Dim AktSpalte As Integer = 1
    Dim AktZeile As Integer = 0
    ''' <summary>
    ''' 1 pads cells on the right (left aligned) and 2 pads on the left (right aligned); right
    ''' alignment is the default.
    ''' </summary>
    Dim Ausrichtung As Integer = 2
    Dim B As String = ""
    Dim BisSpalte As Integer = 1
    Dim SOffset As Integer = 0
    Dim S As Array
    Dim SpaltenNamen As Array
    ''' <summary>
    ''' Widest cell length per column, indexed from 0. Each column takes sB(i)+2 characters
    ''' including its two-space gap, and entries only ever grow.
    ''' </summary>
    Dim sB(64) As Integer
    Dim TrennLinie As String = ""
    Dim VonSpalte As Integer = 1
    Dim Z As Array
    Dim ZeilenanfangIndex As Integer = 0

    Private Sub BauStatusAuf()
        Dim rSt As Integer = 0
        Dim sp As Integer = 0
        Dim sSt As Integer = 0

        ' rSt is the 1-based caret position in the line. The loop adds width plus gap per visible
        ' column until the sum reaches rSt. With widths 5 and 3, caret offset 6 gives rSt 7 <= 7,
        ' so column 1; offset 7 gives rSt 8 > 7, then 12, so column 2.
        rSt = rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine + 1
        For sp = VonSpalte To S.Length - 1
            sSt = sSt + sB(sp - 1) + 2
            If rSt <= sSt Then Exit For
        Next
        AktZeile = rtf.GetLineFromCharIndex(rtf.GetFirstCharIndexOfCurrentLine) + 1
        ' If no sum reaches rSt, the loop variable ends one past its bound, that is S.Length.
        AktSpalte = sp
        ZeilenanfangIndex = rtf.GetFirstCharIndexOfCurrentLine
        LblStatus.Text = SpaltenNamen(sp - 1).ToString + "  Zeile: " + AktZeile.ToString + "  Spalte: " +
                         AktSpalte.ToString + " von " + S.Length.ToString
    End Sub

    Private Sub Cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Cm.ItemClicked
        Dim s As String
        Cm.Close()
        s = e.ClickedItem.ToString
        Select Case s
            Case LBündig
                Ausrichtung = 1
                ' Re-pads all rows with the new alignment, redraws the same window and puts the
                ' caret back where it was when the menu opened.
                TSpaltenAngleichenSub()
                ZeigabSpalte(VonSpalte)
                BauStatusAuf()
                rtf.SelectionStart = OffsetimDS
            Case RBündig
                Ausrichtung = 2
                TSpaltenAngleichenSub()
                ZeigabSpalte(VonSpalte)
                BauStatusAuf()
                rtf.SelectionStart = OffsetimDS
            Case "Drucken   Strg+P"
                DruckES = rtf.Text
                Form1.Druck()
            Case "Speichern unter    Strg+U"
                SichernUnter()
        End Select
    End Sub

    Private Sub Lesemodus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Problems are reported only through Prompt; a non-empty Prompt shows mld and closes the
        ' form before anything is drawn.
        TSpaltenAngleichenSub()
        If Prompt <> "" Then
            mld.ShowDialog()
            Me.Close()
            Exit Sub
        End If
        ZeigabSpalte(VonSpalte)
        BauStatusAuf()
        ' Entries are added once; their texts must match the Select Case strings in Cm_ItemClicked
        ' exactly.
        If Cm.Items.Count = 0 Then
            Cm.Items.Add(LBündig)
            Cm.Items.Add(RBündig)
            Cm.Items.Add("Speichern unter    Strg+U")
            Cm.Items.Add("Drucken   Strg+P")
        End If
    End Sub

    Private Sub Lesemodus_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.Shift Or Keys.T
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select
    End Sub

    Private Sub Lesemodus_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        Select Case e.KeyData
            Case Keys.Shift Or Keys.F10, Keys.Apps
                ' The caret is stored before the menu takes focus, so an alignment change can
                ' restore it.
                OffsetimDS = rtf.SelectionStart
                Cm.Show()
                Cm.Focus()
            Case Keys.H Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.Space Or Keys.Control
                e.SuppressKeyPress = True
                Prompt = "## Lesemodus für Tabellen"
                mld.ShowDialog()
                If mld.DialogResult <> System.Windows.Forms.DialogResult.None Then mld.Close()
            Case Keys.Left Or Keys.LButton Or Keys.MButton Or Keys.Control Or Keys.Space
                'Strg+Pfeil links
                e.SuppressKeyPress = True
                ' In the first visible column with hidden columns to the left, the window shifts
                ' one column left instead of moving the caret.
                If VonSpalte > 1 AndAlso AktSpalte = VonSpalte Then
                    VonSpalte -= 1
                    ZeigabSpalte(VonSpalte)
                    BauStatusAuf()
                    Exit Sub
                End If
                ZurVorherigenSpalte()
            Case Keys.Right Or Keys.LButton Or Keys.RButton Or Keys.MButton Or Keys.Control Or Keys.Space
                'Strg+Pfeil rechts
                e.SuppressKeyPress = True
                ' The row number is kept because ZeigabSpalte replaces the whole text.
                Dim zeile As Integer = AktZeile
                ' When the last table column is already visible, or the caret is not in the last
                ' visible column, only the caret moves.
                If S.Length <= BisSpalte Then
                    ZurNächstenSpalte()
                    Exit Sub
                End If
                If AktSpalte <> BisSpalte Then
                    ZurNächstenSpalte()
                    Exit Sub
                End If
                'Spaltenwechsel:
                VonSpalte += 1
                ZeigabSpalte(VonSpalte)
                Dim ZStart As Integer = 0
                ' Finds the start of the same row in the redrawn text by stepping over zeile-1
                ' line feeds.
                For i As Integer = 1 To zeile - 1
                    Dim offs As Integer = CInt(rtf.Text.Substring(ZStart).IndexOf(vbLf))
                    ZStart += offs + 1
                Next
                Dim SOffset As Integer = 0
                ' By now ZeigabSpalte has updated BisSpalte, so this sum is the offset of the new
                ' last visible column, where the caret lands.
                For i As Integer = VonSpalte To BisSpalte - 1
                    SOffset += sB(i - 1) + 2
                Next
                rtf.SelectionStart = ZStart + SOffset
            Case Keys.P Or Keys.Control
                'Strg+P
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.U Or Keys.Control
                'Strg+U Dokument sichern:
                SichernUnter()
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub rtf_SelectionChanged(sender As Object, e As EventArgs) Handles rtf.SelectionChanged
        BauStatusAuf()
    End Sub

    Private Sub SichernUnter()
        ' 6 equals vbYes, so a new file is written without a question; only an existing file asks
        ' to overwrite.
        Dim Mb As Integer = 6
        ' texte.SichernUnter sets the editor's TxtName; the editor keeps its own file.
        Dim EditorDatei As String = TxtName
        texte.SichernUnter()
        If EingabeES = "" Then TxtName = EditorDatei : Exit Sub
        SuffixundOrdnerDran()
        ' Plain text is written, so a .rtf name gets a .txt ending.
        If TxtName.ToLower.EndsWith(".rtf") Then TxtName = TxtName.Substring(0, TxtName.Length - 3) + "txt"
        BlockInhalt = rtf.Text
        'Testen, ob Datei existiert, dann Warnung:
        If My.Computer.FileSystem.FileExists(TxtName) Then
            Mb = MsgBox(TxtName + " Datei existiert schon!" + "Überschreiben?", MsgBoxStyle.YesNo, "Abfrage")
        End If
        If Mb = vbYes Then
            ' Removing CR first and then turning each LF into CRLF gives uniform CRLF line ends,
            ' written in code page 1252.
            BlockInhalt = BlockInhalt.Replace(vbCr, "")
            BlockInhalt = BlockInhalt.Replace(vbLf, vbCrLf)
            My.Computer.FileSystem.WriteAllText(TxtName, BlockInhalt, False, System.Text.Encoding.GetEncoding(1252))
            Xk()
        End If
        TxtName = EditorDatei
    End Sub

    Private Sub TSpaltenAngleichenSub()
        Dim lS As Integer = 0
        Dim lsSp As Integer = 0
        Dim SpaltenNamenanzahl As Integer = 0      'Anzahl der Spaltennamen
        Dim w As String = ""
        Prompt = ""
        ' Columns are separated by at least two spaces, so text without a double space is not
        ' treated as a table.
        If Not EingabeES.Contains("  ") Then
            Prompt = "Hier liegt keine Tabelle zum Anzeigen vor!"
            Exit Sub
        End If
        Z = EingabeES.Split(vbLf)
        TrennLinie = ""
        For zl As Integer = 0 To Z.Length - 1
            w = Z(zl).ToString
            If w = "" Then Continue For
            If zl = 0 Then
                If w.StartsWith(" " + vbBell) Then w = w.Substring(2)
            End If
            ' Runs of three or more spaces shrink to two, then each pair becomes a bell separator:
            ' "Name    Ort" becomes Name, bell, Ort. Single spaces inside a cell stay.
            Do
                w = w.Replace("   ", "  ")
            Loop Until Not w.Contains("   ")
            w = w.Replace("  ", vbBell)
            Z(zl) = w
            'Wenn 1. Zeile:
            If zl = 0 Then
                ' The header row sets the column count that every non-empty row must match.
                SpaltenNamen = Z(0).ToString.Split(vbBell)
                SpaltenNamenanzahl = SpaltenNamen.Length
            End If
            S = w.Split(vbBell)
            'Wenn Spaltenanzahl ungleich Spaltennamenanzahl:
            If S.Length <> SpaltenNamenanzahl Then
                Prompt = "Die Spaltenanzahl der Tabelle ist nicht gleich!" + vbCrLf +
                         "Du hast laut Feldnamen " + SpaltenNamenanzahl.ToString +
                         " Spalten." + vbCrLf +
                         "Zeile " + (zl + 1).ToString + " hat aber " +
                         S.Length.ToString + " Spalten!"
                Exit Sub
            End If
            ' sB keeps the widest cell per column; lS and lsSp record the widest column overall
            ' for the message below.
            For sp As Integer = 0 To S.Length - 1
                If sB(sp) < S(sp).ToString.Length Then
                    sB(sp) = S(sp).ToString.Length
                    If lsSp < sB(sp) Then
                        lsSp = sB(sp)
                        lS = sp
                    End If
                End If
            Next
        Next
        ' A column plus its gap must fit into BzbI, or no window could show it.
        If lsSp + 2 > BzbI Then
            Prompt = "Spalte Nummer " + (lS + 1).ToString + " ist " + lsSp.ToString +
                     " Zeichen breit!" + vbCrLf +
                     "Als Braillezeilenbreite hast Du nur " + BzbI.ToString + " angegeben." + vbCrLf +
                     "Die Tabelle kann nicht dargestellt werden!"
            Exit Sub
        End If
        'Spaltenbreiten angleichen:
        For zl As Integer = 0 To Z.Length - 1
            w = Z(zl).ToString
            If w = "" Then Continue For
            S = w.Split(vbBell)
            w = ""
            Dim Zwi As String = ""
            For sp As Integer = 0 To S.Length - 1
                If Ausrichtung = 1 Then
                    ' With width 5, "ab" becomes "ab   " plus the two-space gap; right alignment
                    ' gives "   ab" instead.
                    Zwi = S(sp).ToString.PadRight(sB(sp)) + "  "
                Else
                    Zwi = S(sp).ToString.PadLeft(sB(sp)) + "  "
                End If
                ' Built from the header row only: one placeholder per column character, later
                ' turned into hyphens, plus two bells per gap.
                If zl = 0 Then TrennLinie += Space(Zwi.Length - 2) + vbBell + vbBell
                w += Zwi
            Next
            Z(zl) = w
        Next
        TrennLinie = TrennLinie.Replace(" ", "-")
    End Sub

    Private Sub ZeigabSpalte(abSpalte)
        Dim v As Integer          'Nimmt die jeweilige Spaltenbreite auf
        Dim x As Boolean = False  'Merker: Bildschirmende erreicht = True
        Dim w As Integer          'Nimmt die Summe aufaddierter Spaltenbreiten auf
        B = ""                    'globale
        SOffset = 0               'globale Variable
        ' SOffset is the character position of column abSpalte inside every padded row.
        For f As Integer = 1 To abSpalte - 1
            SOffset += sB(f - 1) + 2
        Next
        w = SOffset 'SOffset ist in diesem Fall identisch mit Position des Zeilenanfangs
        ' Columns are added until the width passes BzbI, and the overflowing one is taken back.
        ' With widths 5, 3 and 8 and BzbI 14, the sums are 7, 12 and 22, so BisSpalte is 2 and the
        ' width is 12.
        For bis As Object = abSpalte To S.Length
            w += sB(bis - 1) + 2
            If w - SOffset > BzbI Then
                x = True
                w -= (sB(bis - 1) + 2)
                BisSpalte = bis - 1
                Exit For
            End If
        Next
        If x = False Then BisSpalte = S.Length
        v = w - SOffset
        For i As Integer = 0 To Z.Length - 1
            If Z(i).ToString = "" Then Continue For
            'Ausschnitt B erzeugen:
            B += Z(i).ToString.Substring(SOffset, v) + vbLf
        Next
        rtf.Text = B
        Xk()
    End Sub

    Private Sub ZurNächstenSpalte()
        Dim pos As Integer

        Dim ss As Integer
        ' Jumps to the first column boundary right of the caret. With widths 5 and 3, caret 2
        ' gives boundary 7, the start of column 2; in the last visible column the boundary is the
        ' line end.
        ss = rtf.GetFirstCharIndexOfCurrentLine()
        pos = rtf.SelectionStart - ss

        Dim v As Integer = 0
        For i As Integer = VonSpalte To BisSpalte
            v += sB(i - 1) + 2
            If v > pos Then
                rtf.SelectionStart = ss + v
                Exit For
            End If
        Next
    End Sub

    Private Sub ZurVorherigenSpalte()
        Dim a, pos As Integer
        Dim d As Integer = 0
        Dim c As Integer = 0

        ' a is one past the line start, so pos is one less than the caret offset. This moves to
        ' the start of the current column, or to the previous column if the caret is already at a
        ' column start. With widths 5 and 3, offset 7 gives 0, and offset 8 gives 7.
        a = rtf.GetFirstCharIndexOfCurrentLine() + 1
        pos = rtf.SelectionStart - a

        For j As Integer = VonSpalte To BisSpalte
            c = sB(j - 1) + 2
            d += c
            If d > pos Then
                rtf.SelectionStart = a + (d - c) - 1
                Xk()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub TestNullBisDrei()
        ' Shows the first four processed rows one by one, so Z needs at least four entries.
        MsgBox(Z(0).ToString)
        MsgBox(Z(1).ToString)
        MsgBox(Z(2).ToString)
        MsgBox(Z(3).ToString)
    End Sub

End Class
