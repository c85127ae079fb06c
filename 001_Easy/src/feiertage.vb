' Computes German public and church holiday dates for one year, lists them as text in rtf, and
' lets the user step between years, print the list or merge it into the appointment file
' terminDatei. Zusammenstellen builds the list by calling Feiertagsdatum for each holiday, which
' uses Ostersonntag for the movable feasts and also leaves the Buß- und Bettag day in the fields
' bTag and OADatum for Zusammenstellen to read. Key handlers on rtf and the context menu cm both
' lead to Zusammenstellen, JahrAbfragen, InTerminKalenderEintragen and the print calls, with
' AnzeigeJahr as the current year. InTerminKalenderEintragen parses the exact line layout
' Zusammenstellen writes, so the two must change together.
Imports System.IO

Public Class feiertage
    ''' <summary>
    ''' Holiday identifiers matched in Feiertagsdatum and IstFeiertagIn through the Integer fields
    ''' below; ftBussUndBettag and FtErsterAdvent have no case in Feiertagsdatum, and their dates
    ''' come from bTag instead.
    ''' </summary>
    Public Enum Feiertage
        ftNeujahr = 1
        ftErscheinungsfest = 2 'regional
        ftKarfreitag = 3
        ftOstersonntag = 4
        ftOstermontag = 5
        ftMaifeiertag = 6
        ftChristiHimmelfahrt = 7
        ftPfingsten = 8
        ftPfingstmontag = 9
        ftFronleichnam = 10 'regional
        ftMariaeHimmelfahrt = 11 'regional
        ftTagDerEinheit = 12
        ftReformationstag = 13 'regional
        ftAllerheiligen = 14 'regional
        ftBussUndBettag = 15 'regional
        ftWeihnachtsfeiertag1 = 16
        ftWeihnachtsfeiertag2 = 17
        fTRosen = 18
        fTAsche = 19
        FtErsterAdvent = 20
    End Enum

    ''' <summary>
    ''' Each state is a distinct power of two, so several states can be combined with Or into one
    ''' value and tested with And, as IstFeiertagIn does.
    ''' </summary>
    Public Enum Bundeslaender
        blBadenWuerttemberg = 1
        blBayern = 2
        blBerlin = 4
        blBrandenburg = 8
        blBremen = 16
        blHamburg = 32
        blHessen = 64
        blMecklenburgVorpommern = 128
        blNiedersachsen = 256
        blNordrheinWestfalen = 512
        blRheinlandPfalz = 1024
        blSaarland = 2048
        blSachsen = 4096
        blSachsenAnhalt = 8192
        blSchleswigHolstein = 16384
        blThueringen = 32768
    End Enum

    ''' <summary>
    ''' These texts both label the menu items added in feiertage_Load and identify them in
    ''' cm_ItemClicked, which compares the clicked item's text with them, so one constant keeps both
    ''' sides in step.
    ''' </summary>
    Const bJahr As String = "Beliebiges jahr   B"
    Const FJahr As String = "Vorwärts blättern   F10"
    Const hText As String = "Drücke Kontexttaste für Funktionen oder" & vbCrLf & "V=Vorwärts  R=Rückwärts  B=Beliebiges Jahr" & vbCrLf & "Strg+P=Drucken  I=In Terminkalender Eintragen" & vbCrLf & "ESC=Feiertage verlassen"
    Const InTerminkalenderRein As String = "In Deinen Terminkalender eintragen"
    Const vJahr As String = "Rückwärts blättern   F9"
    Const abb As String = " Übersicht verlassen   ESC"

    ''' <summary>
    ''' bTag holds the whole-day OLE Automation number of Buß- und Bettag and OADatum its date;
    ''' every Feiertagsdatum call refreshes both for the year passed in.
    ''' </summary>
    Dim bTag As Integer = 0
    Dim OADatum As Date
    ''' <summary>
    ''' Last caret position above zero, put back by Zusammenstellen after the text is rebuilt.
    ''' </summary>
    Dim Offset As Integer = 0
    ''' <summary>
    ''' Working buffer for InTerminKalenderEintragen with 32001 slots (0 to 32000); the file's lines
    ''' plus the 20 new entries must fit, or indexing past 32000 throws.
    ''' </summary>
    Dim tE(32000) As String
    Dim AnzeigeJahr As Integer = 0

    ''' <summary>
    ''' Integer copies of the enum members let Select Case and the bit tests use the bare names;
    ''' each must keep its enum member's value.
    ''' </summary>
    Dim ftNeujahr As Integer = Feiertage.ftNeujahr
    Dim ftErscheinungsfest As Integer = Feiertage.ftErscheinungsfest
    Dim ftKarfreitag As Integer = Feiertage.ftKarfreitag
    Dim ftOstersonntag As Integer = Feiertage.ftOstersonntag
    Dim ftOstermontag As Integer = Feiertage.ftOstermontag
    Dim ftMaifeiertag As Integer = Feiertage.ftMaifeiertag
    Dim ftChristiHimmelfahrt As Integer = Feiertage.ftChristiHimmelfahrt
    Dim ftPfingsten As Integer = Feiertage.ftPfingsten
    Dim ftPfingstmontag As Integer = Feiertage.ftPfingstmontag
    Dim ftFronleichnam As Integer = Feiertage.ftFronleichnam
    Dim ftMariaeHimmelfahrt As Integer = Feiertage.ftMariaeHimmelfahrt
    Dim ftTagDerEinheit As Integer = Feiertage.ftTagDerEinheit
    Dim ftReformationstag As Integer = Feiertage.ftReformationstag
    Dim ftAllerheiligen As Integer = Feiertage.ftAllerheiligen
    Dim ftBussUndBettag As Integer = Feiertage.ftBussUndBettag
    Dim ftWeihnachtsfeiertag1 As Integer = Feiertage.ftWeihnachtsfeiertag1
    Dim ftWeihnachtsfeiertag2 As Integer = Feiertage.ftWeihnachtsfeiertag2
    Dim fTRosen As Integer = Feiertage.fTRosen
    Dim fTAsche As Integer = Feiertage.fTAsche
    Dim FtErsterAdvent = Feiertage.FtErsterAdvent

    Dim blBadenWuerttemberg As Integer = Bundeslaender.blBadenWuerttemberg
    Dim blBayern As Integer = Bundeslaender.blBayern
    Dim blBerlin As Integer = Bundeslaender.blBerlin
    Dim blBrandenburg As Integer = Bundeslaender.blBrandenburg
    Dim blBremen As Integer = Bundeslaender.blBremen
    Dim blHamburg As Integer = Bundeslaender.blHamburg
    Dim blHessen As Integer = Bundeslaender.blHessen
    Dim blMecklenburgVorpommern As Integer = Bundeslaender.blMecklenburgVorpommern
    Dim blNiedersachsen As Integer = Bundeslaender.blNiedersachsen
    Dim blNordrheinWestfalen As Integer = Bundeslaender.blNordrheinWestfalen
    Dim blRheinlandPfalz As Integer = Bundeslaender.blRheinlandPfalz
    Dim blSaarland As Integer = Bundeslaender.blSaarland
    Dim blSachsen As Integer = Bundeslaender.blSachsen
    Dim blSachsenAnhalt As Integer = Bundeslaender.blSachsenAnhalt
    Dim blSchleswigHolstein As Integer = Bundeslaender.blSchleswigHolstein
    Dim blThueringen As Integer = Bundeslaender.blThueringen

    ''' <summary>
    ''' Maps exactly one state flag to its name; a combined value or 0 matches no case and gives
    ''' &lt;unbekannt&gt;.
    ''' </summary>
    Function Bundeslandname(ByVal Bundesland As Bundeslaender) As String
        Select Case Bundesland
            Case blBadenWuerttemberg
                Return "Baden-Württemberg"
            Case blBayern
                Return "Bayern"
            Case blBerlin
                Return "Berlin"
            Case blBrandenburg
                Return "Brandenburg"
            Case blBremen
                Return "Bremen"
            Case blHamburg
                Return "Hamburg"
            Case blHessen
                Return "Hessen"
            Case blMecklenburgVorpommern
                Return "Mecklenburg-Vorpommern"
            Case blNiedersachsen
                Return "Niedersachsen"
            Case blNordrheinWestfalen
                Return "Nordrhein-Westfalen"
            Case blRheinlandPfalz
                Return "Rheinland-Pfalz"
            Case blSaarland
                Return "Saarland"
            Case blSachsen
                Return "Sachsen"
            Case blSachsenAnhalt
                Return "Sachsen-Anhalt"
            Case blSchleswigHolstein
                Return "Schleswig-Holstein"
            Case blThueringen
                Return "Thüringen"
            Case Else
                Return "<unbekannt>"
        End Select
    End Function

    Private Sub cm_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        cm.Close()
        Select Case e.ClickedItem.ToString
            Case abb
                Me.Close()
            Case bJahr
                JahrAbfragen()
            Case FJahr
                Zusammenstellen(AnzeigeJahr + 1)
            Case vJahr
                Zusammenstellen(AnzeigeJahr - 1)
            Case InTerminkalenderRein
                InTerminKalenderEintragen()
            ' DruckES must be filled from rtf before the two print calls that follow; rtf_KeyDown
            ' repeats the same three steps for Ctrl+P.
            Case "Drucken   Strg+P"
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Form1.Druck()
        End Select
    End Sub

    ''' <summary>
    ''' Enter inside the menu only raises the shared IgnorEnter flag here; acting on the chosen item
    ''' is left to cm_ItemClicked.
    ''' </summary>
    Private Sub cm_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cm.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub

    Private Sub feiertage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Items are added only while the menu is empty, so loading the form again does not
        ' duplicate them.
        If cm.Items.Count = 0 Then
            cm.Items.Add(bJahr)
            cm.Items.Add(FJahr)
            cm.Items.Add(vJahr)
            cm.Items.Add(InTerminkalenderRein)
            cm.Items.Add("Drucken   Strg+P")
            cm.Items.Add(abb)
        End If

        LblHilfe.Text = hText
        Zusammenstellen(Year(Now))

        Me.Text = "Feiertage  Easys " & ProgId.ToString
        Me.Refresh()
    End Sub

    Private Sub feiertage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' Ctrl+Shift+T toggles sounds; SuppressKeyPress keeps the key from reaching the
            ' focused control.
            Case Keys.T Or Keys.Control Or Keys.Shift
                e.SuppressKeyPress = True
                TöneAnAus()
        End Select
    End Sub

    Private Sub feiertage_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        rtf.Visible = True
        rtf.Focus()
    End Sub

    ''' <summary>
    ''' Returns one holiday's date in Jahr, 0 meaning the current year: fixed holidays via
    ''' DateSerial, movable ones as day offsets from Ostersonntag. A holiday without a case, or any
    ''' exception, leaves the initial Nothing, which is Date.MinValue.
    ''' </summary>
    Function Feiertagsdatum(ByVal Feiertag As Feiertage, ByVal Jahr As Long) As Date
        Feiertagsdatum = Nothing
        Try
            If Jahr = 0 Then Jahr = Year(Now)
            ' Weekday with Monday first gives 1 for Monday to 7 for Sunday, so 25 December minus
            ' it is the last Sunday before Christmas; 28 days earlier is the Sunday before first
            ' Advent, and 4 more back the Wednesday of Buß- und Bettag. For 2024, 25.12. is a
            ' Wednesday (3), giving 22.12., then 24.11., then 20.11.2024.
            bTag = CInt(DateSerial(Jahr, 12, 25).ToOADate - Weekday(DateSerial(Jahr, 12, 25), FirstDayOfWeek.Monday) - 28 - 4)
            OADatum = Date.FromOADate(bTag)

            Select Case Feiertag
                Case ftNeujahr
                    Feiertagsdatum = DateSerial(Jahr, 1, 1)
                Case ftErscheinungsfest
                    Feiertagsdatum = DateSerial(Jahr, 1, 6)
                Case fTRosen
                    Feiertagsdatum = DateAdd("d", -48, Ostersonntag(Jahr))
                Case fTAsche
                    Feiertagsdatum = DateAdd("d", -46, Ostersonntag(Jahr))
                Case ftKarfreitag
                    Feiertagsdatum = DateAdd("d", -2, Ostersonntag(Jahr))
                Case ftOstersonntag
                    Feiertagsdatum = Ostersonntag(Jahr)
                Case ftOstermontag
                    Feiertagsdatum = DateAdd("d", 1, Ostersonntag(Jahr))
                Case ftMaifeiertag
                    Feiertagsdatum = DateSerial(Jahr, 5, 1)
                ' Offsets count from Easter Sunday; Easter 2024 on 31.03. plus 39 days gives
                ' 09.05.2024.
                Case ftChristiHimmelfahrt
                    Feiertagsdatum = DateAdd("d", 39, Ostersonntag(Jahr))
                Case ftPfingsten
                    Feiertagsdatum = DateAdd("d", 49, Ostersonntag(Jahr))
                Case ftPfingstmontag
                    Feiertagsdatum = DateAdd("d", 50, Ostersonntag(Jahr))
                Case ftFronleichnam
                    Feiertagsdatum = DateAdd("d", 60, Ostersonntag(Jahr))
                Case ftMariaeHimmelfahrt
                    Feiertagsdatum = DateSerial(Jahr, 8, 15)
                Case ftTagDerEinheit
                    Feiertagsdatum = DateSerial(Jahr, 10, 3)
                Case ftReformationstag
                    Feiertagsdatum = DateSerial(Jahr, 10, 31)
                Case ftAllerheiligen
                    Feiertagsdatum = DateSerial(Jahr, 11, 1)
                Case ftWeihnachtsfeiertag1
                    Feiertagsdatum = DateSerial(Jahr, 12, 25)
                Case ftWeihnachtsfeiertag2
                    Feiertagsdatum = DateSerial(Jahr, 12, 26)
            End Select
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Reads every line of terminDatei into tE, appends one entry per listed holiday made of its
    ''' day number and padded name, sorts tE as strings and writes it back, skipping empty slots and
    ''' repeats.
    ''' </summary>
    Private Sub InTerminKalenderEintragen()
        Dim i As Integer = -1
        ' This local bTag hides the field of the same name, so building entries leaves the Buß-
        ' und Bettag value of Zusammenstellen untouched.
        Dim bTag As Integer = 0

        Using tnDatei = New StreamReader(terminDatei)
            ' The loop also stores the Nothing that ends the file; stepping i back afterwards
            ' leaves it on the last real line, so the first new entry overwrites that Nothing
            ' slot. An empty file leaves i at -1.
            Do
                i += 1
                tE(i) = tnDatei.ReadLine
            Loop Until tE(i) Is Nothing
            i -= 1
            tnDatei.Close()
        End Using

        Dim aSplit As Array
        Dim sVorher As String = ""
        Dim dt As Date

        Dim LaengeFT As Integer = 0
        ' Every line ends in vbLf, so element 0 is the heading and the last element is the empty
        ' text after the final vbLf; indexes 1 to Length-2 are the 20 holiday lines.
        aSplit = rtf.Text.Split(vbLf)
        For ii As Integer = 1 To aSplit.Length - 2
            ' The last space separates the padded name from the date, and the date is moved to the
            ' front, giving the date followed by the name padded to 32 characters.
            LaengeFT = aSplit(ii).ToString.LastIndexOf(" ")
            sVorher = aSplit(ii).ToString.Substring(LaengeFT + 1) & aSplit(ii).ToString.Substring(0, LaengeFT)

            ' Fixed positions assume a two-character weekday abbreviation plus a dot: 3-4 day, 6-7
            ' month, 9-12 year, joined as year,month,day and converted to Date.
            dt = CStr(sVorher.Substring(9, 4) & "," & sVorher.Substring(6, 2) & "," & sVorher.Substring(3, 2))
            bTag = CInt(dt.ToOADate)
            i += 1

            ' The entry is the day number followed by the name from position 13, e.g. 45616 and
            ' the padded name for 20.11.2024.
            tE(i) = bTag.ToString & sVorher.Substring(13)
        Next
        ' String order puts numbers with equal digit count in date order; Nothing slots sort first
        ' and are skipped when writing.
        Array.Sort(tE)

        Using tnDatei = New StreamWriter(terminDatei)
            Dim Letzter As String = ""
            ' Equal entries are now adjacent, so comparing with the last written line drops exact
            ' duplicates, such as entries merged for the same year before; lines differing only in
            ' trailing spaces stay separate.
            For ii As Integer = 0 To 32000
                If tE(ii) = Nothing Then Continue For
                If tE(ii).ToString <> Letzter Then
                    tnDatei.Write(tE(ii).ToString)

                    Letzter = tE(ii).ToString
                    tnDatei.WriteLine()

                End If
            Next

            tnDatei.Close()
        End Using

        Prompt = "Die Feiertage " & AnzeigeJahr.ToString & " sind im Terminkalender eingetragen."
        mld.ShowDialog()
    End Sub

    ''' <summary>
    ''' Nationwide holidays set True, and the second Select has no case for them, so they stay True
    ''' for any Bundesland; with 0 only they are True. A regional test holds only when every state
    ''' in the combined value keeps the holiday: Bayern Or Berlin (6) for Fronleichnam gives 6 And
    ''' mask = 2, so False.
    ''' </summary>
    Function IstFeiertagIn(ByVal Feiertag As Feiertage, Optional Bundesland As Bundeslaender = 0) As Boolean
        Select Case Feiertag
            Case ftNeujahr, ftKarfreitag, ftOstersonntag, ftOstermontag, ftMaifeiertag, ftChristiHimmelfahrt, ftPfingstmontag, ftTagDerEinheit, ftWeihnachtsfeiertag1, ftWeihnachtsfeiertag2
                IstFeiertagIn = True
        End Select
        If Bundesland = 0 Then
            Exit Function
        Else
            Select Case Feiertag
                Case ftErscheinungsfest
                    Return ((Bundesland And (blBadenWuerttemberg Or blBayern Or blSachsenAnhalt)) = Bundesland)
                Case ftFronleichnam
                    Return ((Bundesland And (blBadenWuerttemberg Or blBayern Or blHessen Or blNordrheinWestfalen Or blRheinlandPfalz Or blSaarland)) = Bundesland)
                Case ftMariaeHimmelfahrt
                    Return ((Bundesland And blSaarland) = Bundesland)
                Case ftReformationstag
                    Return ((Bundesland And (blBrandenburg Or blMecklenburgVorpommern Or blSachsen Or blSachsenAnhalt Or blThueringen)) = Bundesland)
                Case ftAllerheiligen
                    Return ((Bundesland And (blBadenWuerttemberg Or blBayern Or blNordrheinWestfalen Or blRheinlandPfalz Or blSaarland)) = Bundesland)
                Case ftBussUndBettag
                    Return ((Bundesland And blSachsen) = Bundesland)
            End Select
        End If
    End Function

    ''' <summary>
    ''' EingabeES carries the prompt into WortEingabe and is read back as the answer; only a
    ''' four-character answer is parsed, anything else stays 0, fails the range check and shows the
    ''' current year with a warning.
    ''' </summary>
    Private Sub JahrAbfragen()
        Dim AnzJahr As Integer = 0

        EingabeES = "FeiertagAnzeige für "
        WortEingabe.ShowDialog()

        If EingabeES.Length = 4 Then AnzJahr = Val(EingabeES)
        If AnzJahr < 1583 Or AnzJahr > 8702 Then
            AnzJahr = Year(Now)
            Prompt = "Zulässiger Zeitraum von 1583 - 8702!"
            mld.ShowDialog()
        End If
        Zusammenstellen(AnzJahr)
    End Sub

    ''' <summary>
    ''' Gauss-style Gregorian Easter: c and d are century corrections, e the days from 21 March to
    ''' the paschal full moon, f the days on to the next Sunday, and the result is 22 March plus e
    ''' plus f. For 2024: a=10, c=4, d=13, e=4, f=5, day 31, so 31.03.2024.
    ''' </summary>
    Function Ostersonntag(ByVal Jahr As Long) As Date
        If Jahr = 0 Then Jahr = Year(Now)
        Dim a As Long = Jahr Mod 19
        Dim b As Long = Jahr \ 100
        Dim c As Long = (8 * b + 13) \ 25 - 2
        Dim d As Long = b - Jahr \ 400 - 2
        Dim e As Long = (19 * (Jahr Mod 19) + (15 - c + d) Mod 30) Mod 30

        ' Capping e keeps the day at most 22+28+6 = 56, which DateSerial rolls into 25 April.
        If e = 28 Then
            If a > 10 Then e = 27
        ElseIf e = 29 Then
            e = 28
        End If
        Dim f As Long = (d + 6 * e + 2 * (Jahr Mod 4) + 4 * (Jahr Mod 7) + 6) Mod 7

        Return DateSerial(Jahr, 3, e + f + 22)
    End Function

    Private Sub rtf_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtf.KeyDown
        Select Case e.KeyData
            ' Shortcut keys mirror the menu: Apps or Shift+F10 open cm, V/F10 and R/F9 step
            ' AnzeigeJahr by one.
            Case Keys.Apps, Keys.F10 Or Keys.Shift
                cm.Show()
            Case Keys.B
                JahrAbfragen()
            Case Keys.I
                InTerminKalenderEintragen()
            Case Keys.F10, Keys.V
                e.SuppressKeyPress = True
                Zusammenstellen(AnzeigeJahr + 1)
            Case Keys.F9, Keys.R
                e.SuppressKeyPress = True
                Zusammenstellen(AnzeigeJahr - 1)
            Case Keys.Control Or Keys.P
                DruckES = rtf.Text
                TauscheEasysDruckbefehle()
                Form1.Druck()
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub rtf_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtf.SelectionChanged
        ' Replacing rtf.Text moves the caret to 0; ignoring 0 keeps that reset from overwriting
        ' the saved position.
        If (rtf.SelectionStart > 0) Then
            Offset = rtf.SelectionStart
        End If
    End Sub

    ''' <summary>
    ''' Writes a heading and 20 lines, each a name padded to 33 characters plus a ddd.dd.MM.yyyy
    ''' date and vbLf, the layout InTerminKalenderEintragen parses.
    ''' </summary>
    Private Sub Zusammenstellen(ByVal jahr As Integer)
        AnzeigeJahr = jahr
        rtf.Text = "Feiertage des Jahres " & jahr.ToString & vbLf
        rtf.Text &= "Neujahr".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftNeujahr, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Erscheinung des Herrn (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftErscheinungsfest, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Rosenmontag (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.fTRosen, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Aschermittwoch (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.fTAsche, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Karfreitag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftKarfreitag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Ostersonntag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftOstersonntag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Ostermontag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftOstermontag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Maifeiertag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftMaifeiertag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Christi Himmelfahrt".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftChristiHimmelfahrt, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Pfingstsonntag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftPfingsten, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Pfingstmontag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftPfingstmontag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Fronleichnam (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftFronleichnam, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Mariä Himmelfahrt (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftMariaeHimmelfahrt, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Tag der Einheit".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftTagDerEinheit, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Reformationstag (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftReformationstag, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Allerheiligen (regional)".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftAllerheiligen, jahr), "ddd.dd.MM.yyyy") & vbLf
        ' Feiertagsdatum has no case for Buß- und Bettag; this line uses OADatum left by the
        ' preceding Feiertagsdatum call for jahr, so it must stay after such a call.
        rtf.Text &= "Buß- und Bettag (regional)".PadRight(33) & Format(OADatum, "ddd.dd.MM.yyyy") & vbLf
        ' The Wednesday plus 11 days is the Sunday a week after the Sunday before Advent, i.e.
        ' first Advent: 20.11.2024 gives 01.12.2024.
        OADatum = Date.FromOADate(bTag + 11)
        rtf.Text &= "Erster Advent".PadRight(33) & Format(OADatum, "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Erster Weihnachtstag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftWeihnachtsfeiertag1, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.Text &= "Zweiter Weihnachtstag".PadRight(33) & Format(Feiertagsdatum(Feiertage.ftWeihnachtsfeiertag2, jahr), "ddd.dd.MM.yyyy") & vbLf
        rtf.SelectionStart = Offset
        Xk()
    End Sub
End Class
