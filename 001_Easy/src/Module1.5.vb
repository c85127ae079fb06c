' Loads plain-text lists into shared module arrays and their max-index counters: entries from
' nwo.txt, quick-insert phrases, per-file text marks and filter rules. Each list loader resizes
' its arrays first, reads lines until an empty line or the file end, and sets its counter to the
' last filled index, so callers iterate from 0 to that counter. Problems are reported by setting
' Prompt and then showing mld.
Imports System.IO
Imports System.Net.Mail
Imports Ionic.Zip
Imports OpenPop.Mime

Partial Module Module1

    Public Sub LadeNWOrdner()
        ReDim NWO(32)
        Dim NWOZaehler As Integer = 0

        If File.Exists(PpVerschiedenes + "nwo.txt") Then
            Using leser As New StreamReader(PpVerschiedenes + "nwo.txt")
                Do
                    ' Checking before the store keeps at most 33 entries, indices 0 to 32.
                    If NWOZaehler > UBound(NWO) Then Exit Do
                    NWO(NWOZaehler) = leser.ReadLine()
                    ' ReadLine yields Nothing at the file end, which VB compares equal to "", so
                    ' an empty line and the file end both stop the list.
                    If NWO(NWOZaehler) = "" Then Exit Do
                    NWOZaehler += 1
                Loop
                leser.Close()
            End Using
            ' Three lines read leave the counter at 3, so NWOMax becomes 2; without the file NWO
            ' is still emptied but NWOMax keeps its old value.
            NWOMax = NWOZaehler - 1
        End If
    End Sub

    'Quickis sind par Sätze, die man per Strg + Nummer direkt einfügen lassen kann. Diese Sub-Routine liest die Datei ein.
    Public Sub LadeQuickis()
Start:  ReDim Q(1024)
        Dim qz As Integer = 0
        Try
            Using leser As New StreamReader(QSD)
                Do
                    Q(qz) = leser.ReadLine()
                    If Q(qz) = "" Then Exit Do
                    ' Only lines containing a space advance the index; any other line is
                    ' overwritten by the next read and so dropped.
                    If Q(qz).ToString.Contains(" ") Then
                        qz += 1
                    End If

                    If qz > UBound(Q) Then Exit Do
                Loop
                leser.Close()
            End Using
            QMax = qz - 1
        Catch
            ' A file that exists but fails to read keeps the entries read so far; a missing file
            ' is created with one default entry and the read starts over.
            If File.Exists(QSD) Then
                QMax = qz - 1
                Prompt = "Die Quickis-Datei konnte nicht gelesen werden: " + QSD
                mld.ShowDialog()
                Exit Sub
            End If
            My.Computer.FileSystem.WriteAllText(QSD, "ElrabexHomepage https://www.elrabex.de", False)
            GoTo Start
        End Try
    End Sub

    ''' <summary>
    ''' Splitting on tab yields ten fields: the name slot followed by nine "0" marks, the layout a
    ''' mark-file line has after its name.
    ''' </summary>
    Public Const NeunNullMarkenc As String = vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0"
    Public Sub LadeTextMarkenZurDatei(WelcheDatei As String)
        WelcheDatei = WelcheDatei.ToLower
        Dim Z As String = NeunNullMarkenc
        Tm = Z.ToString.Split(vbTab)

        If File.Exists(tMarkenDatei) Then
            Using leser As New StreamReader(tMarkenDatei)
                Do
                    Z = leser.ReadLine()
                    If Z = vbNullString Then Exit Do
                    ' The loop does not stop at a match, so the last line for this file wins; with
                    ' no match Tm keeps the zero defaults.
                    If Z.ToString.StartsWith(WelcheDatei + vbTab) Then
                        Tm = Z.ToString.Split(vbTab)
                    End If
                Loop
            End Using
        Else
            ' A new mark file starts with this file's line of nine zeros.
            File.WriteAllText(tMarkenDatei, WelcheDatei + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" + vbTab + "0" & vbNewLine)
        End If
    End Sub

    Public Sub LadeRegeln()
        ReDim RAktion(100)
        ReDim Regel(100)
        ReDim RFeld(100)
        ReDim RFilterWort(100)
        ReDim rName(100)
        ReDim ROrdner(100)
        ' Without a rule file there is no rule.
        RegelMax = -1

        'Wenn die Regeldatei existiert, dann lese Sie ein
        If File.Exists(RegelDatei) Then
            Dim Z As Integer = 0
            Using Leser As New StreamReader(RegelDatei)
                Dim r As Array
                Do
                    Regel(Z) = Leser.ReadLine
                    If Regel(Z) = vbNullString Then Exit Do
                    ' By this point the 101st line is already stored in Regel(100), the last slot.
                    If Z > 99 Then
                        Prompt = "Easys kann nur maximal 100 Regeln verarbeiten." + vbNewLine + "Die weiteren Regeln werden daher ignoriert!"
                        mld.ShowDialog()
                        Exit Do
                    End If
                    ' Each line needs at least five tab-separated fields, in the order name,
                    ' field, filter word, action, folder.
                    r = Regel(Z).Split(vbTab)
                    rName(Z) = r(0).ToString
                    RFeld(Z) = r(1).ToString
                    RFilterWort(Z) = r(2).ToString
                    RAktion(Z) = r(3).ToString
                    ROrdner(Z) = r(4).ToString
                    'Wir schauen gleich, ob die Ordner existieren, in welchen die Regel etwas heranschaffen soll
                    If My.Computer.FileSystem.DirectoryExists(PpM + ROrdner(Z)) = False Then
                        If AlleRegelnZeigen = False Then
                            Prompt = "Problem in der Regel: " + rName(Z).ToString + vbNewLine + "Ein Ordner " + ROrdner(Z).ToString + " existiert nicht!" + vbNewLine + "Diese Regel wird daher ignoriert!"
                            mld.ShowDialog()
                            ' Z is not advanced, so the next line overwrites this slot; with
                            ' AlleRegelnZeigen set the rule is kept despite the missing folder.
                            Continue Do
                        End If
                    End If
                    Z += 1
                Loop
                Leser.Close()
            End Using
            RegelMax = Z - 1
        End If
    End Sub
End Module
