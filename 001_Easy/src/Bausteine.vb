''' <summary>
''' A dialog for managing text building blocks kept in one plain-text file, where each block starts
''' with a line "TBS:" plus its name, is followed by its body lines, and the file ends with a line
''' that is exactly "TBS:". Laden reads the file into Bau and fills LsvTbs with the names.
''' BerechneInsertBlock then pulls the selected block's body into the shared InsertBlock, which
''' insert, copy, edit, delete and rename all build on. Edits, deletions and renames rewrite the
''' whole file with LF line ends and call Laden again, so the list and Bau always mirror the file.
''' Escape, Enter or a menu choice ends the dialog, and the caller reads InsertBlock.
''' </summary>
Public Class Bausteine
  ''' <summary>
  ''' Written as the block file when none exists: one block named Musterbaustein with two body
  ''' lines, then the closing "TBS:" line that Laden needs.
  ''' </summary>
  Private Const DemoBaustein As String = "TBS:Musterbaustein" & vbCrLf & "Ich danke für die Nachricht" & vbCrLf & "und verbleibe mit freundlichen Grüßen." & vbCrLf & "TBS:" & vbCrLf
  Private Const TbsAbbruch As String = " Abbrechen   Escape"
  Private Const TbsBearb As String = "Bearbeite Textbaustein   Strg+B"
  Private Const CopierInZWA As String = "Kopiere Texbaustein für andere APPS   Strg+C"
  Private Const TbsEinfügen As String = " Textbaustein einfügen   Enter"
  Private Const TbsLösch As String = "Lösche Textbaustein   Entf."
  Private Const TbsNeu As String = "Neuen Textbaustein anlegen   Strg+N"
  Private Const TbsUmbenennenC As String = "Umbenennen   F2"
  ''' <summary>
  ''' Path of the block file; every read and write in this class goes through it.
  ''' </summary>
  Private bD As String = PpVerschiedenes & "Bausteine.txt"  'Bausteine als Textbausteine in einem Brief
  ''' <summary>
  ''' One file line per entry, filled by Laden up to index Lies; reading stops at 64000 lines.
  ''' </summary>
  Private Bau(64000) As String
  ''' <summary>
  ''' True only while an existing block is open in rtf; TbsSpeichern then removes the old copy
  ''' before writing the new one.
  ''' </summary>
  Private Bearbeiten As Boolean
  Private BlockAnfang As Integer = 0
  Private BlockEnde As Integer = 0
  Private GeänderterTBS As Boolean
  Private KopfZeile As String = ""
  ''' <summary>
  ''' Index of the last line Laden stored, normally the closing "TBS:" line.
  ''' </summary>
  Private Lies As Integer
  Private LsvAdrIndex As Integer = 0
  Private LsvTbsAdrIndex As Integer = 0

  Private Sub Bausteine_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    ' Writing the demo content means Laden always finds a file with a valid end line on the first
    ' start.
    If Not System.IO.File.Exists(bD) Then System.IO.File.WriteAllText(bD, DemoBaustein)
    Laden()
    CmLst.Items.Clear()
    If CmLst.Items.Count = 0 Then
      ' When the dialog was opened from the start view there is no target to insert into, so the
      ' insert entry is left out; the flag is reset below for the next opening.
      If Not TBSAufrufAusStart Then CmLst.Items.Add(TbsEinfügen)
      CmLst.Items.Add(CopierInZWA)
      CmLst.Items.Add(TbsBearb)
      CmLst.Items.Add(TbsLösch)
      CmLst.Items.Add(TbsNeu)
      CmLst.Items.Add(TbsUmbenennenC)
      CmLst.Items.Add(TbsAbbruch)
    End If
    TBSAufrufAusStart = False
    'Der Anfang der RTB muss als Kontextmenu definiert sein, um im Lesen-Modus auch die Menu-Taste nutzen zu können
    If CmRtf.Items.Count = 0 Then
      CmRtf.Items.Add("Druckersteuerbefehle zeigen   Alt+Plus")
      CmRtf.Items.Add("Speichern   Strg+S")
      CmRtf.Items.Add(TbsAbbruch)
    End If
    ' The field-name list starts empty and is filled only by ZeigDSB.
    lsv.Items.Clear()
    Text = "Bausteine  Easys " & ProgId.ToString
    'Ein Kontextmenu in der sich nicht Bearbeiten lässt.
    If cmBlock.Items.Count = 0 Then
      cmBlock.Items.Add("C Kopieren")
      cmBlock.Items.Add("Drucken   Strg+P")
      cmBlock.Items.Add("Y Löschen   Entf.")
    End If
  End Sub 'Bausteine_Load

  Private Sub Bausteine_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
    LsvTbs.Visible = True
    LsvTbs.Focus()
    If NTBSAnlegen Then
      NTBSAnlegen = False
      NeuAnlage()
    End If
  End Sub 'Bausteine_Shown

  Private Sub BerechneInsertBlock()
    InsertBlock = ""
    InsertBlockLänge = 0
    Dim OK As Boolean
    ' The loop runs up to and including Lies, so the closing "TBS:" line also ends the last block
    ' in the file. The header test comes after the append, so the header line itself never enters
    ' InsertBlock. Collecting stops at the next header, so only the first block with a matching
    ' name is used.
    For i = 0 To Lies
      If OK Then
        If Bau(i).ToString.StartsWith("TBS:") Then Exit For
        InsertBlock &= Bau(i) & Chr(10)
      End If
      If "TBS:" & LsvTbs.Items(LsvTbsAdrIndex).Text = Bau(i).ToString Then
        KopfZeile = Bau(i).ToString & Chr(10)
        OK = True
      End If
    Next i
    ' InsertBlockLänge is reset to 0 above, so this is the body length minus one. Bodies "Ich
    ' danke" and "und" give "Ich danke\nund\n", length 14, so the result is 13.
    InsertBlockLänge = InsertBlock.Length - InsertBlockLänge - 1
  End Sub 'BerechneInsertBlock

  Private Sub BlockanfangMarkieren()
    BlockAnfang = rtf.SelectionStart
    If BASoundI = 1 Then Form1.Snd("blockanfang.wav")
  End Sub 'BlockanfangMarkieren

  Private Sub BlockEndeMarkieren()
    BlockEnde = rtf.SelectionStart
    ' The two marks may be set in either order; swapping makes the selection run forward. Start 20
    ' and end 5 select 15 characters from 5.
    If BlockAnfang > BlockEnde Then
      Dim i As Integer = BlockAnfang
      BlockAnfang = BlockEnde
      BlockEnde = i
    End If
    'Block Markieren und in das Kontextmenü cmBlock übertragen
    rtf.SelectionStart = BlockAnfang
    rtf.SelectionLength = BlockEnde - BlockAnfang
    BlockInhalt = rtf.SelectedText
    If BlockInhalt = "" Then
      Prompt = "Kein Block markiert." & vbCrLf & "Der Blockanfang und das Blockende sind identisch!"
      mld.ShowDialog()
      Exit Sub
    End If
    If BESoundI = 1 Then Form1.Snd("Blockende.wav")
    cmBlock.Show()
  End Sub 'BlockEndeMarkieren

  Private Sub cmBlock_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles cmBlock.ItemClicked
    cmBlock.Close()
    Select Case e.ClickedItem.ToString
      Case "C Kopieren"
        Clipboard.SetText(BlockInhalt)
        rtf.SelectionLength = 0
      Case "Drucken   Strg+P"
        DruckES = BlockInhalt.ToString
        ' DruckES is prepared before Form1.Druck runs, so the print uses only the marked block.
        TauscheEasysDruckbefehle()
        Form1.Druck()
      Case "Y Löschen   Entf."
        Dim si As Integer
        si = rtf.SelectionStart
        ' The selection still begins at BlockAnfang, so removing BlockInhalt.Length characters
        ' from there deletes exactly the marked text.
        rtf.Text = Me.rtf.Text.Remove(si, BlockInhalt.Length)
        rtf.SelectionStart = si
    End Select
  End Sub 'cmBlock_ItemClicked

  Private Sub cmBlock_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmBlock.KeyDown
    Select Case e.KeyData
      Case Keys.Control Or Keys.P
        cmBlock.Close()
        e.SuppressKeyPress = True
        DruckES = BlockInhalt.ToString
        TauscheEasysDruckbefehle()
        Form1.Druck()
    End Select
  End Sub 'cmBlock_KeyDown

  Private Sub CmRtf_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles CmRtf.ItemClicked
    CmRtf.Close()
    Select Case e.ClickedItem.ToString
      Case "Druckersteuerbefehle zeigen   Alt+Plus"
        ZeigDSB()
      Case "Speichern   Strg+S"
        TbsSpeichern()
      Case TbsAbbruch
        If GeänderterTBS Then
          sna.DialogResult = DialogResult.None
          sna.ShowDialog()
          ' As with Escape, cancel keeps the editor open with the edits. Any other answer than OK
          ' falls through to Laden, which drops them.
          If sna.DialogResult = DialogResult.Cancel Then Exit Sub
          If sna.DialogResult = DialogResult.OK Then '1. Datei speichern und ausführen, 2. Datei neu laden und aufführen
            TbsSpeichern()
            Exit Sub
          End If
        End If
        Laden()
    End Select
  End Sub 'CmRtf_ItemClicked

  Private Sub CmLst_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles CmLst.ItemClicked
    CmLst.Close()
    Select Case e.ClickedItem.ToString
      Case TbsEinfügen
        BerechneInsertBlock()
        ' Setting DialogResult closes the modal dialog, and the caller takes the text from
        ' InsertBlock.
        DialogResult = DialogResult.OK
      Case CopierInZWA
        KopiereInZwischenablage()
      Case TbsBearb
        TbsBearbeiten()
      Case TbsLösch
        LöscheEintrag()
      Case TbsNeu
        NeuAnlage()
      Case TbsUmbenennenC
        TbsUmbenennen()
      Case TbsAbbruch
        ' Clearing InsertBlock first means the caller gets no text after a cancel.
        InsertBlock = ""
        Close()
    End Select
  End Sub 'CmLst_ItemClicked

  Private Sub KopiereInZwischenablage()
    BerechneInsertBlock()
    Clipboard.SetText(InsertBlock)
    ' The dialog closes at once after copying, and InsertBlock is cleared so nothing gets inserted
    ' as well.
    Xk()
    InsertBlock = ""
    Close()
  End Sub 'KopiereInZwischenablage

  Private Sub Laden()
    Bearbeiten = False
    rtf.Visible = False
    LsvTbs.Clear()
    ' Bau is cleared each time, so lines from an earlier, longer file cannot stay behind Lies.
    ReDim Bau(64000)
    Lies = 0
    Try
      Using objReader As New System.IO.StreamReader(bD)
        Do
          Bau(Lies) = objReader.ReadLine()
          ' The bare "TBS:" line marks the end of the file. If it is missing, ReadLine returns
          ' Nothing at the end, the ToString call below throws, and the Catch shows the message
          ' about the last line.
          If Bau(Lies) = "TBS:" Then Exit Do
          ' The "TBS:" prefix is four characters, so removing them leaves the name shown in the
          ' list.
          If Bau(Lies).ToString.StartsWith("TBS:") Then LsvTbs.Items.Add(Bau(Lies).Remove(0, 4))
          Lies += 1
          If Lies = 64000 Then Exit Do
        Loop
        objReader.Close()
      End Using
      LsvTbs.Visible = True
      LsvTbs.Focus()
    Catch
      Prompt = "Das Laden der Datei ""Bausteine.txt""" & IstNichtMöglich & vbCrLf & "Ist der Dateiaufbau richtig?" & vbCrLf & "Die letzte Zeile muss immer lauten: TBS:" & vbCrLf & "Bitte lade die TBS-Datei in den Editor und prüfe dies nach!"
      mld.ShowDialog()
    End Try
  End Sub 'Laden

  Private Sub LöscheEintrag()
    ' The block named "Grußformel" can never be deleted from here.
    If LsvTbs.Items(LsvTbsAdrIndex).Text = "Grußformel" Then
      Prompt = "Der TBS ""Grußformel"" darf und kann nicht gelöscht werden!"
      mld.ShowDialog()
    Else
      Prompt = LsvTbs.Items(LsvTbsAdrIndex).Text & " löschen?"
      JaNein.DialogResult = DialogResult.None
      JaNein.ShowDialog()
      If JaNein.DialogResult = DialogResult.Yes Then
        BerechneInsertBlock()
        ' The header is put back before the body so the whole block can be matched as one string
        ' in the file.
        InsertBlock = "TBS:" & LsvTbs.Items(LsvTbsAdrIndex).Text & vbCrLf & InsertBlock
        InsertBlock = Replace(InsertBlock, vbCrLf, Chr(10))
        Dim Zelle As String = My.Computer.FileSystem.ReadAllText(bD)
        ' The file text is turned to LF to match InsertBlock; every matching occurrence is removed
        ' and the file is written back with LF line ends.
        Zelle = Replace(Zelle, vbCrLf, Chr(10))
        Zelle = Replace(Zelle, InsertBlock, "")
        My.Computer.FileSystem.WriteAllText(bD, Zelle, False)
        Laden()
        If LsvTbsAdrIndex + 1 = LsvTbs.Items.Count Then LsvTbsAdrIndex -= 1
        If LsvTbsAdrIndex = LsvTbs.Items.Count Then LsvTbsAdrIndex = 0
        If LsvTbs.Items.Count > 0 Then LsvTbs.Items(0).Focused = True
        ' After reloading, focus and the stored index both go to the first entry, whatever the
        ' index adjustments above computed.
        LsvTbsAdrIndex = 0
        Xk()
      End If
    End If
  End Sub 'LöscheEintrag

  Private Sub LsvTbs_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LsvTbs.KeyDown
    Select Case e.KeyData
      ' The menu key and Shift+F10 open the same menu as a right click, so the list can be used
      ' from the keyboard alone.
      Case Keys.Apps, Keys.Shift Or Keys.F10
        e.SuppressKeyPress = True
        CmLst.Show()
        CmLst.Focus()
      Case Keys.Control Or Keys.B
        e.SuppressKeyPress = True
        TbsBearbeiten()
      Case Keys.Control Or Keys.C
        e.SuppressKeyPress = True
        KopiereInZwischenablage()
      Case Keys.Delete
        e.SuppressKeyPress = True
        LöscheEintrag()
      Case Keys.Enter
        e.SuppressKeyPress = True
        BerechneInsertBlock()
        DialogResult = DialogResult.OK
      Case Keys.Control Or Keys.N
        NeuAnlage()
      Case Keys.F2
        TbsUmbenennen()
      Case Keys.Escape
        InsertBlock = ""
        Close()
    End Select
  End Sub 'LsvTbs_KeyDown

  Private Sub lsv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lsv.KeyDown
    Select Case e.KeyData
      Case Keys.Space, Keys.Enter, Keys.Tab
        Dim WortE As String
        Dim WortL As Integer = 0
        Dim SIterNeu As Integer = rtf.SelectionStart
        WortE = ""
        If lsv.Items.Count > 0 Then
          WortE = lsv.Items(LsvAdrIndex).Text
          ' Each entry reads "<name> = Feldname", so the text before the first space is the field
          ' name. "Anrede = Feldname" inserts "*Anrede*". If the list is empty, nothing is
          ' inserted.
          WortE = "*" & WortE.Remove(WortE.IndexOf(" ")) & "*"
        End If
        lsv.Visible = False
        rtf.Text = rtf.Text.Insert(rtf.SelectionStart, WortE)
        rtf.Visible = True
        ' SIterNeu is taken before the insert, because assigning rtf.Text moves the caret; adding
        ' the inserted length puts the caret right after the field name.
        rtf.SelectionStart = SIterNeu + WortE.Length
        rtf.Focus()
        Xk()
      Case Keys.Escape
        lsv.Visible = False
        rtf.Visible = True
        rtf.Focus()
    End Select
  End Sub 'lsv_KeyDown

  Private Sub lsv_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lsv.SelectedIndexChanged
    Dim A As ListView
    A = sender
    If A.SelectedIndices.Count > 0 Then
      LsvAdrIndex = A.SelectedIndices(0)
      A.Focus()
    End If
  End Sub 'lsv_SelectedIndexChanged

  Private Sub NeuAnlage()
    IgnorEnter = True
    EingabeES = "  Name für den TBS: "
    WortEingabe.ShowDialog()
    EingabeES = EingabeES.Trim
    If EingabeES.Length > 0 Then
      For i = 0 To LsvTbs.Items.Count - 1
        Dim t As String = LsvTbs.Items(i).Text
        ' Names are compared without regard to case, so "Gruß" and "gruß" count as the same name.
        If EingabeES.ToLower = t.ToLower Then
          Prompt = "Dieser TBS Name ist bereits vergeben!"
          mld.ShowDialog()
          Exit Sub
        End If
      Next i
      ' Bearbeiten is False after Laden, so TbsSpeichern adds this header and the new text without
      ' removing anything.
      KopfZeile = "TBS:" & EingabeES & Chr(10)
      rtf.Text = ""
      NeuUndBearbeiten()
    End If
  End Sub 'NeuAnlage

  Private Sub NeuUndBearbeiten()
    LsvTbs.Visible = False
    rtf.Visible = True
    rtf.SelectionStart = 0
    rtf.Focus()
  End Sub 'NeuUndBearbeiten

  Private Sub rtf_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles rtf.GotFocus
    Xk()
  End Sub 'rtf_GotFocus

  Private Sub rtf_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles rtf.KeyDown
    Select Case e.KeyData
      Case Keys.Alt Or Keys.Oemplus, Keys.Alt Or Keys.OemCloseBrackets
        e.SuppressKeyPress = True
        ZeigDSB()
      Case Keys.Control Or Keys.F11  'Befehl ins Testprotokoll aufnehmen
        e.SuppressKeyPress = True
        Form1.AufnahmeStart()
      Case Keys.Control Or Keys.F12  'Aufnahme Beenden
        e.SuppressKeyPress = True
        Form1.AufnahmeEnde()
      Case Keys.Shift Or Keys.F10, Keys.Apps
        CmRtf.Show()
        CmRtf.Focus()
      Case Keys.Control Or Keys.Space
        e.SuppressKeyPress = True
        Prompt = "## Textbausteine bearbeiten"
        mld.ShowDialog()
        If mld.DialogResult <> DialogResult.None Then
          mld.Close()
        End If
      Case Keys.Control Or Keys.Y
        ' LöschDieZeile leaves the new text in Prompt and a position in O; the caret goes to O +
        ' 1.
        LöschDieZeile(rtf.Text, rtf.SelectionStart)
        rtf.Text = Prompt
        rtf.SelectionStart = O + 1
      Case Keys.Control Or Keys.OemBackslash
        Dim SI As Integer
        SI = rtf.SelectionStart
        ' The text in FokusZeileEs is inserted at the caret, and the caret stays in front of it.
        rtf.Text = rtf.Text.Insert(SI, FokusZeileEs)
        rtf.SelectionStart = SI
        Xk()
      Case Keys.Control Or Keys.F1
        BlockanfangMarkieren()
      Case Keys.Control Or Keys.P
        DruckES = rtf.Text
        TauscheEasysDruckbefehle()
        Form1.Druck()
      Case Keys.Control Or Keys.S
        TbsSpeichern()
      Case Keys.Control Or Keys.F2
        BlockEndeMarkieren()
      ' Alt+F4 and Escape act like the cancel menu entry: answering Cancel keeps editing, OK
      ' saves, and any other answer reloads and drops the edits.
      Case Keys.Alt Or Keys.F4, Keys.Escape
        If GeänderterTBS Then
          sna.DialogResult = DialogResult.None
          sna.ShowDialog()
          If sna.DialogResult = DialogResult.Cancel Then Exit Sub
          If sna.DialogResult = DialogResult.OK Then '1. Datei speichern und ausführen, 2. Datei neu laden und aufführen
            TbsSpeichern()
            Exit Sub
          End If
        End If
        Laden()
    End Select
  End Sub 'rtf_KeyDown

  Private Sub rtf_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtf.SelectionChanged
    ' The column is counted from 1 inside the current line; the sound plays when it reaches
    ' RandTonI * 5. For example, a value of 14 sounds at column 70.
    If rtf.SelectionStart - rtf.GetFirstCharIndexOfCurrentLine + 1 = RandTonI * 5 Then Form1.Snd("randton.wav")
  End Sub 'rtf_SelectionChanged

  Private Sub rtf_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtf.TextChanged
    ' Any change, including setting rtf.Text from code, marks the block as changed.
    GeänderterTBS = True
  End Sub 'rtf_TextChanged

  Private Sub TbsBearbeiten()
    Bearbeiten = True
    BerechneInsertBlock()
    rtf.Text = InsertBlock
    ' Reset after the text is assigned, because that assignment has already set the flag through
    ' rtf_TextChanged.
    GeänderterTBS = False
    NeuUndBearbeiten()
  End Sub 'TbsBearbeiten

  Private Sub TbsSpeichern()
    ' The text must end with LF so that the next header in the file starts on a line of its own.
    If Not rtf.Text.EndsWith(Chr(10)) Then rtf.Text &= Chr(10)
    ' The file text is turned to LF, as in LöscheEintrag, so that the Replace below can match.
    Dim Zelle As String = Replace(My.Computer.FileSystem.ReadAllText(bD), vbCrLf, Chr(10))
    ' KopfZeile and InsertBlock still hold the header and body that BerechneInsertBlock read when
    ' editing began, so this removes the old copy of the block.
    If Bearbeiten Then Zelle = Zelle.Replace(KopfZeile & InsertBlock, "")
    ' The saved block is put at the start of the file, which keeps the closing "TBS:" line last.
    ' An edited block therefore moves to the top of the list.
    Zelle = KopfZeile & rtf.Text & Zelle
    My.Computer.FileSystem.WriteAllText(bD, Zelle, False)
    Laden()
    Xk()
  End Sub 'TbsSpeichern

  Private Sub TbsUmbenennen()
    IgnorEnter = True
    ' The input field starts with the current name so that it can be edited in place.
    EingabeES = "  Name für den TBS: " & LsvTbs.Items(LsvTbsAdrIndex).Text
    ' The old header together with its LF, to be found in the file.
    InsertBlock = "TBS:" & LsvTbs.Items(LsvTbsAdrIndex).Text & Chr(10)
    WortEingabe.ShowDialog()
    EingabeES = EingabeES.Trim
    If EingabeES.Length > 0 Then
      KopfZeile = "TBS:" & EingabeES & Chr(10)
      Dim Zelle As String = Replace(My.Computer.FileSystem.ReadAllText(bD), vbCrLf, Chr(10))
      ' The file text is turned to LF like the header. The old header includes its LF, so only a
      ' whole header line matches and not a longer name that starts with the same text. Every
      ' matching occurrence is replaced.
      Zelle = Replace(Zelle, InsertBlock, KopfZeile)
      My.Computer.FileSystem.WriteAllText(bD, Zelle, False)
      Laden()
      Xk()
    End If
  End Sub 'TbsUmbenennen

  Private Sub LsvTbs_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LsvTbs.SelectedIndexChanged
    Dim A As ListView
    A = sender
    If A.SelectedIndices.Count > 0 Then
      LsvTbsAdrIndex = A.SelectedIndices(0)
      A.Focus()
    End If
  End Sub 'LsvTbs_SelectedIndexChanged

  Private Sub Bausteine_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
    Select Case e.KeyData
      Case Keys.Control Or Keys.Shift Or Keys.T
        e.SuppressKeyPress = True
        ' Ctrl+Shift+T calls TöneAnAus from anywhere in the dialog.
        TöneAnAus()
    End Select
  End Sub

  Private Sub ZeigDSB()
    lsv.Items.Clear()
    ' The first character is dropped and the rest is split at ChrW(7). The last two parts are
    ' skipped, and so are empty ones. "Anrede", ChrW(7), "Name", ChrW(7), ChrW(7) splits into four
    ' parts, and both names are listed.
    Dim Zeilen As Array = FeldNamenFürSerienBrief.ToString.Substring(1).Split(ChrW(7))
    For zähler = 0 To Zeilen.Length - 3
      If Zeilen(zähler).ToString <> "" Then lsv.Items.Add(Zeilen(zähler).ToString & " = Feldname")
    Next
    ' The editor is hidden while the list is shown; Space, Enter, Tab or Escape in lsv_KeyDown
    ' brings it back.
    rtf.Visible = False
    lsv.Visible = True
    lsv.Focus()
  End Sub

End Class
