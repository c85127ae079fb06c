Partial Public Class db
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts from an empty block and puts BSP in front of each of the FMenge help entries, so the
    ''' block begins with a separator and holds one BSP-led piece per field.
    ''' </summary>
    Private Sub FeldHilfeZusammenstellen()
        fHilfeBlock = ""
        For i As Integer = 0 To FMenge - 1
            fHilfeBlock &= BSP & fHilfe(i).ToString
        Next
    End Sub

    Private Sub Felderwechsel()
        ' The caret line in RDS plus Abfeld gives the field index that the other methods use;
        ' Spalte is 1-based, so a caret at char 25 on a line starting at char 20 gives Spalte 6.
        Linie = RDS.GetLineFromCharIndex(RDS.SelectionStart)
        Spalte = RDS.SelectionStart - RDS.GetFirstCharIndexOfCurrentLine() + 1
        MerkDirAktuellenFeldIndex = Linie + Abfeld
        VornameFeldIstAktiv = MerkDirAktuellenFeldIndex = VornameFeld
        OrtsFeldAktiv = MerkDirAktuellenFeldIndex = OrtsFeld
        ' The guard keeps Lines(Linie) in range when the caret is past the last line; fName is
        ' indexed one above the field index, and Mid from 21 drops the first 20 characters of the
        ' line.
        If Linie < RDS.Lines.Length Then TxtStatus.Text = fName(MerkDirAktuellenFeldIndex + 1).ToString & "  " & Mid(RDS.Lines(Linie), 21)
        ' At the first or last field, either the sound plays (ErstesElementI = 1) or the status
        ' shows the edge text instead of the field content.
        If MerkDirAktuellenFeldIndex = 0 Or MerkDirAktuellenFeldIndex = FMenge - 1 Then
            If ErstesElementI = 1 Then Form1.Snd("erstesdatenfeld.wav") Else TxtStatus.Text = If(MerkDirAktuellenFeldIndex = 0, OberstesFeld, UnteresFeld)
        End If
        TxtStatus.Visible = True
    End Sub

    ''' <summary>
    ''' Counts for the field under the caret over all records: filled, empty, numbers with sum,
    ''' smallest, largest and mean, the longest entry and how often each value occurs.
    ''' </summary>
    Private Sub Feldanalyse()
        Dim f As Integer = Linie + Abfeld, leer As Integer, n As Integer, lmax As Integer
        ' Min and Max start at opposite extremes so the first number replaces both; they are
        ' printed only when n > 0, so these starting values never show.
        Dim Summe As Double, Min As Double = Double.MaxValue, Max As Double = Double.MinValue
        Dim h As New SortedDictionary(Of String, Integer)
        For i As Integer = 1 To Total
            ' Appending BSP before the split guarantees element 0 exists, so only the part before
            ' the first BSP is analysed and the field extension after it is ignored.
            Dim w As String = (Db(i).Split(BEL)(f) & BSP).Split(BSP)(0).Trim
            If w = "" Then leer += 1 : Continue For
            lmax = Math.Max(lmax, w.Length)
            ' Dots are removed before the number test, so "1.234" counts as 1234.
            If IsNumeric(w.Replace(".", "")) Then
                Dim d As Double = CDbl(w.Replace(".", ""))
                n += 1 : Summe += d : Min = Math.Min(Min, d) : Max = Math.Max(Max, d)
            End If
            ' h counts each exact trimmed value (case-sensitive); the SortedDictionary lists them
            ' in key order in the report.
            h(w) = If(h.ContainsKey(w), h(w), 0) + 1
        Next
        Prompt = "Feldanalyse für das Feld " & fName(f + 1).ToString & vbCrLf &
            "Datensätze: " & Total & ", gefüllt: " & (Total - leer) & ", leer: " & leer & ", verschiedene Einträge: " & h.Count & vbCrLf &
            "Längster Eintrag: " & lmax & " Zeichen" & vbCrLf
        ' The mean is rounded to two places: values 2, 3 and 5 give sum 10 and mean 3.33.
        If n > 0 Then Prompt &= "Zahlen: " & n & ", Summe: " & Summe & ", kleinste: " & Min & ", größte: " & Max & ", Durchschnitt: " & Math.Round(Summe / n, 2) & vbCrLf
        Prompt &= vbCrLf & "Anzahl  Eintrag" & vbCrLf
        For Each k As KeyValuePair(Of String, Integer) In h
            Prompt &= k.Value & "  " & k.Key & vbCrLf
        Next
        mld.ShowDialog()
    End Sub

    ''' <summary>
    ''' The field contents typed on the screen are the filter words (FilterC). The record itself is
    ''' shown again unchanged, then the matching records go into a table as with Ctrl+Shift+Z.
    ''' </summary>
    Private Sub FilterTabelle()
        BsInsArray()
        ' Feld is read right after BsInsArray, so that call must come first; Da records whether
        ' any filter word was typed at all.
        Dim Fw(FMenge - 1) As String, Da As Boolean
        For i As Integer = 0 To FMenge - 1
            Fw(i) = Feld(i).ToString.Trim
            If Fw(i) <> "" Then Da = True
        Next
        ' The record is redisplayed before any early exit, so the filter words typed into it do
        ' not stay on screen.
        LadeVonPlatte = True
        ZeigDs(R, bs)
        If Not Da Then Prompt = FilterC : mld.ShowDialog() : Exit Sub
        ' BehaltR is swapped out and restored at the end, so the table sees only the filter hits
        ' while the previous list survives.
        Dim Alt As ArrayList = BehaltR
        BehaltR = New ArrayList
        For i As Integer = 1 To Total
            Dim t As Array = Db(i).Split(BEL), Passt As Boolean = True
            For f As Integer = 0 To FMenge - 1
                ' Every field with a filter word must match; an empty word matches anything, so
                ' fields left blank do not restrict.
                If Not FilterPasst((t(f) & BSP).Split(BSP)(0).Trim, Fw(f)) Then Passt = False : Exit For
            Next
            If Passt Then BehaltR.Add(i.ToString)
        Next
        ' MachDSTabelle is true only while TabelleZusammenstellen runs.
        If BehaltR.Count > 0 Then MachDSTabelle = True : TabelleZusammenstellen() Else xf()
        MachDSTabelle = False
        BehaltR = Alt
    End Sub

    Private Function FilterPasst(v As String, w As String) As Boolean
        ' Rules are tried in order: "?" means non-empty, "#" empty, only underscores an exact
        ' length ("___" matches "abc" but not "ab"), then date ranges, comparisons, exclusion,
        ' containment, prefix and finally case-insensitive equality.
        If w = "" Then Return True
        If w = "?" Then Return v <> ""
        If w = "#" Then Return v = ""
        If w.Trim("_"c) = "" Then Return v.Length = w.Length
        Dim t As String() = w.Split(" "c)
        ' vomDatum keeps values on or after word 1, bisDatum on or before the last word, v-bDatum
        ' both; word 1 must be a date in every form.
        If t(0) = "bisDatum" Or t(0) = "vomDatum" Or t(0) = "v-bDatum" Then
            If Not IsDate(v) OrElse Not IsDate(t(t.Length - 1)) OrElse Not IsDate(t(1)) Then Return False
            Return (t(0) = "bisDatum" OrElse CDate(v) >= CDate(t(1))) And (t(0) = "vomDatum" OrElse CDate(v) <= CDate(t(t.Length - 1)))
        End If
        ' Erfüllt is cleared first because VergleicheZweiVariablen reports its result only through
        ' it.
        Erfüllt = False
        Select Case w.Substring(0, 1)
            Case "<", ">"
                VergleicheZweiVariablen(v, w.Substring(0, 1), w.Substring(1))
                Return Erfüllt
            Case ")"
                Return Not v.ToLower.Contains(w.Substring(1).ToLower)
            Case "*"
                ' Trim("*") strips stars from both ends, so "*abc*" and "*abc" both test
                ' containment.
                Return v.ToLower.Contains(w.Trim("*"c).ToLower)
        End Select
        If w.EndsWith("*") Then Return v.ToLower.StartsWith(w.TrimEnd("*"c).ToLower)
        Return v.ToLower = w.ToLower
    End Function

End Class
