Imports S22.Imap
Imports S22
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Class Termin
    ''' <summary>
    ''' Each caption here is also a Case label in cm_ItemClicked, so the menu built in Termin_Load
    ''' and the dispatch stay in step through the shared constant. The two literal captions,
    ''' "Programme / FAQs" and "Drucken   Strg+P", have to be kept equal by hand in both places.
    ''' </summary>
    Private Const Alle As String = "Alle Termine"
    Private Const bTermin As String = "Bearbeite Termin"
    Private Const DatumssucheC As String = "Datumssuche"
    Private Const EwigeWochTagMonatC As String = "Ewige Wochentagtermine"
    Private Const FesterMonatstag As String = "1 Termin für Tag im Monat"
    Private Const FesterTerminAbstand As String = "2 Termine mit festem Tagesabstand"
    Private Const fTermin As String = "Folgetermin  F10"
    ''' <summary>
    ''' Every editing command shows this and returns while GelTerminAnzeige is True, so the backup
    ''' file of deleted entries is only viewed, never edited.
    ''' </summary>
    Private Const GehtNicht As String = "Aktuell arbeitest Du in den gelöschten Terminen." & vbCrLf & "Hier ist das Ändern oder Speichern nicht verfügbar." & vbCrLf & "Wechsle mit Eingabe von ""A"" zurück in die Terminverwaltung," & vbCrLf & "um termine neu aufzunehmen oder zu bearbeiten!"
    Private Const gTermin As String = "Gewesener Termin  F9"
    Private Const KEnde As String = "Du hast das Ende des Terminkalenders erreicht!"
    Private Const KFeiertageC As String = vbLf & "Feiertage in Deinen Kontakten:" & vbLf
    Private Const KFeiertageNeinC As String = vbLf & "Keine Feiertage in Kontakten  " & vbLf
    ''' <summary>
    ''' ZeigTerminZumDatum appends this to the weekday and date when a day has no entries.
    ''' BearbeiteTermin, LöscheEinzelnenTermin, UmsetzendesTermins and AlleTermineLöschen test for
    ''' it so that they do not act on that placeholder line.
    ''' </summary>
    Private Const KT As String = "  Keine Termine!"
    Private Const KwT As String = "Keine weiteren Termine!"
    Private Const MinusSiebenC As String = "- Wochenübersicht rückwärts"
    Private Const MÜbersichtC As String = "Monatsübersicht"
    Private Const NullLöschAlles As String = "0 Lösche alle angezeigten Termine"
    Private Const nTerm As String = "Neuer Termin   Strg+N"
    Private Const PlusSiebenC As String = "+ Wochenübersicht vorwärts"
    Private Const rBlättern As String = "Rückwärts blättern  F11"
    Private Const SonnenStandDBC As String = "Sonnenstände DB zum Tag öffnen"
    Private Const sTermin As String = " Suche Termin  Strg+F"
    Private Const tagestermine As String = "Tagestermine"
    Private Const tText As String = "         Termintext "
    Private Const UTerm As String = "Umsetzen des Termins"
    Private Const vBlättern As String = "Vorwärts blättern  F12"
    Private Const WechselInKontakte As String = "W Wechsle in die Kontakte oder andere DB"
    Private Const WTagImMonat As String = "3 Fester Wochentag im Monat"
    Private Const yTermLösch As String = "Y Termin löschen  Strg+Y"
    Private Const ZeigGelöschteTermine As String = "Zeige alle gelöschten Termine"
    ''' <summary>
    ''' Day number of the day in focus, as an OLE Automation date (whole days counted from
    ''' 30.12.1899). BerechneIndex and ZweiVierSechsAufZehn set it, navigation steps it by one, and
    ''' WochImMonatDavorsetzen can overwrite it as a side effect.
    ''' </summary>
    Private AktIndex As Integer = 0
    ''' <summary>
    ''' The "MM" text converts implicitly to 1..12; Monatsübersicht subtracts one to get the list
    ''' index.
    ''' </summary>
    Private aktuellerMonatsIndex As Integer = Format(Now(), "MM")
    Private AlleTermineSichtbar As Boolean
    ''' <summary>
    ''' Caret position saved before a deletion, so the all-entries view can put the caret back near
    ''' the removed line.
    ''' </summary>
    Private AlletermineSichtbarOffset As Integer = 0
    ''' <summary>
    ''' Number of entries found by the last day or week display. WochImMonatDavorsetzen adds its
    ''' weekday-rule hits to the same counter.
    ''' </summary>
    Private AnZ As Integer = 0
    ''' <summary>
    ''' Laden counts stored entries whose day number lies before JahresStartindex, but only while
    ''' the live file is loaded.
    ''' </summary>
    Private AnzahlVorJahresTermine As Integer = 0
    ''' <summary>
    ''' Shared text buffer: ZeigTerminZumDatum, PlusSieben and WochImMonatDavorsetzen collect
    ''' display lines here, each ending in vbLf.
    ''' </summary>
    Private B As String = ""
    Private BearbeiteTerminJa As Boolean
    ''' <summary>
    ''' Inclusive last day number of the range PlusSieben shows; CmdWeiter_Click sets it to the
    ''' month end, PlusSieben to start plus six.
    ''' </summary>
    Private BiszumIndexSuchen As Integer = 0
    Private client As WebClient = New WebClient()
    Private EwigeSindDa As Boolean
    ''' <summary>
    ''' When True, ZeigTerminZumDatum only collects matching lines into B and returns before
    ''' touching the view; it resets the flag itself.
    ''' </summary>
    Private EwigSuche As Boolean
    ''' <summary>
    ''' Set around the LadeFeiertageausKontakte calls in Folgetermin and GewesenerTermin, so
    ''' stepping through days does not play the birthday sound.
    ''' </summary>
    Private FUndGTaste As Boolean
    ''' <summary>
    ''' Selects which file Laden and SpeicherArray use: terminDateiBak holds deleted entries,
    ''' terminDatei the live ones.
    ''' </summary>
    Private GelTerminAnzeige As Boolean
    ''' <summary>
    ''' JahresStartindex and JahresEndindex are set in Termin_Load to the day numbers of 1 January
    ''' and 31 December of the current year. CmdWeiter_Click later reuses JahresEndindex for the
    ''' chosen year.
    ''' </summary>
    Private JahresEndindex As Integer = 0
    Private JahresStartindex As Integer = 0
    Private jTag As String = ""
    ''' <summary>
    ''' Length of the entry text at the top of rtf. Everything after it is the holiday, contact and
    ''' name-day section, and most commands do nothing when the caret is at or beyond this position.
    ''' </summary>
    Private KontaktGrenze As Integer = 0
    Private lD As String = ""
    ''' <summary>
    ''' LöschZeile is the display line SpeicherArray must find and blank. When LöschZeileNew is not
    ''' empty, it is written in place of that line and then cleared, which is how edits and moves
    ''' are done.
    ''' </summary>
    Private LöschZeile As String = ""
    Private LöschZeileNew As String = ""
    ''' <summary>
    ''' MinusSieben is a one-shot flag; PlusSieben reads it to go backwards and then clears it.
    ''' MÜbersicht tells PlusSieben and CmdWeiter_Click that a month range is chosen instead of a
    ''' week.
    ''' </summary>
    Private MinusSieben As Boolean
    Private MÜbersicht As Boolean
    Private OaWert As Integer = 0
    Private PrüfObsTerminGibt As Boolean
    Private RemoteAktivierungNötig As Boolean
    ''' <summary>
    ''' Value of RskAktiv saved in Termin_Load. RskAktiv is zero while this form is open and gets
    ''' the saved value back when Escape closes the form.
    ''' </summary>
    Private RskOriginalstatus As Integer
    Private SuchFTermin As Boolean
    Private SuchGTermin As Boolean
    Private SuchTerminString As String = ""
    ''' <summary>
    ''' Set after Folgetermin posts its own Escape key, so the Escape case in rtf_KeyDown clears the
    ''' flag instead of closing the form.
    ''' </summary>
    Private SysContextIstSichtbar As Boolean
    ''' <summary>
    ''' Working entry array. After Laden each line has display form: a three-character weekday such
    ''' as "Mo.", ten characters of date, two spaces, then the text. Positions 3..12 (date) and 15
    ''' onward (text) are used throughout. SpeicherArray turns it back into stored form in place.
    ''' </summary>
    Private tE(32000) As String      'Terminarray
    ''' <summary>
    ''' Allocated again by Laden along with the other arrays.
    ''' </summary>
    Private tEFürHP(32000) As String      'Terminarray Für HomePage
    ''' <summary>
    ''' Raw file lines in stored form, a five-digit day number followed by the text, at the same
    ''' index as the display line in tE.
    ''' </summary>
    Private TeIndex(32000) As String
    ''' <summary>
    ''' Set by every SpeicherArray call and by the sync check in Termin_Load. Termin_FormClosing
    ''' uploads only when it is True.
    ''' </summary>
    Private TerminWurdeGeändert As Boolean
    Private TagesAbstandJa As Boolean
    Private TStr As String = ""
    ''' <summary>
    ''' Index of the last loaded entry; -1 means no entries. Code that adds an entry increments it
    ''' and writes tE(tTotal) before calling SpeicherArray.
    ''' </summary>
    Private tTotal As Integer = -1
    Private WelcherWTagImMonatStr As String = ""
    Private WieOftI As Integer = 0      'Indexzähler
    Private WochentagimMonat As Boolean
    ''' <summary>
    ''' When True, SpeicherArray refuses to write if no stored line matched LöschZeile. Lines
    ''' produced by the weekday rules cannot be deleted or edited that way.
    ''' </summary>
    Private YGedrückt As Boolean
    Private Zeile As String = ""

    ''' <summary>
    ''' Deletes every entry line currently shown above KontaktGrenze, one line per round of
    ''' SpeicherArray and Laden, after a Yes/No question.
    ''' </summary>
    Private Sub AlleTermineLöschen()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        Dim MeinZwischenspeicher As String = rtf.Text
        ' With the caret in the contact section there is nothing to delete, so the method stops
        ' before it cuts the view text.
        If rtf.SelectionStart >= KontaktGrenze Then Exit Sub
        ' The view is cut down to the entry part, so only entry lines are split and counted below.
        rtf.Text = rtf.Text.Substring(0, KontaktGrenze)
        Dim MeineZeilen() = rtf.Text.Split(vbLf)
        ' A single "Keine Termine" placeholder line means the day is empty.
        If MeineZeilen.Length = 1 And rtf.Text.Contains(KT) = True Then Exit Sub
        Prompt = MeineZeilen.Length.ToString & " Termine löschen?"
        xWarn()
        JaNein.DialogResult = DialogResult.None
        Dim SDR As System.Windows.Forms.DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNo)
        If SDR = DialogResult.Yes Then
            Dim i As Integer
            ' Each round needs Laden because SpeicherArray leaves tE in stored form, while the
            ' next comparison against LöschZeile needs display form.
            For i = 0 To MeineZeilen.Length - 1
                LöschZeile = MeineZeilen(i).ToString
                SpeicherArray()
                Laden()
            Next
            ZeigTerminZumDatum(Date.Now.ToShortDateString())
            Xk()
        Else
            ' On No, the full view text saved before cutting is put back.
            rtf.Text = MeinZwischenspeicher
        End If
    End Sub

    ''' <summary>
    ''' Edits the text of the entry on the caret line and keeps its date. An empty answer deletes
    ''' the entry instead.
    ''' </summary>
    Private Sub BearbeiteTermin()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        If rtf.SelectionStart >= KontaktGrenze Then Exit Sub
        ' HoleFokusZeile leaves the caret line in Prompt, which is then taken apart by fixed
        ' positions.
        HoleFokusZeile(rtf.Text, rtf.SelectionStart)
        If Prompt.Contains(KT) Then Exit Sub

        LöschZeile = Prompt
        ' Substring(15) skips weekday, date and the two spaces, so the dialog is prefilled with
        ' the entry text only.
        EingabeES = "  Termintext ändern " & Prompt.ToString.Substring(15)
        WortEingabe.ShowDialog()
        If WortEingabe.DialogResult.ToString = "Cancel" Then LöschZeile = "" : Exit Sub
        EingabeES = EingabeES.Trim
        If EingabeES.Length = 0 Then
            LöscheEinzelnenTermin(LöschZeile)
            Exit Sub
        End If
        ' The first 15 characters (weekday, date, separator) are kept and the new text is joined
        ' on, so SpeicherArray finds the old line and swaps in this one.
        LöschZeileNew = LöschZeile.ToString.Substring(0, 15) & EingabeES.ToString
        SpeicherArray()
        Laden()
        ' Characters 3..12 of the old line are its date, so the view goes back to the day that was
        ' edited.
        ZeigTerminZumDatum(LöschZeile.ToString.Substring(3, 10))
        Xk()

    End Sub

    ''' <summary>
    ''' Lets the user edit all recurring weekday rules at once. These are stored under day number
    ''' 65555, which Laden shows as "Sa.24.06.2079".
    ''' </summary>
    Private Sub BearbeiteEwigeTermine()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        'new
        EwigSuche = True
        ' With EwigSuche set, this call only fills B with every rule line in display form and
        ' leaves the view untouched.
        ZeigTerminZumDatum("24.06.2079")
        EingabeES = B
        ' Turns the display prefix back into the stored prefix "65555", so B is in the same form
        ' the file would hold.
        B = B.Replace("Sa.24.06.2079  ", "65555")
        ewigeTermineBearbeiten.ShowDialog()
        ' If the dialog gives back text equal to the stored form of the rules, or the value
        ' "AllesWeg", the file is left as it is.
        If EingabeES = B Or EingabeES = "AllesWeg" Then Exit Sub
        Try
            ' The file is rewritten from the raw TeIndex lines with every 65555 rule dropped; the
            ' edited rule block is appended at the end. Laden then rereads it.
            Using writer As New StreamWriter(terminDatei)
                Dim i As Integer = 0
                Do
                    ' The loop stops at the first empty slot, which Laden leaves right after the
                    ' last entry.
                    If TeIndex(i) = Nothing Then Exit Do
                    If TeIndex(i) <> Nothing And Not TeIndex(i).StartsWith("65555") Then
                        writer.Write(TeIndex(i))
                        writer.WriteLine()
                    End If
                    i += 1
                Loop Until i > 32000
                writer.Write(EingabeES)
                writer.Close()
            End Using
            Laden() : Xk()
        Catch ex As Exception
            MsgBox(ErrorToString)
        End Try

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reads the date at positions 3..12 of a display-form line (dd.MM.yyyy after a three-character
    ''' prefix) and stores its day number in AktIndex. For example "Mo.15.01.2024  Arzt" gives
    ''' "2024,01,15" and AktIndex 45306. Strings of 12 characters or fewer leave AktIndex unchanged.
    ''' </summary>
    Private Sub BerechneIndex(Waskommt As String)
        Try
            If Waskommt.Length > 12 Then
                Dim hDatum As Date = Waskommt.Substring(9, 4) & "," & Waskommt.Substring(6, 2) & "," & Waskommt.Substring(3, 2)
                AktIndex = hDatum.ToOADate
            End If
        Catch
            MessageBox.Show("Systemfehler 11 WasKommt: " & Waskommt.ToString, "Information")
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's text, so each Case must equal the caption added in
    ''' Termin_Load. The menu is closed first so that dialogs opened here get the focus.
    ''' </summary>
    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked

        cm.Close()
        Select Case e.ClickedItem.ToString()
            Case "Programme / FAQs"
                MyApps.ShowDialog()
            Case Alle
                GelTerminAnzeige = False
                Laden()
                ZeigAlleTermine()
            Case bTermin
                ' IgnorEnter is set so that the Enter which chose the menu item is not taken as
                ' input by the next control that handles key-up.
                IgnorEnter = True
                YGedrückt = True
                BearbeiteTermin()
                YGedrückt = False
            Case DatumssucheC
                Datumssuche()
            Case "Drucken   Strg+P"
                DruckeTermine()
            Case fTermin
                Folgetermin()
            Case gTermin
                GewesenerTermin()
            Case MÜbersichtC
                Monatsübersicht()
            Case nTerm
                nTerminEingeben()
            Case sTermin
                IgnorEnter = True
                SuchTermin()
            Case tagestermine
                ZeigTerminZumDatum(Date.Now.ToShortDateString)
            Case vBlättern
                Vorwärts()
            Case rBlättern
                Rückwärts()
            Case PlusSiebenC
                MÜbersicht = False
                PlusSieben()
            Case MinusSiebenC
                MÜbersicht = False
                ' Setting MinusSieben before PlusSieben makes it show the seven days ending at the
                ' first shown entry instead of starting after it.
                MinusSieben = True
                PlusSieben()
            Case UTerm
                UmsetzendesTermins()
            Case yTermLösch
                HoleFokusZeile(rtf.Text, rtf.SelectionStart)
                BerechneIndex(Prompt)
                YGedrückt = True
                LöscheEinzelnenTermin(Prompt)
                YGedrückt = False
            Case ZeigGelöschteTermine
                GelTerminAnzeige = True
                Laden()
                ZeigAlleTermine()
            Case NullLöschAlles
                AlleTermineLöschen()
            Case FesterMonatstag
                TagImMonat()
            Case FesterTerminAbstand
                TagesAbstand()
            Case EwigeWochTagMonatC
                BearbeiteEwigeTermine()
            Case SonnenStandDBC
                SonnenDBÖffnen()
            Case WechselInKontakte
                WechsleInDieKontakte()
            Case WTagImMonat
                Woche()
        End Select
    End Sub

    ''' <summary>
    ''' An Enter pressed in the context menu sets IgnorEnter, so the list that gets focus next
    ''' ignores its key-up once.
    ''' </summary>
    Private Sub cm_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cm.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Enter
                IgnorEnter = True
        End Select
    End Sub

    ''' <summary>
    ''' Hides every input list and the two buttons, clears the interval mode and goes back to
    ''' today's entries.
    ''' </summary>
    Private Sub CmdAbbrechen_Click(sender As Object, e As EventArgs) Handles CmdAbbrechen.Click
        TagesAbstandJa = False
        CmdAbbrechen.Visible = False
        CmdWeiter.Visible = False
        LstAbMonat.Visible = False
        LstAbstand.Visible = False
        LstEinsBisVier.Visible = False
        LstMonatsnamen.Visible = False
        LstJahr.Visible = False
        LstMTage.Visible = False
        LstWieOft.Visible = False
        LstWochentage.Visible = False
        ZeigTerminZumDatum(Date.Now.ToShortDateString())
    End Sub

    ''' <summary>
    ''' Carries out the input chosen in the lists. The mode flags set by Monatsübersicht, Woche,
    ''' TagesAbstand or TagImMonat decide which branch runs. Each new entry is appended with an
    ''' "xx." placeholder prefix, then SpeicherArray and Laden run once per entry.
    ''' </summary>
    Private Sub CmdWeiter_Click(sender As Object, e As EventArgs) Handles CmdWeiter.Click
        CmdAbbrechen.Visible = False
        CmdWeiter.Visible = False
        LstAbMonat.Visible = False
        LstAbstand.Visible = False
        LstEinsBisVier.Visible = False
        LstJahr.Visible = False
        LstMonatsnamen.Visible = False
        LstMTage.Visible = False
        LstWieOft.Visible = False
        LstWochentage.Visible = False
        If MÜbersicht = True Then
            Dim Monat As String = (LstMonatsnamen.SelectedIndex + 1).ToString
            If Monat.Length = 1 Then Monat = "0" & Monat
            ' Builds "xx.01.MM.yyyy" so that BerechneIndex yields the day number of the first of
            ' the chosen month in the current year.
            BerechneIndex("xx.01." & Monat & "." & Date.Now.Year.ToString)
            EingabeES = AktIndex.ToString

            ' The offset added is month length minus one, making the range inclusive. January
            ' (index 0) gives +30, so 1 to 31 January. February gives +28 in a leap year,
            ' otherwise +27. The remaining months get +29.
            Select Case LstMonatsnamen.SelectedIndex
                Case 0, 2, 4, 6, 7, 9, 11
                    BiszumIndexSuchen = AktIndex + 30
                Case 1
                    If Date.IsLeapYear(Date.Now.Year) = True Then BiszumIndexSuchen = AktIndex + 28 Else BiszumIndexSuchen = AktIndex + 27
                Case Else
                    BiszumIndexSuchen = AktIndex + 29
            End Select
            PlusSieben() : rtf.Focus() : Exit Sub
        Else

            IgnorEnter = True
            EingabeES = tText
            WortEingabe.ShowDialog()
            EingabeES = EingabeES.Trim
            ' An empty text aborts before any entry is created.
            If EingabeES = "" Then
                ZeigTerminZumDatum(Date.Now.ToShortDateString())
                Exit Sub
            End If
            Dim Jahr As String = LstJahr.Items(LstJahr.SelectedIndex).ToString
            If WochentagimMonat = True Then
                ' Creates the nth chosen weekday in each month from the chosen start month to
                ' December, so 13 - frm entries. For example frm = 10 gives October, November and
                ' December.
                Dim frm As Integer = LstAbMonat.SelectedIndex + 1

                Prompt = (13 - frm).ToString & " Termine eintragen?"
                JaNein.DialogResult = DialogResult.None
                JaNein.ShowDialog(Me)
                If JaNein.DialogResult = vbYes Then
                    For k = frm To 12
                        Dim ausg As Date = Jahr & "," & k.ToString & ",01"
                        ' Format "ddd" gives a two-letter weekday abbreviation. Its position in
                        ' "MoDiMiDoFrSaSo" divided by two gives 0 for Monday up to 6 for Sunday,
                        ' and the selected list item is mapped the same way.
                        Dim istTag As Integer = "MoDiMiDoFrSaSo".ToString.IndexOf(Format(ausg, "ddd"))
                        istTag = istTag \ 2
                        Dim sollTag As Integer = "MoDiMiDoFrSaSo".ToString.IndexOf(LstWochentage.SelectedItem.ToString.Substring(0, 2))
                        sollTag = sollTag \ 2

                        Dim aTag As Integer = ausg.ToOADate
                        ' Moves from the first of the month to the first wanted weekday. If the
                        ' first is a Wednesday (2) and Monday (0) is wanted, 7 - 2 adds 5 and
                        ' gives the 6th. The "second" choice adds 7 more, giving the 13th. Only
                        ' the first four choices exist, so the date stays within the month.
                        If istTag < sollTag Then aTag = aTag + (sollTag - istTag)
                        If istTag > sollTag Then aTag = aTag + 7 - (istTag - sollTag)
                        aTag = aTag + LstEinsBisVier.SelectedIndex * 7
                        Dim neu As Date = Date.FromOADate(aTag)
                        tTotal += 1
                        tE(tTotal) = "xx." & neu.ToShortDateString & "  " & EingabeES.ToString
                        SpeicherArray()
                        Laden()
                    Next
                    Xk()
                End If
                ZeigTerminZumDatum(Date.Now.ToShortDateString())
                Exit Sub
            End If

            ' LstMTage only offers days 1 to 28, so the chosen day exists in every month.
            Dim Tag As Integer = LstMTage.SelectedIndex + 1
            Dim wTag As String = Tag.ToString
            If Tag < 10 Then wTag = "0" & Tag.ToString
            Dim StartAusgabeDatum As Date = Jahr & "," & (LstMonatsnamen.SelectedIndex + 1).ToString & "," & wTag
            Dim AnzahlTermine As Integer = 0
            ' With a fixed gap, the count is how many steps fit from the start up to 31 December
            ' plus one gap. Start 1.1.2024 (45292) with gap 7: 31.12.2024 is 45657, plus 7 gives
            ' 45664, and (45664 - 45292) \ 7 = 53 entries, the last on 30 December. Otherwise the
            ' count is the months from the start month through December.
            If TagesAbstandJa = True Then
                BerechneIndex("xx.31.12." & Jahr.ToString)
                JahresEndindex = AktIndex + (LstAbstand.SelectedIndex + 1)
                AnzahlTermine = CLng(JahresEndindex - StartAusgabeDatum.ToOADate) \ (LstAbstand.SelectedIndex + 1)
            Else
                AnzahlTermine = 12 - LstMonatsnamen.SelectedIndex
            End If
            ' List index 0 means "until year end". Any other index is an upper limit on the count.
            If LstWieOft.SelectedIndex > 0 Then If LstWieOft.SelectedIndex < AnzahlTermine Then AnzahlTermine = LstWieOft.SelectedIndex
            Prompt = "Anzahl einzutragender Termine " & AnzahlTermine.ToString & vbCrLf & "Starttermin ist " & Format(StartAusgabeDatum, "dddd").ToString & ", der " & Tag.ToString & ". " & LstMonatsnamen.SelectedItem.ToString & " " & Jahr.ToString & vbCrLf & "Termintext " & EingabeES & vbCrLf
            If TagesAbstandJa = True Then Prompt &= "Terminabstände in Tagen " & (LstAbstand.SelectedIndex + 1).ToString & vbCrLf
            Prompt &= "          Jetzt eintragen?"
            Dim SDR As System.Windows.Forms.DialogResult = MessageBox.Show(Me, Prompt, "Abfrage", MessageBoxButtons.YesNo)
            If SDR = DialogResult.Yes Then
                Dim StartTag As String = ""
                Dim TTT As String = ""
                If TagesAbstandJa = True Then
                    Dim Lauf As Integer = StartAusgabeDatum.ToOADate
                    ' Each entry is placed one gap after the previous one by stepping the day
                    ' number.
                    For j = 1 To AnzahlTermine
                        Dim Neu As Date = Date.FromOADate(Lauf)
                        tTotal += 1
                        tE(tTotal) = "xx." & Neu.ToShortDateString & "  " & EingabeES.ToString
                        SpeicherArray()
                        Laden()
                        Lauf = Lauf + (LstAbstand.SelectedIndex + 1)
                    Next
                Else
                    ' One entry per month, counting back from December. Without a limit and with
                    ' March as start, n runs 3 to 12.
                    For n = 13 - AnzahlTermine To 12
                        If n < 10 Then StartTag = "0" & n.ToString Else StartTag = n.ToString
                        TTT = wTag & "." & StartTag & "." & Jahr.ToString
                        tTotal += 1
                        tE(tTotal) = "xx." & TTT & "  " & EingabeES
                        SpeicherArray()
                        Laden()
                    Next
                End If
                Xk()
            End If
        End If
        ZeigTerminZumDatum(Date.Now.ToShortDateString())
    End Sub

    ''' <summary>
    ''' Asks for a date, normalises it with ZweiVierSechsAufZehn and shows that day. Years before
    ''' 2079 pass; year 2079 passes only with month below 7 and day below 24. Any other date gets a
    ''' message and a new prompt. Cancel or an invalid date leaves the method.
    ''' </summary>
    Private Sub Datumssuche()
        Do
            MgkSuche = False
            WortEingabe.Close()
            ' Prompt is filled with a display-like string so that Substring(3, 10) prefills the
            ' dialog with today.
            Prompt = "xx." & Date.Now.ToShortDateString
            EingabeES = " Suche Termindatum? " & Prompt.Substring(3, 10)
            WortEingabe.ShowDialog()
            If WortEingabe.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            If WortEingabe.DialogResult = DialogResult.OK Then
                ZweiVierSechsAufZehn(EingabeES)
                If EingabeES = "" Then Exit Sub
                If Val(EingabeES.Substring(6)) < 2079 Then Exit Do
                If Val(EingabeES.Substring(6)) < 2080 And Val(EingabeES.Substring(3, 2)) < 7 And Val(EingabeES.Substring(0, 2)) < 24 Then Exit Do
                Prompt = "Der Terminkalender endet am 23.06.2079!"
                mld.ShowDialog()
            Else
                Exit Sub
            End If
        Loop
        ZeigTerminZumDatum(EingabeES)
    End Sub

    ''' <summary>
    ''' Hands the current view text to the print routine of Form1.
    ''' </summary>
    Private Sub DruckeTermine()
        DruckES = rtf.Text
        TauscheEasysDruckbefehle()

        Form1.Druck()
    End Sub

    ''' <summary>
    ''' Moves forward one day at a time from AktIndex until a day has a weekday-rule match, a stored
    ''' entry, or a contact anniversary, and shows that day. It stops at 65554, the last day before
    ''' the rule marker 65555.
    ''' </summary>
    Private Sub Folgetermin()
        'new
        Do
            If AktIndex = 65554 Then
                Prompt = KEnde
                mld.ShowDialog()
                Exit Sub
            End If
            AktIndex += 1
            FUndGTaste = False
            B = ""
            ' The day number is given as text and converted implicitly to Double for FromOADate.
            Dim neu As Date = Date.FromOADate(AktIndex.ToString)
            WochenTagHolen(neu)
            ' Only weekday plus "dd." is passed. That string is too short for BerechneIndex, so
            ' WochImMonatDavorsetzen cannot move AktIndex inside this loop.
            WochImMonatDavorsetzen(wTag & neu.ToString.Substring(0, 3))
            If B <> "" Then
                ZeigTerminZumDatum(neu.ToShortDateString)
                Exit Sub
            End If
            For i = 0 To tTotal
                ' The first five characters of a raw line are its day number.
                If Val(TeIndex(i).ToString.Substring(0, 5)) = AktIndex Then
                    Dim neu3 As Date = Date.FromOADate(Val(TeIndex(i).ToString.Substring(0, 5)))
                    ZeigTerminZumDatum(neu3.ToShortDateString)
                    Exit Sub
                End If
            Next
            'nun den aktIndex als datum formatiert holen
            Dim Nd As Date = Date.FromOADate(AktIndex)
            FUndGTaste = True
            ' LadeFeiertageausKontakte also appends its section to the view and sets IstOkay when
            ' any contact anniversary falls on this day.
            LadeFeiertageausKontakte(Nd.ToShortDateString)
            FUndGTaste = False
            If IstOkay = True Then
                ZeigTerminZumDatum(Nd.ToShortDateString)
                Exit Do
            Else
                If tTotal = -1 Then
                    'fehler
                    Prompt = "Es sind keine Termine eingetragen!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                ' Once AktIndex is past the day number of the last stored line, the search ends
                ' with a message.
                If AktIndex > TeIndex(tTotal).Substring(0, 5) Then
                    Prompt = "Keine weiteren zukünftigen Termine vorhanden!"
                    mld.ShowDialog()
                    Exit Sub
                End If
            End If
        Loop
        'ende new
    End Sub

    ''' <summary>
    ''' Backward twin of Folgetermin. The stored lines are scanned from the end, and the search
    ''' stops once AktIndex is before the first stored day number.
    ''' </summary>
    Private Sub GewesenerTermin()
        ' new
        Do
            AktIndex -= 1
            B = ""
            Dim neu As Date = Date.FromOADate(AktIndex.ToString)
            WochenTagHolen(neu)
            WochImMonatDavorsetzen(wTag & neu.ToString.Substring(0, 3))
            If B <> "" Then
                ZeigTerminZumDatum(neu.ToShortDateString)
                Exit Sub
            End If
            For i = tTotal To 0 Step -1
                If Val(TeIndex(i).ToString.Substring(0, 5)) = AktIndex Then
                    Dim neu3 As Date = Date.FromOADate(Val(TeIndex(i).ToString.Substring(0, 5)))
                    ZeigTerminZumDatum(neu3.ToShortDateString)
                    Exit Sub
                End If
            Next
            'nun den aktIndex als datum formatiert holen
            Dim Nd As Date = Date.FromOADate(AktIndex)
            FUndGTaste = True
            LadeFeiertageausKontakte(Nd.ToShortDateString)
            FUndGTaste = False
            If IstOkay = True Then
                ZeigTerminZumDatum(Nd.ToShortDateString)
                Exit Do
            Else
                If tTotal = -1 Then
                    'fehler
                    Prompt = "Es sind keine Termine eingetragen!"
                    mld.ShowDialog()
                    Exit Sub
                End If
                If AktIndex < TeIndex(0).Substring(0, 5) Then
                    Prompt = "Keine älteren Termine vorhanden!"
                    mld.ShowDialog()
                    Exit Sub
                End If
            End If
        Loop
        ' ende new
    End Sub

    ''' <summary>
    ''' Appends to the view the birthdays, memorial days and wedding days of contacts whose date
    ''' starts with the "dd.MM" part of hTermin, then the name-day line when that setting is on.
    ''' IstOkay tells callers whether any contact date matched.
    ''' </summary>
    Private Sub LadeFeiertageausKontakte(hTermin As String)

        'new
        If hTermin.Length <> 10 Then
            Prompt = "Der termin in der Prozedur LadeFeiertageAusKontakte hat das falsche Format." & vbCrLf & "Er muss 10stellig sein, hat aber die Länge: " & hTermin.Length.ToString & " und lautet:" & vbCrLf & ":" & hTermin.ToString & ":"
            mld.ShowDialog()
        End If
        ' Only day and month are compared, so anniversaries match in every year.
        hTermin = hTermin.ToString.Substring(0, 5)
        Dim Fu = ""
        For i = 0 To kTotal
            If kGeburtstag(i).ToString.StartsWith(hTermin) Then Fu &= "Geburtstag " & kVorname(i) & " " & KZuname(i) & " " & kGeburtstag(i) & "  " & KDSN(i) & vbCrLf
            If kGedenktag(i).ToString.StartsWith(hTermin) Then Fu &= "Gedenktag " & kVorname(i) & " " & KZuname(i) & " " & kGedenktag(i) & "  " & KDSN(i) & vbCrLf
            If kHochzeitstag(i).ToString.StartsWith(hTermin) Then Fu &= "Hochzeitstag " & kVorname(i) & " " & KZuname(i) & " " & kHochzeitstag(i) & "  " & KDSN(i) & vbCrLf
        Next
        IstOkay = False
        If Fu <> "" And Fu.Length > 2 Then
            IstOkay = True
            ' Strips the trailing vbCrLf of the last contact line.
            Fu = Fu.Substring(0, Fu.Length - 2)
            If GeburtstagI = 1 And FUndGTaste = False Then Form1.Snd("geburtstag.wav")
            If NamenstagI = 1 Then Fu &= vbLf
            rtf.Text &= KFeiertageC & Fu
        Else
            rtf.Text &= KFeiertageNeinC
        End If
        ' SuchTermin passes "00.00.0000" when several entries were found; that value skips the
        ' name-day lookup.
        If NamenstagI = 1 And hTermin <> "00.00" Then
            Dim nstag As String = ""
            ' nt.txt is read line by line until a line starts with the day and month. Text after
            ' position 7 is the names.
            Using reader2 As New StreamReader(Ppp & "nt.txt")
                Do
                    nstag = reader2.ReadLine
                    If nstag = Nothing Then Exit Do
                    If nstag.StartsWith(hTermin) Then
                        If nstag.Length > 7 Then nstag = nstag.Substring(7).Trim
                        Exit Do
                    End If
                Loop
                reader2.Close()
            End Using
            Dim XX As String = ("Heute haben ")
            ' "hat" or "haben" is chosen depending on whether the names contain a space.
            If nstag.ToString.Contains(" ") = False Then XX = "Heute hat "
            rtf.Text &= vbTab & XX & nstag & " Namenstag!"
        End If
        'ende new
    End Sub

    ''' <summary>
    ''' Loads the live or the deleted-entries file into tE (display form) and TeIndex (raw), and
    ''' sets tTotal to the last index. A missing file, and a backup file shorter than 10 bytes, are
    ''' first created with a one-line sample entry so that reading never starts on a missing file.
    ''' </summary>
    Private Sub Laden()
        AnzahlVorJahresTermine = 0
        lD = terminDatei
        If GelTerminAnzeige = True Then lD = terminDateiBak
        If File.Exists(lD) = False Then
            File.WriteAllText(lD, "45444Testeintrag als Termin")
        End If
        If File.Exists(terminDateiBak) = False OrElse FileLen(terminDateiBak) < 10 Then
            File.WriteAllText(terminDateiBak, "45444Testeintrag als Termin")
        End If

        ' New arrays are allocated so that no lines of an earlier, longer load remain beyond the
        ' new tTotal.
        tE = New String(32000) {}
        tEFürHP = New String(32000) {}
        TeIndex = New String(32000) {}
        tTotal = -1
        Using reader As New StreamReader(lD)
            Do    '                        KZ,                             ZEILE,       AKTUELLE ZEILE
                tTotal += 1
                tE(tTotal) = reader.ReadLine
                ' An empty line inside the file is skipped, so the entries after it are still read.
                If tE(tTotal) = "" AndAlso Not reader.EndOfStream Then tTotal -= 1 : Continue Do
                ' The read that returns Nothing at end of file has already raised tTotal, so
                ' tTotal -= 1 after the loop brings it back to the last real line.
                If tE(tTotal) = Nothing Then
                    Exit Do
                Else
                    TeIndex(tTotal) = tE(tTotal)
                    ' The five leading digits are the day number. They become a weekday plus short
                    ' date, and characters 5 onward are the text. So "45306Arzt" is shown as
                    ' "Mo.15.01.2024  Arzt" under the German date format.
                    OaWert = tE(tTotal).ToString.Substring(0, 5)
                    Dim wTermin As Date = Date.FromOADate(OaWert)
                    tE(tTotal) = Format(wTermin, "ddd.") & wTermin.ToShortDateString & "  " & tE(tTotal).ToString.Substring(5)
                    If GelTerminAnzeige = False Then
                        If Val(TeIndex(tTotal).ToString.Substring(0, 5)) < JahresStartindex Then
                            AnzahlVorJahresTermine += 1
                        End If
                    End If
                End If
            Loop
            tTotal -= 1
            reader.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes one entry after asking. Yes moves the line into the deleted-entries file, No removes
    ''' it for good, Cancel does nothing.
    ''' </summary>
    Private Sub LöscheEinzelnenTermin(HauWeg As String)
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        If rtf.SelectionStart >= KontaktGrenze Then Exit Sub

        If HauWeg.Contains(KT) Then
            Prompt = "Du hast keinen Termin gewählt!"
            mld.ShowDialog()
            Exit Sub
        End If
        LöschZeile = HauWeg
        AlletermineSichtbarOffset = rtf.SelectionStart
        Prompt = "Ja, den Termin " & LöschZeile & " in gelöschte Termine verschieben." & vbCrLf & "Nein, den Termin endgültig löschen." & vbCrLf & "Abbrechen, den Termin nicht löschen."
        Dim SDR As System.Windows.Forms.DialogResult = MessageBox.Show(Prompt, "Abfrage", MessageBoxButtons.YesNoCancel)
        If SDR = DialogResult.Cancel Then Exit Sub
        ' The first SpeicherArray removes the line from the live file whatever the answer, Yes or
        ' No.
        SpeicherArray()
        If SDR = DialogResult.Yes Then
            ' For Yes the backup file is loaded, the old display line is appended and saved there,
            ' then the mode switches back so that the live file is reloaded below.
            GelTerminAnzeige = True
            Laden()
            tTotal += 1
            tE(tTotal) = LöschZeile
            LöschZeile = ""        'ist neu
            SpeicherArray()
            GelTerminAnzeige = False
        End If
        Laden()
        ' The view returns either to the deleted entry's day or to the full list, with the caret
        ' near its old place.
        If AlleTermineSichtbar = False Then
            ZeigTerminZumDatum(HauWeg.ToString().Substring(3, 10))
        Else
            ZeigAlleTermine()
            rtf.SelectionStart = AlletermineSichtbarOffset
            Form1.TimerSayAbFokus.Enabled = True
        End If
        Xk()
        LöschZeile = ""
    End Sub

    ''' <summary>
    ''' The first key-up after IgnorEnter is swallowed, so an Enter that opened this list does not
    ''' also confirm it.
    ''' </summary>
    Private Sub LstMonatsnamen_KeyUp(sender As Object, e As KeyEventArgs) Handles LstMonatsnamen.KeyUp
        If IgnorEnter = True Then
            IgnorEnter = False
            Exit Sub
        End If
        Select Case e.KeyData
            Case Keys.Return
                If MÜbersicht = True Then CmdWeiter.PerformClick()
            Case Keys.Escape
                CmdAbbrechen.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Shows the month list preset to the current month. CmdWeiter_Click then builds the month
    ''' range and calls PlusSieben.
    ''' </summary>
    Private Sub Monatsübersicht()
        MÜbersicht = True
        CmdWeiter.Visible = True
        CmdAbbrechen.Visible = True
        LstMonatsnamen.SelectedIndex = aktuellerMonatsIndex - 1
        LstMonatsnamen.Visible = True
        LstMonatsnamen.Focus()
    End Sub

    ''' <summary>
    ''' Asks for a date, prefilled from the caret line or today, with the same end-of-calendar check
    ''' as Datumssuche. It shows that day, asks to go on if entries exist there, then asks for the
    ''' text and stores the new entry. DbNameUndDSNFürTermin is appended to the text and is cleared
    ''' on every exit path.
    ''' </summary>
    Private Sub nTerminEingeben()

        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        Do
            MgkSuche = False
            WortEingabe.Close()
            If rtf.SelectionStart >= KontaktGrenze Then
                Prompt = "xx." & Date.Now.ToShortDateString
            Else
                HoleFokusZeile(rtf.Text, rtf.SelectionStart)
            End If
            IgnorEnter = True
            EingabeES = "       Termindatum? " & Prompt.Substring(3, 10)
            WortEingabe.ShowDialog()
            If WortEingabe.DialogResult = vbCancel Then
                DbNameUndDSNFürTermin = ""
                Exit Sub
            End If
            If WortEingabe.DialogResult = DialogResult.OK Then
                ZweiVierSechsAufZehn(EingabeES)
                If EingabeES = "" Then
                    DbNameUndDSNFürTermin = ""
                    Exit Sub
                End If
                If Val(EingabeES.Substring(6)) < 2079 Then Exit Do
                If Val(EingabeES.Substring(6)) < 2080 And Val(EingabeES.Substring(3, 2)) < 7 And Val(EingabeES.Substring(0, 2)) < 24 Then Exit Do
                Prompt = "Der Terminkalender endet am 23.06.2079!"
                mld.ShowDialog()
            Else
                DbNameUndDSNFürTermin = ""
                Exit Sub
            End If
        Loop
        ZeigTerminZumDatum(EingabeES)
        ' AnZ holds the count from the ZeigTerminZumDatum call just made, weekday-rule lines
        ' included. The question is skipped while MakroStr is not empty.
        If AnZ > 0 And MakroStr = "" Then
            IgnorEnter = True
            Dim hTermine As String = " Termin"
            If AnZ > 1 Then hTermine &= "e"
            Dim SDR As System.Windows.Forms.DialogResult = MessageBox.Show(AnZ.ToString & hTermine & " am " & EingabeES & " vorhanden! Fortsetzen?", "Abfrage", MessageBoxButtons.YesNo)
            If SDR = DialogResult.No Then
                DbNameUndDSNFürTermin = ""
                Exit Sub
            End If
        End If
        WochenTagHolen(EingabeES)
        ' NewTermin is weekday plus date, e.g. "Mo.15.01.2024". Adding two spaces and the text
        ' gives the same 15-character layout as loaded lines.
        Dim NewTermin As String = wTag & EingabeES
        EingabeES = tText
        TerminTextIstAktiv = True
        IgnorEnter = True
        WortEingabe.ShowDialog()
        If WortEingabe.DialogResult = DialogResult.OK Then

            EingabeES = EingabeES.Trim
            TerminTextIstAktiv = False
            If EingabeES.Length > 0 Then
                tTotal += 1
                tE(tTotal) = NewTermin & "  " & EingabeES & DbNameUndDSNFürTermin
                DbNameUndDSNFürTermin = ""
                SpeicherArray()
                Laden()
            End If
        End If
        ZeigTerminZumDatum(NewTermin.Substring(3))
        DbNameUndDSNFürTermin = ""
    End Sub

    ''' <summary>
    ''' Shows seven consecutive days, or the month range set by CmdWeiter_Click, with weekday-rule
    ''' lines first, then stored entries, then contact anniversaries for every day in the range.
    ''' </summary>
    Private Sub PlusSieben()
        lblStatus.Text = ""
        Dim A As String = rtf.Text
        If MÜbersicht = False Then
            ' Forward starts from the line at KontaktGrenze, which is the last shown entry line;
            ' backward starts from the first line, position 0.
            Dim StartI As Integer = KontaktGrenze
            If MinusSieben = True Then StartI = 0
            If AlleTermineSichtbar = False Then
                HoleFokusZeile(rtf.Text, StartI)
                BerechneIndex(Prompt)
            End If
            ' Going back subtracts 6, so the range ends on the first shown day. From 45306 the
            ' range becomes 45300..45306.
            If MinusSieben = True Then AktIndex -= 6
            MinusSieben = False
            EingabeES = AktIndex.ToString
            If AktIndex + 6 < 65555 Then
                BiszumIndexSuchen = (AktIndex + 6).ToString
            Else
                Prompt = KEnde
                mld.ShowDialog()
                Exit Sub
            End If
        End If

        'neu als esk new

        AnZ = 0
        B = ""
        Dim Alternativ As String = ""
        ' WochImMonatDavorsetzen gets full dates here and therefore resets AktIndex through
        ' BerechneIndex. The start value is saved before the loop and restored after it.
        Dim AktIndexS As Integer = AktIndex
        For i = AktIndex To BiszumIndexSuchen
            B = ""
            Dim neu As Date = Date.FromOADate(i.ToString)
            WochenTagHolen(neu)
            WochImMonatDavorsetzen(wTag & neu.ToShortDateString)
            If B > "" Then
                Alternativ &= B
            End If
        Next
        AktIndex = AktIndexS
        If Alternativ > "" Then B = Alternativ
        Alternativ = ""

        For i = 0 To tTotal
            ' Five-digit day numbers compare as text in the same order as numbers, so the text
            ' prefix can be tested against the range bounds.
            If TeIndex(i).ToString.Substring(0, 5) >= EingabeES And TeIndex(i).ToString.Substring(0, 5) <= BiszumIndexSuchen Then
                AnZ += 1
                B &= tE(i) & vbLf
            End If
        Next
        ' Prompt.Substring(0, 13) still holds weekday and date of the focus line, which labels the
        ' empty result.
        If AnZ = 0 Then B = Prompt.Substring(0, 13) & "  Keine Termine!" & vbLf
        SuchTerminString = EingabeES
        B = B.ToString.Substring(0, B.Length - 1)
        rtf.Text = B
        ' The entry part ends here; the anniversary section is appended after it.
        KontaktGrenze = rtf.Text.Length
        Dim jTag As String = "", neuTtext As String = ""
        'end neu

        B = ""
        For n = AktIndex To BiszumIndexSuchen
            jTag = Date.FromOADate(n)
            ' The first five characters of the date text are "dd.MM", the key the contact dates
            ' are matched on.
            jTag = jTag.ToString.Substring(0, 5)
            For i = 0 To kTotal
                If kGeburtstag(i).ToString.StartsWith(jTag) Then B &= "Geburtstag " & kVorname(i) & " " & KZuname(i) & " " & kGeburtstag(i) & "  " & KDSN(i) & vbCrLf
                If kGedenktag(i).ToString.StartsWith(jTag) Then B &= "Gedenktag " & kVorname(i) & " " & KZuname(i) & " " & kGedenktag(i) & "  " & KDSN(i) & vbCrLf
                If kHochzeitstag(i).ToString.StartsWith(jTag) Then B &= "Hochzeitstag " & kVorname(i) & " " & KZuname(i) & " " & kHochzeitstag(i) & "  " & KDSN(i) & vbCrLf
            Next
        Next
        If B = "" Then
            rtf.Text &= KFeiertageNeinC
        Else

            If GeburtstagI = 1 Then Form1.Snd("geburtstag.wav")
            rtf.Text &= KFeiertageC & B
        End If
        ' An unchanged view text means the range added nothing new.
        If rtf.Text = A Then
            Prompt = "Kein weiterer Termin und kein Feiertag im gewünschten Zeitraum." & vbLf & "Bitte mit F oder G zum nächsten Termin oder Feiertag springen."
            mld.ShowDialog()
        End If
        lblStatus.Text = "Anzahl gefundener Termine " & AnZ.ToString
        Dim v As String = lblStatus.Text.Replace(" ", "")
        JawsBefehl("SayString(" & v & ")")
    End Sub

    ''' <summary>
    ''' Before each key is handled, a caret inside the entry part makes Prompt and AktIndex follow
    ''' the caret line, so commands act on that entry.
    ''' </summary>
    Private Sub rtf_KeyDown(sender As Object, e As KeyEventArgs) Handles rtf.KeyDown
        If rtf.SelectionStart < KontaktGrenze Then
            HoleFokusZeile(rtf.Text, rtf.SelectionStart)
            BerechneIndex(Prompt)
        End If
        Select Case e.KeyData
            Case Keys.Space + Keys.Control
                Prompt = "## Termine Navi"
                If AlleTermineSichtbar = True Then Prompt = "## Terminübersicht"
                If GelTerminAnzeige = True Then Prompt = "## Terminübersicht der g"
                mld.ShowDialog()
                If mld.DialogResult <> 0 Then mld.Close()

            Case Keys.L + Keys.Shift + Keys.Control
                Process.Start(LautstärkeProgramm)
                Exit Sub
            Case Keys.F10 + Keys.Shift, Keys.Apps
                cm.Show()
            Case Keys.H + Keys.Shift + Keys.Control
                e.SuppressKeyPress = True
                Gießkanne(Handbuch)
            Case Keys.O, Keys.Oemplus, Keys.OemCloseBrackets
                MÜbersicht = False
                PlusSieben()
            Case Keys.OemMinus, Keys.OemQuestion
                MÜbersicht = False
                MinusSieben = True
                PlusSieben()
            ' A lists all live entries; Z further down lists the deleted ones from the backup
            ' file.
            Case Keys.A
                e.SuppressKeyPress = True
                rtf.Text = ""
                GelTerminAnzeige = False
                Laden()
                ZeigAlleTermine()
                AlleTermineSichtbar = True
            Case Keys.B
                YGedrückt = True    'weils sonst weg ist wenn es raus kommt. Hat was 'ner Logik
                BearbeiteTermin()
                YGedrückt = False
            Case Keys.D
                Datumssuche()
            Case Keys.E
                e.SuppressKeyPress = True
                BearbeiteEwigeTermine()
            Case Keys.F, Keys.F10
                Folgetermin()
                ' Setting the flag before the posted Escape arrives makes the Escape case only
                ' reset it and leave the form open.
                SysContextIstSichtbar = True
                ' The Escape that SendKeys.Send("{ESC}") sent goes to the view as a posted key.
                BeginInvoke(New MethodInvoker(Sub() rtf_KeyDown(rtf, New KeyEventArgs(Keys.Escape))))
            Case Keys.G, Keys.F9
                GewesenerTermin()
            Case Keys.M
                Monatsübersicht()
            Case Keys.N, Keys.N + Keys.Control
                nTerminEingeben()
            Case Keys.F5
                notizen.Show()
            Case Keys.Q, Keys.Q + Keys.Control
                e.SuppressKeyPress = True
                ' The quick form is disposed first, so every opening gets a new instance.
                quickies.Dispose()
                quickies.ShowDialog()
            Case Keys.R, Keys.F11
                Rückwärts()
            Case Keys.T
                ZeigTerminZumDatum(Date.Now.ToShortDateString())
            Case Keys.U
                UmsetzendesTermins()
            Case Keys.S
                SonnenDBÖffnen()
            Case Keys.W
                WechsleInDieKontakte()
            Case Keys.V, Keys.F12
                Vorwärts()
            Case Keys.D1
                TagImMonat()
            Case Keys.D2
                TagesAbstand()
            Case Keys.D3
                Woche()
            Case Keys.D0
                AlleTermineLöschen()
            Case Keys.F + Keys.Control
                e.SuppressKeyPress = True
                SuchTermin()
            Case Keys.Y, Keys.Y + Keys.Control      'Einzelnen Termin löschen
                e.SuppressKeyPress = True
                YGedrückt = True
                LöscheEinzelnenTermin(Prompt)
                YGedrückt = False
            Case Keys.Z
                GelTerminAnzeige = True
                Laden()
                ZeigAlleTermine()
            Case Keys.P + Keys.Control
                DruckeTermine()
            Case Keys.Down
                ' No line break after the caret means the caret is on the last line, so moving
                ' down is suppressed and the end sound plays.
                Dim i = rtf.Text.Substring(rtf.SelectionStart).IndexOf(vbLf)
                If i = -1 Then
                    e.SuppressKeyPress = True
                    If TextBegrenzungI = 1 Then Form1.Snd("textbegrenzung.wav")
                End If
            Case Keys.Escape
                ' The form closes and RskAktiv gets its saved value back only when this Escape was
                ' not posted by the F key case.
                If SysContextIstSichtbar = False Then
                    RskAktiv = RskOriginalstatus
                    Close()
                End If
                SysContextIstSichtbar = False
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Opens the sun-position database for the year of the first shown line. If that year's file is
    ''' missing, the 2020 file is copied under the needed name, and the loop then finds it. The day
    ''' of year in jTag is passed on through EingabeES.
    ''' </summary>
    Private Sub SonnenDBÖffnen()
        Prompt = rtf.Text.Substring(3, 10)
        Dim dName = Ppp & "sonnenstände" & Prompt.Substring(6) & ".daten"
        Do
            If File.Exists(dName) Then Exit Do
            If File.Exists(Ppp & "sonnenstände2020.daten") = True Then
                FileCopy(Ppp & "sonnenstände2020.daten", dName)
                Prompt = "Für das aktuelle Jahr ist die DB nicht erstellt worden." & vbCrLf & "Deshalb wird die DB aus dem Jahr 2020 gezeigt."
                mld.ShowDialog()
            Else
                Prompt = "Die funktion ist nicht verfügbar, da die datei" & vbCrLf & dName & " nicht existiert!"
                mld.ShowDialog()
                Exit Sub
            End If
        Loop
        EingabeES = "DSN:" & jTag
        db.Close()
        dBName = dName
        Close()
        db.Show()

    End Sub

    ''' <summary>
    ''' Writes tE back to the current file. The line equal to LöschZeile is blanked or replaced by
    ''' LöschZeileNew. Each non-empty display line becomes day number plus text (positions 15
    ''' onward). The array is sorted and written without empty slots. Since tE is left in stored
    ''' form, callers must call Laden before using it again.
    ''' </summary>
    Private Sub SpeicherArray()
        TerminWurdeGeändert = True

        Dim SpeicherDateiname = terminDatei
        If GelTerminAnzeige = True Then SpeicherDateiname = terminDateiBak
        IstOkay = False
        For i = 0 To tTotal
            If tE(i).ToString = LöschZeile Then
                tE(i) = ""
                IstOkay = True
                If LöschZeileNew <> "" Then
                    tE(i) = LöschZeileNew
                    LöschZeileNew = ""
                End If
            End If
            If tE(i).ToString.Length > 0 Then
                BerechneIndex(tE(i).ToString)
                ' "Mo.15.01.2024  Arzt" becomes "45306Arzt". A new line with the "xx." placeholder
                ' is converted the same way, because only positions 3..12 and 15 onward are read.
                tE(i) = AktIndex.ToString & tE(i).ToString.Substring(15)
            End If
        Next
        ' Lines produced by the weekday rules are not stored as shown, so they never match
        ' LöschZeile. In that case the method returns before the sort and the write, and the file
        ' stays unchanged.
        If YGedrückt = True Then
            If IstOkay = False Then
                Prompt = "Ewige Wochentagstermine im Monat können hier nicht gelöscht oder" & vbCrLf & "bearbeitet werden. Nutze hierfür den Befehl: ""Ktx E""!"
                mld.ShowDialog()
                Exit Sub
            End If
            YGedrückt = False
        End If
        ' Sorting the equal-length day-number prefixes puts the file in date order, with the 65555
        ' rule lines last. SuchTermin and ZeigAlleTermine rely on that order when they stop at the
        ' first rule line.
        Array.Sort(tE)       'sortiert array
        Try
            Using writer As New StreamWriter(SpeicherDateiname)
                Dim i As Integer = 0
                Do
                    ' Blanked lines compare equal to Nothing in Visual Basic, so deleted entries
                    ' are left out here.
                    If tE(i) <> Nothing Then
                        writer.Write(tE(i))
                        writer.WriteLine()
                    End If
                    i += 1
                Loop Until i > 32000
                writer.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive text search over the dated entries. The scan stops at the first 65555 rule
    ''' line. The search text is kept as the prefill for next time.
    ''' </summary>
    Private Sub SuchTermin()
        EingabeES = "       Suche Termin " & SuchTerminString
        WortEingabe.ShowDialog()
        EingabeES = EingabeES.Trim
        If EingabeES.Length > 0 Then
            AnZ = 0
            Dim TBB As String = ""
            For i As Integer = 0 To tTotal
                If TeIndex(i).StartsWith("65555") Then Exit For
                If tE(i).ToString.ToLower.Contains(EingabeES.ToLower) = True Then
                    AnZ += 1
                    TBB &= tE(i) & vbLf
                End If
            Next
            If AnZ > 0 Then
                SuchTerminString = EingabeES
                rtf.Update()
                rtf.Text = TBB.ToString.Substring(0, TBB.Length - 1)
                rtf.Refresh()
                KontaktGrenze = rtf.Text.Length
                ' Only a single hit gives a real date for the anniversary section; several hits
                ' pass "00.00.0000".
                Dim neu As String = "00.00.0000"
                If AnZ = 1 Then neu = TBB.Substring(3, 10)
                LadeFeiertageausKontakte(neu)
                lblStatus.Text = "Anzahl gefundener Termine " & AnZ.ToString
            Else
                xf()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the lists for a series with fixed gap: start day, month, year (index 2 is the current
    ''' year), gap and count. CmdWeiter_Click reads TagesAbstandJa to take the gap branch.
    ''' </summary>
    Private Sub TagesAbstand()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        TagesAbstandJa = True : MÜbersicht = False : WochentagimMonat = False
        lblStatus.Text = ""
        lblStatus.Visible = False
        rtf.Text = ""
        rtf.Visible = False
        LstAbstand.SelectedIndex = 0
        LstAbstand.Visible = True
        LstMonatsnamen.SelectedIndex = 0
        LstMonatsnamen.Visible = True
        LstWieOft.SelectedIndex = 0
        LstWieOft.Visible = True
        LstJahr.SelectedIndex = 2
        LstJahr.Visible = True
        CmdWeiter.Visible = True
        CmdAbbrechen.Visible = True
        LstMTage.SelectedIndex = 0
        LstMTage.Visible = True
        LstMTage.Focus()
    End Sub

    ''' <summary>
    ''' Shows the lists for one entry per month on a fixed day; with all mode flags cleared,
    ''' CmdWeiter_Click takes the monthly branch.
    ''' </summary>
    Private Sub TagImMonat()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        MÜbersicht = False : TagesAbstandJa = False : WochentagimMonat = False
        lblStatus.Text = ""
        lblStatus.Visible = False
        rtf.Text = ""
        rtf.Visible = False
        LstJahr.SelectedIndex = 2
        LstJahr.Visible = True
        LstMonatsnamen.SelectedIndex = 0
        LstMonatsnamen.Visible = True
        CmdWeiter.Visible = True
        CmdAbbrechen.Visible = True
        LstMTage.SelectedIndex = 0
        LstMTage.Visible = True
        LstMTage.Focus()
    End Sub

    ''' <summary>
    ''' Only when entries changed and online calendar use is set, an HTML list is built on closing
    ''' and uploaded, together with a timestamp file and the appointment file. Termin_Load compares
    ''' that timestamp on the next start.
    ''' </summary>
    Private Sub Termin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim Dateiname As String = Ppp & "kdfu.html"
        Dim MeinNick As String = "Meine Termine"
        If TerminWurdeGeändert = True Then
            If KalenderOnlineI = 1 And pW <> "" Then
                TerminWurdeGeändert = False
                GelTerminAnzeige = False
                Laden()
                Dim A As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf & "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & vbCrLf & "<title>Die Cloud von Elrabex</title>" & vbCrLf & "</head>" & vbCrLf & "<Body>" & vbCrLf & "<h1>" & MeinNick & "</h1>" & vbCrLf & "<p>" & vbCrLf

                Dim aM As Integer = 0
                Dim aL As New List(Of String)
                ' Holiday and anniversary lines from ArrayAllerFeiertage are merged with the raw
                ' entries. All begin with a five-digit day number, so one sort puts them in date
                ' order.
                For Each feiertag In ArrayAllerFeiertage            'enthält Feiertage und Geburts bzw. Namenstage und Termine aus "Termine"
                    aL.Add(feiertag)
                Next
                For i = 0 To tTotal
                    aL.Add(TeIndex(i).ToString)
                Next
                aL.Sort()
                For Each abc In aL
                    OaWert = abc.Substring(0, 5)
                    Dim wTermin As Date = Date.FromOADate(OaWert)
                    abc = Format(wTermin, "ddd. dd.MMM.yy  ") & abc.Substring(5)
                    Dim aktMonat As Integer = Val(Mid(wTermin.ToShortDateString, 4, 2))
                    ' A month heading is written whenever the month number differs from the
                    ' previous line's month.
                    If aM <> aktMonat Then
                        aM = aktMonat
                        Dim Monatsname As String = ""
                        Select Case aktMonat
                            Case 1
                                Monatsname = "Januar"
                            Case 2
                                Monatsname = "Februar"
                            Case 3
                                Monatsname = "März"
                            Case 4
                                Monatsname = "April"
                            Case 5
                                Monatsname = "Mai"
                            Case 6
                                Monatsname = "Juni"
                            Case 7
                                Monatsname = "Juli"
                            Case 8
                                Monatsname = "August"
                            Case 9
                                Monatsname = "September"
                            Case 10
                                Monatsname = "Oktober"
                            Case 11
                                Monatsname = "November"
                            Case 12
                                Monatsname = "Dezember"
                        End Select
                        A &= "<br><br>" & vbCrLf
                        A &= "<H2>" & Monatsname & "  " & Mid(wTermin.ToShortDateString, 7) & "</H2>" & vbCrLf
                    End If
                    A &= "<li>" & abc & "</li>" & vbCrLf
                Next
                A &= "</p>" & vbCrLf & "</Body>" & vbCrLf & "</html>"
                File.WriteAllText(Dateiname, A, Encoding.UTF8)

                ' Any exception during the upload is caught without a message, so closing goes on.
                Try
                    If File.Exists(Ppp & "kdfu.html") = True Then
                        My.Computer.Network.UploadFile(Ppp & "kdfu.html", "ftp://FTP_USER@cloud.example/" & pW & "t.html", "FTP_USER", "FTP_PASSWORD")
                        Kill(Ppp & "kdfu.html")
                        ' The current OLE Automation time becomes the upload stamp. Termin_Load
                        ' compares it with the local copy to see which side is newer.
                        Prompt = Date.Now.ToOADate.ToString
                        File.WriteAllText(PpVerschiedenes & "termine.upl", Prompt)
                        My.Computer.Network.UploadFile(PpVerschiedenes & "termine.upl", "ftp://FTP_USER@cloud.example/" & pW & "t.upl", "FTP_USER", "FTP_PASSWORD")
                        My.Computer.Network.UploadFile(PpVerschiedenes & "termine", "ftp://FTP_USER@cloud.example/" & pW & "t.pc", "FTP_USER", "FTP_PASSWORD")
                    End If
                Catch
                End Try

            End If
        End If
    End Sub

    Private Sub Termin_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Escape
                If CmdWeiter.Visible = True Then
                    e.SuppressKeyPress = True
                    CmdAbbrechen.PerformClick()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Before the first Laden, the remote and local upload stamps are compared. If the cloud copy
    ''' is newer, the appointment file and stamp are downloaded. If the local one is newer, or no
    ''' remote stamp could be read, the form is marked changed so that closing uploads. Then year
    ''' bounds, menu and lists are set up.
    ''' </summary>
    Private Sub Termin_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim COa As String = ""
        Dim PUp As String = ""
        Dim VL As String = ""
        Dim TEFile As String = Ppp & "termine.dwl"
        If KalenderOnlineI = 1 Then
            If File.Exists(TEFile) = True Then Kill(TEFile)
            If My.Computer.Network.IsAvailable = False Then
                Prompt = "Aktuell besteht keine Internetverbindung!" & vbCrLf & "Daher ist die neue Einrichtung und / oder Synchronisation" & vbCrLf & "zur Zeit nicht möglich! Versuche es zu einem späteren " & "zeitpunkt erneut," & vbCrLf & "wenn Du wieder online bist!"
                mld.ShowDialog()
                Close()
            End If
            If pW = "" Then
                KalenderOnlineI = 0
                Prompt = "Du musst Dich zuerst über das Extramenü für den Cloud-" & "dienst anmelden!" & vbCrLf & "Anderenfalls deaktiviere in der Einstellungsverwaltung bei" & vbCrLf & "den Clouddiensten die aktuelle Voreinstellung!"
                mld.ShowDialog()
                ' Without cloud login, online use is switched off and the sync is skipped.
                GoTo aus
            Else
                Try

                    My.Computer.Network.DownloadFile("ftp://FTP_USER@cloud.example/" & pW & "t.upl", TEFile, "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                    PUp = File.ReadAllText(TEFile)
                Catch
                End Try
            End If

            If File.Exists(PpVerschiedenes & "termine.upl") Then
                VL = File.ReadAllText(PpVerschiedenes & "termine.upl")
            Else
                ' With no local stamp a positive value is used instead, so that the comparison
                ' below can still run.
                VL = "11111,222"
            End If
            If PUp = "" Then TerminWurdeGeändert = True
            If Val(VL) > 0 And Val(PUp) > 0 Then
                If VL = PUp Then
                Else
                    ' Both stamps are compared as text; a larger cloud value means the cloud copy
                    ' is newer.
                    If VL < PUp Then
                        Try
                            My.Computer.Network.DownloadFile("ftp://FTP_USER@cloud.example/" & pW & "t.pc", terminDatei, "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                            My.Computer.Network.DownloadFile("ftp://FTP_USER@cloud.example/" & pW & "t.upl", PpVerschiedenes & "termine.upl", "FTP_USER", "FTP_PASSWORD", False, 30000, True)
                        Catch
                            Prompt = "Die Synchronisation ist aktuell nicht möglich!" & vbCrLf & "In Deiner Cloud ist jedoch eine aktuellere Fassung vorhanden!"
                            mld.ShowDialog()
                        End Try
                    Else
                        TerminWurdeGeändert = True
                    End If
                End If
            End If
        End If


aus:
        RskOriginalstatus = RskAktiv
        RskAktiv = 0
        Text = "Termine  Easys " & ProgId.ToString
        Dim im As Date = Now
        ' Now.ToString.Substring(5, 5) is ".yyyy" under the dd.MM.yyyy format, giving
        ' "xx.01.01.yyyy" for BerechneIndex.
        BerechneIndex("xx.01.01" & Date.Now.ToString.Substring(5, 5))
        JahresStartindex = AktIndex
        BerechneIndex("xx.31.12" & Date.Now.ToString.Substring(5, 5))
        JahresEndindex = AktIndex

        If cm.Items.Count = 0 Then
            cm.Items.Add("Programme / FAQs")
            cm.Items.Add(Alle)
            cm.Items.Add(bTermin)
            cm.Items.Add("Drucken   Strg+P")
            cm.Items.Add(fTermin)
            cm.Items.Add(gTermin)
            cm.Items.Add(nTerm)
            cm.Items.Add(sTermin)
            cm.Items.Add(DatumssucheC)
            cm.Items.Add(vBlättern)
            cm.Items.Add(rBlättern)
            cm.Items.Add(PlusSiebenC)
            cm.Items.Add(MinusSiebenC)
            cm.Items.Add(MÜbersichtC)
            cm.Items.Add(tagestermine)
            cm.Items.Add(UTerm)
            cm.Items.Add(EwigeWochTagMonatC)
            cm.Items.Add(SonnenStandDBC)
            cm.Items.Add(WechselInKontakte)
            cm.Items.Add(yTermLösch)
            cm.Items.Add(ZeigGelöschteTermine)
            cm.Items.Add(NullLöschAlles)
            cm.Items.Add(FesterMonatstag)
            cm.Items.Add(FesterTerminAbstand)
            cm.Items.Add(WTagImMonat)
        End If

        If LstAbstand.Items.Count = 0 Then      'LstAbstand
            For i As Integer = 1 To 360
                LstAbstand.Items.Add("Tagesabstand " & i.ToString)
            Next
        End If

        If LstEinsBisVier.Items.Count = 0 Then
            LstEinsBisVier.Items.Add("Am ersten")
            LstEinsBisVier.Items.Add("am zweiten")
            LstEinsBisVier.Items.Add("Am dritten")
            LstEinsBisVier.Items.Add("Am vierten")
        End If

        If LstJahr.Items.Count = 0 Then      'LstJahr
            ' Twenty years starting two years back, so index 2, the default everywhere, is the
            ' current year.
            Dim a = Date.Now.Year - 2
            For i As Integer = 0 To 19
                LstJahr.Items.Add((a + i).ToString)
            Next
        End If

        If LstMonatsnamen.Items.Count = 0 Then      'LstMonatsnamen
            ' Starting on 10 January and adding 30 days twelve times gives one date in each month:
            ' 10 Jan, 9 Feb, about 11 Mar, and so on up to 6 Dec. The month names therefore come
            ' from the culture in order.
            BerechneIndex("xx.10.01" & Date.Now.ToString.Substring(5, 5))
            For i = 1 To 12
                Dim Neu As Date = Date.FromOADate(AktIndex)
                LstMonatsnamen.Items.Add(Format(Neu, "MMMM"))
                LstAbMonat.Items.Add(Format(Neu, "MMMM"))
                AktIndex += 30
            Next
        End If
        If LstMTage.Items.Count = 0 Then      ' LstMTage
            LstMTage.Items.Add("Der Erste")
            LstMTage.Items.Add("Der Zweite")
            LstMTage.Items.Add("Der Dritte")
            For i = 4 To 28
                LstMTage.Items.Add("Der " & i.ToString & "te.")
            Next
        End If

        If LstWieOft.Items.Count = 0 Then      'LstWieOft
            LstWieOft.Items.Add("Bis Jahresende")
            For i As Integer = 1 To 360
                LstWieOft.Items.Add(i.ToString & "mal")
            Next
        End If

        If LstWochentage.Items.Count = 0 Then      'LstWochentage
            Dim am As String = " im Monat"
            LstWochentage.Items.Add("Montag" & am)
            LstWochentage.Items.Add("Dienstag" & am)
            LstWochentage.Items.Add("Mittwoch" & am)
            LstWochentage.Items.Add("Donnerstag" & am)
            LstWochentage.Items.Add("Freitag" & am)
            LstWochentage.Items.Add("Samstag" & am)
            LstWochentage.Items.Add("Sonntag" & am)
        End If
        Laden()
    End Sub

    ''' <summary>
    ''' Contacts are loaded before the first day display, because its anniversary section reads
    ''' them. A pending request to add an entry opens the input dialog right away.
    ''' </summary>
    Private Sub Termin_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        LadeKontakte()
        ZeigTerminZumDatum(Date.Now.ToShortDateString)
        If DbNameUndDSNFürTermin <> "" Or NTerminEintrag = True Then
            NTerminEintrag = False
            nTerminEingeben()
        End If
    End Sub

    ''' <summary>
    ''' Steps one day back and shows it. Remove(10) keeps only the date part of the date-time text.
    ''' </summary>
    Private Sub Rückwärts()
        AktIndex -= 1
        Dim neu As Date = Date.FromOADate(AktIndex)
        Dim neu1 As String = neu.ToString.Remove(10)
        ZeigTerminZumDatum(neu1)
    End Sub

    ''' <summary>
    ''' Moves the entry on the caret line to a new date. The new line is weekday plus new date plus
    ''' everything from position 13 of the old line (separator and text), so SpeicherArray swaps it
    ''' in for the old one.
    ''' </summary>
    Private Sub UmsetzendesTermins()
        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        Do
            If rtf.SelectionStart >= KontaktGrenze Then Exit Sub
            HoleFokusZeile(rtf.Text, rtf.SelectionStart)
            If Prompt.Contains(KT) = True Then
                Prompt = "Du hast keinen Termin gewählt!"
                mld.ShowDialog()
                Exit Sub
            End If
            LöschZeile = Prompt
            EingabeES = "   Umsetzen auf den " & Prompt.ToString.Substring(3, 10)
            WortEingabe.ShowDialog()
            If WortEingabe.DialogResult.ToString = "Cancel" Then LöschZeile = "" : Exit Sub
            ZweiVierSechsAufZehn(EingabeES)
            If EingabeES = "" Then LöschZeile = "" : Exit Sub
            If Val(EingabeES.Substring(6)) < 2079 Then Exit Do
            If Val(EingabeES.Substring(6)) < 2080 And Val(EingabeES.Substring(3, 2)) < 7 And Val(EingabeES.Substring(0, 2)) < 24 Then Exit Do
            Prompt = "Der Terminkalender endet am 23.06.2079!"
            mld.ShowDialog()
        Loop
        WochenTagHolen(EingabeES)
        LöschZeileNew = wTag & EingabeES & LöschZeile.ToString.Substring(13)
        ' YGedrückt makes SpeicherArray refuse the move when the caret line came from a weekday
        ' rule.
        YGedrückt = True
        SpeicherArray()
        YGedrückt = False
        Laden()
        ZeigTerminZumDatum(EingabeES)
        Xk()
    End Sub

    ''' <summary>
    ''' 65554 is the last day that can be shown; 65555 is the marker day of the weekday rules.
    ''' </summary>
    Private Sub Vorwärts()
        If AktIndex = 65554 Then
            Prompt = KEnde
            mld.ShowDialog()
            Exit Sub
        End If
        AktIndex += 1
        Dim neu As Date = Date.FromOADate(AktIndex)
        Dim neu1 As String = neu.ToString.Remove(10)
        ZeigTerminZumDatum(neu1)
    End Sub

    ''' <summary>
    ''' From the contact section, opens the contact database with the contact's id, which is the
    ''' text after the last double space of the line. From an entry line holding character 7, the
    ''' text from that character on is used as the database name.
    ''' </summary>
    Private Sub WechsleInDieKontakte()
        HoleFokusZeile(rtf.Text, rtf.SelectionStart)
        If rtf.SelectionStart = rtf.Text.Length Then Exit Sub
        ' The section header is vbLf, 30 characters and vbLf, so positions above KontaktGrenze +
        ' 31 are contact lines, not the header.
        If rtf.SelectionStart > KontaktGrenze + 31 Then
            If Prompt.ToString.StartsWith(vbTab & "Heute ") Then
                Exit Sub
            Else
                EingabeES = Prompt.Substring(Prompt.LastIndexOf("  ") + 2)
                VonGeburtstagInKontakte = True
                If db.Visible = True Then db.Close()
                VonGeburtstagInKontakte = False
                Puste = ""
                dBName = KontaktDB
                db.Show()
                Close()
            End If
        Else
            If Prompt.Contains(Chr(7)) Then
                EingabeES = Prompt.Substring(Prompt.IndexOf(Chr(7)))
                db.Close()
                dBName = EingabeES
                Close()
                db.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the lists for the nth weekday in each month. CmdWeiter_Click reads WochentagimMonat to
    ''' take that branch.
    ''' </summary>
    Private Sub Woche()

        If GelTerminAnzeige = True Then
            Prompt = GehtNicht
            mld.ShowDialog()
            Exit Sub
        End If
        lblStatus.Text = ""
        lblStatus.Visible = False
        rtf.Text = ""
        rtf.Visible = False
        LstEinsBisVier.SelectedIndex = 0
        LstEinsBisVier.Visible = True
        LstWochentage.SelectedIndex = 0
        LstWochentage.Visible = True
        LstAbMonat.SelectedIndex = 0
        LstAbMonat.Visible = True
        LstJahr.SelectedIndex = 2
        LstJahr.Visible = True
        CmdWeiter.Visible = True
        CmdAbbrechen.Visible = True
        LstEinsBisVier.Focus()
        WochentagimMonat = True : MÜbersicht = False
    End Sub

    ''' <summary>
    ''' Adds to B and AnZ the weekday-rule lines that apply to the day in nimm, which begins with
    ''' weekday and day. Two kinds of rule are matched: "n. weekday" for the nth occurrence in the
    ''' month, and "GW" or "UW" plus weekday for even or odd calendar weeks.
    ''' </summary>
    Private Sub WochImMonatDavorsetzen(nimm As String)

        Dim tag As Integer = Val(nimm.Substring(3, 2))
        Dim Counter As Integer = 1
        ' Days 1-7 give 1, 8-14 give 2, 15-21 give 3, 22-28 give 4, 29-31 give 5. For the 17th the
        ' rule prefix is "3. " plus the weekday in wTag.
        If tag > 7 Then Counter += 1
        If tag > 14 Then Counter += 1
        If tag > 21 Then Counter += 1
        If tag > 28 Then Counter += 1
        SuchWort = "Sa.24.06.2079  " & Counter.ToString & ". " & wTag
        For i = 0 To tTotal
            If tE(i).ToString.StartsWith(SuchWort) Then
                AnZ += 1
                ' Both kinds of prefix, such as "3. Mo." or "GW Mo.", are six characters after the
                ' 15-character marker, so the rule text starts at position 21.
                B &= nimm & " " & tE(i).ToString.Substring(21) & vbLf
            End If
        Next
        ' BerechneIndex changes AktIndex only when nimm holds a full date.
        BerechneIndex(nimm)
        Dim eTag As String = Date.FromOADate(AktIndex).DayOfWeek.ToString
        DeutscheWochentage(eTag)
        Dim ErmittleKWjetzt As Integer = DatePart(DateInterval.WeekOfYear, Date.FromOADate(AktIndex), FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)
        Dim gu As String = "UW "
        ' Division with / equals integer division \ only for even week numbers. Week 7 gives 3.5
        ' against 3, so "UW". Week numbers follow Monday-first weeks, with the first week having
        ' four days in the new year.
        If ErmittleKWjetzt / 2 = ErmittleKWjetzt \ 2 Then gu = "GW "
        SuchWort = "Sa.24.06.2079  " & gu & nimm.Substring(0, 3)
        For i = 0 To tTotal
            If tE(i).ToString.StartsWith(SuchWort) Then
                AnZ += 1
                B &= nimm & " " & tE(i).ToString.Substring(21) & vbLf
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the shared wTag to the weekday abbreviation plus dot for a "dd.MM.yyyy" text;
    ''' ZeigTerminZumDatum and the entry commands put it in front of the date.
    ''' </summary>
    Private Sub WochenTagHolen(aZeile As String)
        Try
            Dim neu As Date = aZeile.Substring(6, 4) & "," & aZeile.Substring(3, 2) & "," & aZeile.Substring(0, 2)
            wTag = Format(neu, "ddd.").ToString
            'erzeugt den 3stelligen wochentag
        Catch
            xf()
            MessageBox.Show("Systemfehler 12: " & aZeile.ToString, "Information")
        End Try
    End Sub

    ''' <summary>
    ''' Lists all dated entries of the loaded file. The list stops at the first weekday-rule line,
    ''' which sorting puts after all dated ones.
    ''' </summary>
    Private Sub ZeigAlleTermine()
        rtf.Text = ""

        rtf.Visible = False
        Dim MA As String = ""
        For n = 0 To tTotal
            If tE(n).StartsWith("Sa.24.06.2079  ") Then
                MA &= vbLf
                Exit For
            End If
            MA &= tE(n) & vbLf
        Next
        If MA.Length = 0 Then
            ZeigTerminZumDatum(Date.Now.ToShortDateString)
            Prompt = "Du hast noch keine Termine eingetragen!"
            mld.ShowDialog()
        Else
            AlleTermineSichtbar = True
            ' The last vbLf is removed before the text is set; the status line counts every loaded
            ' line, rule lines included.
            rtf.Text = MA.ToString.Remove(MA.LastIndexOf(vbLf))
            rtf.SelectionStart = 0
            rtf.Visible = True
            rtf.Focus()
            KontaktGrenze = rtf.Text.Length
            Dim itGtx = ""
            If GelTerminAnzeige = True Then itGtx = "gelöschte Termine "
            lblStatus.Text = "Gesamtübersicht " & itGtx & (tTotal + 1).ToString & " termine"
        End If
    End Sub

    ''' <summary>
    ''' Shows the day given as "dd.MM.yyyy": weekday-rule lines first, then stored entries whose
    ''' display line starts with the same weekday and date, then the anniversary section. It also
    ''' sets AktIndex, jTag and the status line with count and week number.
    ''' </summary>
    Private Sub ZeigTerminZumDatum(Rein As String)        'rtf ausgabe

        lblStatus.Text = ""
        SonnenSuche = Rein.Substring(0, 6)
        AlleTermineSichtbar = False
        WochenTagHolen(Rein)
        Rein = wTag & Rein
        ' Collapses a doubled dot, so the prefix matches the display form Laden produces.
        Rein = Rein.Replace("..", ".")
        AnZ = 0
        B = ""
        If Not EwigSuche Then WochImMonatDavorsetzen(Rein)
        For i = 0 To tTotal
            If tE(i).StartsWith(Rein.ToString) Then
                AnZ += 1
                B &= tE(i) & vbLf
            End If
        Next
        If EwigSuche = True Then
            EwigSuche = False
            Exit Sub
        End If
        If AnZ > 0 Then
            B = B.ToString.Substring(0, B.Length - 1)
            rtf.Text = B
        Else
            rtf.Text = Rein & KT
        End If
        KontaktGrenze = rtf.Text.Length
        ' Substring(3) removes the weekday, so the anniversary lookup gets the plain date.
        LadeFeiertageausKontakte(Rein.ToString.Substring(3))
        Dim Sja As String = ""
        If Date.IsLeapYear(Rein.ToString.Substring(9, 4)) = False Then Sja = "  Kein "
        Sja &= "SJ"
        Sonnenaufgang(SonnenSuche & Date.Now.Year.ToString)
        Dim mT As String = " Tagestermin"
        If AnZ = 0 Or AnZ > 1 Then mT &= "e"
        rtf.Visible = True
        lblStatus.Visible = True
        rtf.SelectionStart = 0
        rtf.Focus()
        ' AktIndex is set to the shown day here; Vorwärts, Rückwärts and the F and G search go on
        ' from it.
        BerechneIndex(Rein)
        Dim eTag As String = Date.FromOADate(AktIndex).DayOfWeek.ToString
        DeutscheWochentage(eTag)
        Dim ErmittleKWjetzt As Integer = DatePart(DateInterval.WeekOfYear, Date.FromOADate(AktIndex), FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)
        jTag = Date.FromOADate(AktIndex).DayOfYear
        lblStatus.Text = AnZ.ToString & mT & " KW " & ErmittleKWjetzt.ToString
        lblStatus.Refresh()
        Dim v As String = lblStatus.Text.Replace(" ", "")
        JawsBefehl("SayString(" & v & ")")
        Form1.TimerSayAbFokus.Enabled = True
        If AnZ > 1 Then If MehrTermineI = 1 Then Form1.Snd("Mehrtermine.wav")
    End Sub

    ''' <summary>
    ''' Expands short date input to "dd.MM.yyyy". If it parses, AktIndex is set and the result goes
    ''' into EingabeES. Otherwise EingabeES is emptied, and callers take that as abort. For eight
    ''' characters with dots, "7.8.2022" becomes "07.08.2022". For nine characters, "7.08.2022" and
    ''' "07.8.2022" both become "07.08.2022".
    ''' </summary>
    Private Sub ZweiVierSechsAufZehn(rDatum As String)

        rDatum = rDatum.Trim
        Select Case rDatum.Length
            Case 0      'einfach nur Enter heisst geh auf heutiges Datum
                rDatum = Date.Now.ToShortDateString
            Case 2      '09 als Eingabe heisst heute im Monat 09 Jahr
                rDatum &= Date.Now.ToShortDateString.Substring(2)
            Case 4          '0908 als Eingabe heisst heute, 09.08
                rDatum = rDatum.Substring(0, 2) & "." & rDatum.Substring(2, 2) & Date.Today.ToShortDateString.Substring(5)
            Case 6          '070822 = 07.08.2022
                rDatum = rDatum.Substring(0, 2) & "." & rDatum.Substring(2, 2) & ".20" & rDatum.Substring(4, 2)
            Case 8          '01021908 = 01.02.1908   24,  , 7.8..19, .2..19
                If rDatum.Substring(1, 1) = "." And rDatum.Substring(3, 1) = "." Then
                    rDatum = "0" & rDatum.Substring(0, 2) & "0" & rDatum.Substring(2)
                Else
                    rDatum = rDatum.Substring(0, 2) & "." & rDatum.Substring(2, 2) & "." & rDatum.Substring(4)
                End If
            Case 9
                If Mid(rDatum, 2, 1) = "." Then
                    rDatum = "0" & rDatum
                ElseIf Mid(rDatum, 3, 1) = "." Then
                    rDatum = rDatum.Substring(0, 3) & "0" & rDatum.Substring(3)
                End If
        End Select

        Try
            Dim neu As Date = rDatum.Substring(6, 4) & "," & rDatum.Substring(3, 2) & "," & rDatum.Substring(0, 2)
            AktIndex = neu.ToOADate
            EingabeES = rDatum
        Catch
            EingabeES = ""
            Prompt = "Ungültiges Datumsformat!"
            mld.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Typing a capital Y, e.g. with Shift, is not one of the KeyData cases in rtf_KeyDown, so the
    ''' deletion is started here from the key character. YGedrückt is not set on this path.
    ''' </summary>
    Private Sub rtf_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtf.KeyPress
        Select Case e.KeyChar
            Case "Y"
                LöscheEinzelnenTermin(Prompt)
        End Select
    End Sub

End Class
