' Partial form code that keeps the working state of a record-based data form and handles its
' record, mail, print, block and background-save actions. Each record is held as one string in Db,
' indexed by R: per field the Feld text, vbBack and the FeldErw text, then Chr(7); after the last
' field come the current time, Chr(7) and Dsn(R). Fields with index from Abfeld up to bis - 1 are
' edited as lines of RDS, and the methods below copy those lines back into Feld. Several actions
' first call Sicherheit, then stop if BackgroundWorker1 is busy or sna's dialog was cancelled.
' Block marking needs the start method to run before the matching end method. Saving runs
' Speichern on BackgroundWorker1, and the completion handler reloads and redisplays.
Imports System.Net
Imports System.Threading

Partial Public Class db
    Inherits System.Windows.Forms.Form

    Dim Abfeld As Integer = 0
    Dim AbstandH As String = ""
    Dim AbstandV As Integer = 0
    Dim AktVerz As String = ""
    Dim AlleBefehle As String = ""
    ''' <summary>
    ''' These field-index fields start at -1, which is outside every array index, unlike the 0 used
    ''' by most other counters.
    ''' </summary>
    Dim AnredeFeld As Integer = -1
    Dim BehalteLstIndex As Integer = 0
    Dim BehaltMax As Integer = -1
    Dim BehaltR As New ArrayList
    Dim Besuch As Integer = 0
    Dim BgBearbeitetI As Integer = 0
    Dim BgCounterI As Integer = 0
    Dim BgFehlerI As Integer = 0
    Dim BgFrequenz = 200 'ms
    Dim BgTeilI As Integer = 0
    Dim BgTotalI As Integer = 0
    Dim BgZählerI As Integer = 0
    Dim bis As Integer = 0
    Dim BisDsn As Integer = -1
    Dim Bisher As String = ""
    Dim BisI As Integer = 0
    Dim BlockAnfang As Integer = 0
    Dim BlockEnde As Integer = 0
    Dim BrlBlock As Integer = 0
    Dim BrlLänge As Integer = 0
    Dim bs As Integer = 0
    Dim bSTotal As Single = 1
    Dim cI As Integer = 0
    Dim client As New WebClient
    Dim cOFeld As Integer = -1
    Dim Datum6 As String = ""
    Dim Datum10 As String = ""
    Dim Datum11 As String = ""
    Dim Datum20 As String = ""
    ''' <summary>
    ''' Upper bound 256000 gives 256001 slots, indexed by R, and each slot holds one record string
    ''' as built by AlleFeldersammeln.
    ''' </summary>
    Dim Db(256000) As String
    Dim DbAutoCheck As Integer = 0
    Dim DbDatumZeit As String = ""
    Dim DbNameStatistik As String = ""
    Dim DefBSI As Integer = 23
    Dim DsBeimVerlassen As String = ""
    Dim DsBeimVerlassen0 As String = ""
    Dim Dsn As New List(Of Integer)
    Dim EDKVariable As String = ""
    Dim Erfolg As Integer = 0
    Dim EtikettenHöhe As Integer = 0
    Dim EtikettenString As String = ""
    Dim eVarMax As Integer = 12
    ''' <summary>
    ''' The bounds are taken from eVarMax when the form is created, so both arrays have 13 slots;
    ''' changing eVarMax later does not resize them.
    ''' </summary>
    Dim EVar(eVarMax) As String
    Dim EVarName(eVarMax) As String
    Dim EinzuFügen As String = ""
    Dim EinZeichen As String = ""
    Dim Ergebnis As String = ""
    Dim ExDb(256000) As String
    Dim ExpInDbNamefürStop As String = ""
    ''' <summary>
    ''' Parallel to Feld by field index; each entry is written after the vbBack separator of its
    ''' field in the record string.
    ''' </summary>
    Dim FeldErw(10000) As String
    Dim fHilfeBlock As String = ""
    Dim FMenge As Single = 0
    Dim GeburtstagsFeld As Integer = -1
    Dim GedenkFeld As Integer = -1
    Dim GMgnrDs As Integer = -1
    Dim HochZeitsFeld As Integer = -1
    Dim IfCount As Integer = 0
    Dim ImFeldLänge As Integer = 0
    Dim ImFeldStart As Integer = 0
    Dim ImpAusDbNamefürStop As String = ""
    Dim iPLauf As Long = 0
    Dim KillFeldIndex As Integer = -1
    Dim KontaktDbFürCloud As String = Ppp & "Kontaktdfu.html"
    Dim LadeAuswahlDateiFürStop As String = ""
    Dim LadeUndZeigeDateiFürStop As String = ""
    Dim LöschAnfang As Integer = 0
    Dim LöschEnde As Integer = 0
    Dim LddNameFürStop As String = ""
    Dim LaDMax As Integer = 0
    Dim LdDMax As Integer = 0
    Dim Linie As Integer = 0
    Dim Liste As Integer = 1
    Dim LogDatei As String = ""
    Dim LstSpaltenstatus(30) As Integer
    Dim LstBlockA As Integer = 0
    Dim LsvAdrIndex As Integer = 0
    Dim LsvTabellenIndex As Integer = 0
    Dim Marsch As Integer = 0
    Dim MailFeldI As Integer = -1
    Dim MarkeEins As Integer = 0
    Dim MDSchleifenStartPz As Integer = 0
    Dim MerkDirAktuellenFeldIndex As Integer = 0
    Dim MerkDirBildschirmIndex As Integer = 0
    Dim MerkDirFeldHilfe As String = ""
    Dim MGNRFeld As Integer = -1
    Dim MGNRI As Integer = 0
    Dim Möglich(2) As String
    Dim nEFelder As Integer = 0
    Dim NeuerFeldIndex As Integer = -1
    Dim OffsetRPro As Integer = 0
    Dim OriginalDsOhneDatumundDSN As String = ""
    Dim OrtsFeld As Integer = -1
    Dim P(32000) As String
    Dim pDatei As String = ""
    Dim PLaufAktiv As Boolean = False
    Dim pz As Integer = 0
    Dim pzTotal As Integer = 0
    ''' <summary>
    ''' Current record index, used for both Db and Dsn.
    ''' </summary>
    Dim R As Long = 0
    Dim Rechenkette As String = ""
    Dim REasysN As Integer = 0
    Dim RfN As Integer = 0
    Dim RPro0 As String = ""
    Dim RvN As Integer = 0
    Dim RfNRechts As Integer = 0
    Dim Rtb As New RichTextBox
    Dim RtffE0 As String = ""
    Dim RvNRechts As Integer = 0
    Dim Schleife As Integer = 0
    Dim SchleifeBis As Integer = 0
    Dim SchlussMld As String = ""
    Dim SerienMailStringfürDM As String = ""
    Dim Spalte As Integer = 0
    Dim SpeicherArtI As Integer = 0
    Dim StraßeFeld As Integer = -1
    Dim SuchergebnisAusDatei As String = ""
    Dim SuchWort As String = ""
    Dim TabellefürDruckUndSpeicherung As String = ""
    Dim TabellenKopf As String = ""
    Dim TeileLaden As Integer = 0
    Dim Tmp As String = ""
    Dim TrefferFeld As Integer = 0
    Dim TrefferFeldOffset As Integer = 0
    Dim TrennLinie As String = ""
    Dim Total As Long = 0
    Dim uV(500) As String
    Dim UvI As Integer = 0
    Dim uVName(500) As String
    Dim UvNameI As Integer = 0
    Dim vonDsn As Integer = -1
    Dim VFKette As String = ""
    Dim VglString As String = ""
    Dim VornameFeld As Integer = -1
    Dim VCount As Integer = -1
    Dim Verlauf As New ArrayList
    Dim WertA As Double = 0
    Dim WertB As Double = 0
    Dim WertC As Double = 0
    Dim YString As String = ""
    Dim ZeitAcht As String = ""
    Dim ZeitFünf As String = ""
    Dim ZerstörtesDBElement As String = ""
    Dim Zuweisen As String = ""
    Dim Zunamefeld As Integer = -1

    ''' <summary>
    ''' Both flags must be set before the worker starts, because ReportProgress and CancelAsync
    ''' throw on a BackgroundWorker that does not allow them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        BGMail.WorkerReportsProgress = True
        BGMail.WorkerSupportsCancellation = True
    End Sub

    Sub a()
        Sicherheit()
        If BackgroundWorker1.IsBusy Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        bs = 1
        LadeVonPlatte = True
        ZeigDs(1, bs)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Adds up column SnR over the table rows from LstBlockA to LsvTabellenIndex by building a
    ''' chain such as "1.200 + 0 + 35" and passing it to Rechne. Double spaces mark column borders.
    ''' Three spaces leave a leading space that Trim removes. Four spaces give an empty column in
    ''' between and shift the later indices.
    ''' </summary>
    Private Sub AddiereSpalte(ByVal SnR As Integer)
        Dim Anweisung As String
        Rechenkette = ""
        For i = LstBlockA To LsvTabellenIndex
            Tmp = LsvTab.Items(i).Text.Replace("  ", Chr(7))
            jZ = Tmp.ToString.Split(Chr(7))
            jZ(SnR) = jZ(SnR).Trim
            If jZ(SnR).ToString.Contains(" ") = True Then
                Prompt = $"Der Wert: {jZ(SnR).ToString} in Zeile {i}{vbNewLine}kann nicht addiert werden!"
                mld.ShowDialog()
                Exit Sub
            End If
            ' A lone "." counts as 0; the other dots are removed below, so "1.200" is added as
            ' 1200.
            If jZ(SnR).ToString = "." Then jZ(SnR) = "0"
            Rechenkette &= jZ(SnR).ToString & " + "
        Next
        ' Cuts off the trailing " + " left by the last row.
        Rechenkette = Rechenkette.Substring(0, Rechenkette.Length - 3)
        Anweisung = Rechenkette
        Rechenkette = Rechenkette.ToString.Replace(".", "") 'Es dürfen keine Punkte darin vorkommen!
        ' The check is made on the chain without spaces, and its result is read from ZahlenJa.
        SindEsZahlen(Rechenkette.ToString.Replace(" ", ""))
        If ZahlenJa = False Then
            Prompt = $"In mindestens einem Feld standen keine Zahlen!{vbNewLine}Anweisung: {Anweisung.ToString}"
            mld.ShowDialog()
        Else Rechne(Rechenkette)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Shows a message box on every call, then returns the active control if it is a TextBox and
    ''' Nothing otherwise.
    ''' </summary>
    Function AktuelleTextbox() As TextBox
        Try
            MsgBox("Funktion aktuelle Textblox. noch nötig?")
            If TypeOf ActiveControl Is TextBox Then
                Return ActiveControl
            End If
        Catch
            MessageBox.Show(ErrorToString(), "Information")
        End Try
        Return Nothing  'dieses Return funktioniert und schließt die Function fehlerfrei ab!
    End Function
    Private Sub AlleFeldersammeln()
        If DSLöschen Then Exit Sub
        ' A one-shot skip flag, reset here so that only the next call is skipped.
        If IgnorSubAlleFelderSammeln = True Then
            IgnorSubAlleFelderSammeln = False
            Exit Sub
        End If
        ' While the worker is busy, the BsFelder from the last split is used instead of reading
        ' RDS.
        If BackgroundWorker1.IsBusy = False Then BsFelder = RDS.Text.Split(vbLf)
        Dim i As Integer = 0
        Dim BsFe As Integer = 0
        Module1.DsBlock = ""
        Try
            Db(R) = ""
            For i = 0 To FMenge - 1
                If i < Abfeld Or i > bis - 1 Then
                    Db(R) &= Feld(i).ToString & vbBack & FeldErw(i).ToString & Chr(7)
                    Module1.DsBlock &= Feld(i).ToString & vbLf
                Else
                    Feld(i) = ""
                    ' The first 20 characters of each RDS line are dropped. A shorter line throws
                    ' and lands in the Catch, with Db(R) only partly built.
                    Feld(i) = BsFelder(BsFe).ToString.Remove(0, 20)
                    Db(R) &= BsFelder(BsFe).ToString.Remove(0, 20) & vbBack & FeldErw(i).ToString & Chr(7)
                    Module1.DsBlock &= BsFelder(BsFe).ToString.Remove(0, 20) & vbLf
                    BsFe += 1
                End If
            Next
            Db(R) &= Now.ToString & Chr(7) & Dsn(R).ToString
        Catch
            Dim m As String = ErrorToString() & ":" & FeldErw(i).Length & ":" & i.ToString & vbNewLine & "Bitte melde mir diesen Fehler!"
            ' Invoke shows the message on the form's thread.
            Invoke(Sub() MessageBox.Show(m, "Information"))
        End Try
    End Sub
    Private Sub AlsMailVersenden()
        Sicherheit()
        If BackgroundWorker1.IsBusy = True Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        AlleFeldersammeln()
        DruckES = Module1.DsBlock
        ' Keeps only the part of dBName after the last backslash. With no backslash, LastIndexOf
        ' gives -1, Remove(0, 0) removes nothing and the whole name stays.
        BetreffAusDM = "DS aus der DB " + dBName.Remove(0, dBName.LastIndexOf("\") + 1)
        MailAdresseAusDS = "@"
        MailenAusFE = True
        Me.Close()
        Gießkanne(MailAdresseAusDS)
    End Sub
    ''' <summary>
    ''' Prompt is cleared first so that any text SerienBriefZusammenstellen leaves in it stops the
    ''' print; Prompt is then cleared again.
    ''' </summary>
    Private Sub AusdruckenDB()
        Prompt = ""
        SerienBriefZusammenstellen()
        If Prompt <> "" Then
            Prompt = ""
        Else
            Form1.Druck()
        End If
    End Sub
    ''' <summary>
    ''' Shows the first record number from 1 to GrößteDsn that GibtsDieDsn reports as present. If
    ''' there is none, nothing is shown.
    ''' </summary>
    Private Sub ÄDokument()
        Sicherheit()
        If BackgroundWorker1.IsBusy Or sna.DialogResult = DialogResult.Cancel Then Exit Sub
        For i = 1 To GrößteDsn
            GibtsDieDsn(i)
            If DsnVorhanden = True Then
                LadeVonPlatte = True 'Durchreichen an laden!
                bs = 1
                ZeigDs(R, bs)
                Exit Sub
            End If
        Next
    End Sub
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Speichern()
    End Sub
    ''' <summary>
    ''' Reloads, then looks up the record number kept in DsBeimVerlassen. Val gives 0 for
    ''' non-numeric text, and a number that is not found falls back to record 1.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        LblMoment.Visible = False
        Laden()
        xWarn()
        GibtsDieDsn(Val(DsBeimVerlassen))
        If DsnVorhanden = False Then R = 1 'Wird in GibtsDsn gesetzt
        ' F8Gedrückt forces the first record and field index 0, and is reset after the display so
        ' that it applies only once.
        If F8Gedrückt = True Then
            bs = 1
            MerkDirAktuellenFeldIndex = 0
            R = 1
        End If
        KeineFelderSammeln = False
        Refresh()
        ZeigDs(R, bs)
        F8Gedrückt = False
    End Sub
    Private Sub BehaltRFürTabelle()
        BehaltR.Add(R.ToString)
        If DateiMarkierungI = 1 Then Form1.Snd("DateiMarkierung.wav")
    End Sub
    ''' <summary>
    ''' Adding Abfeld turns the RDS line number into a field index, matching the field mapping used
    ''' in AlleFeldersammeln.
    ''' </summary>
    Private Sub BlockAnfangInDB()
        MarkeEins = Linie + Abfeld
        ImFeldStart = RDS.SelectionStart
        If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
    End Sub
    Private Sub BlockAnfanginRPro()
        BlockAnfang = RPro.SelectionStart
        If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
    End Sub
    Private Sub BlockEndeInRPro()
        BlockEnde = RPro.SelectionStart
        ' Swaps the bounds so that the selection length is not negative. Example: start 50 and end
        ' 20 select from 20 with length 30.
        If BlockAnfang > BlockEnde Then
            Dim ii = BlockAnfang 'Werteaustausch, wenn Block von t nach oben markiert wird.
            BlockAnfang = BlockEnde
            BlockEnde = ii
        End If
        RPro.SelectionStart = BlockAnfang
        RPro.SelectionLength = BlockEnde - BlockAnfang
        BlockInhalt = RPro.SelectedText
        If BESoundI = 1 Then Form1.Snd("Blockende.wav")
        CmBlockRPro.Show()
    End Sub
    Private Sub BlockAnfanginTabelle()
        LstBlockA = LsvTabellenIndex
        If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
    End Sub
    Private Sub BlockEndeInTabelle()
        ' Comparing an Integer with Nothing tests for 0, so a start at row 0 becomes row 1 and an
        ' end at row 0 is reported as unmarked.
        If LstBlockA = Nothing Then LstBlockA = 1

        If LsvTabellenIndex = Nothing Then
            Prompt = "Das Blockende wurde nicht mit der Leertaste markiert!"
            mld.ShowDialog()
            Exit Sub
        End If
        BlockInhalt = ""
        For i = LstBlockA To LsvTabellenIndex  'Nun werden die Zeilen kopiert:
            BlockInhalt &= LsvTab.Items(i).Text & vbNewLine
        Next
        If BESoundI = 1 Then Form1.Snd("Blockende.wav")
        CmBlockLsv.Show()
        Exit Sub
    End Sub
    ''' <summary>
    ''' If start and end lie in the same field, the marked characters are removed straight from RDS;
    ''' otherwise the field range goes to ZeigDs through AlleFeldinhalteLöschen and
    ''' LöschAnfang/LöschEnde. Either way the record is marked as changed.
    ''' </summary>
    Private Sub BlockImDSLöschen()
        If MarkeEins = BisI Then
            RDS.Text = RDS.Text.Remove(ImFeldStart, ImFeldLänge)
            RDS.SelectionStart = ImFeldStart
            RDS.SelectionLength = 0
        Else
            AlleFeldinhalteLöschen = True
            LöschAnfang = MarkeEins
            LöschEnde = BisI
            LadeVonPlatte = False
            ZeigDs(R, 1)
        End If
        Geändert = True
    End Sub
    Private Sub BrailleBalken(bLinie As Integer)
        Besuch += 1
        bLinie = bLinie \ BrlBlock
        If bLinie >= 41 Then Exit Sub
        Rtb.Text = Balken.Substring(bLinie)
        Rtb.Refresh()  'Die Brailleliste soll von alleine update-en:-)

        Exit Sub
    End Sub
    ''' <summary>
    ''' Copies the RDS lines into Feld for the fields from Abfeld to bis - 1, the same way
    ''' AlleFeldersammeln does, but without building Db(R). Its loop runs through FMenge itself.
    ''' </summary>
    Private Sub BsInsArray()
        BsFelder = RDS.Text.Split(vbLf)
        Dim BsFe = 0
        For i = 0 To FMenge
            If i < Abfeld Or i > bis - 1 Then Continue For
            Feld(i) = BsFelder(BsFe).ToString.Remove(0, 20)
            BsFe += 1
        Next
        Return
    End Sub
End Class
