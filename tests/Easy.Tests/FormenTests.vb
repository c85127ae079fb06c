Imports System.Reflection
Imports Easy

' J02 context help (Ctrl+Space in the tree shows the "## ..." section of kurzhilfe.txt in mld),
' J22 memos (Ctrl+Shift+M: memo form with the memos of FokusWort, kept in MemoDatei) and
' WortEingabe (Escape: Cancel with EingabeES ""), with the rules they rest on.
Public Class FormenTests
    Private Shared Function F() As Form1
        Return Global.Easy.My.MyProject.Forms.Form1
    End Function

    ' Ctrl+Space on the tree node of that text; gives the text mld showed.
    Private Shared Function Hilfe(knoten As String) As String
        ' t stays Nothing unless a mld form passes through the hook, so a help window that never
        ' opens shows up as a Nothing result and not as an exception.
        Dim t As String = Nothing
        ' Only the root level of the tree is searched, and the node text must match exactly; First
        ' throws if no root node has this text.
        F.tv.SelectedNode = F.tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = knoten)
        ' The hook is set before the key is sent, so it is already in place when the key handler
        ' brings up the form. It reads the text and returns False for every form, mld included.
        Ui.Vorher = Function(d As Form) As Boolean
                        If TypeOf d Is mld Then t = CType(d, mld).Txt.Text
                        Return False
                    End Function
        Taste(F.tv, Keys.Space Or Keys.Control)
        Return t
    End Function

    ' Runs a with MemoDatei holding the given memos and gives back its lines afterwards.
    Private Shared Function MitMemos(memos As String(), a As Action) As String()
        ' The old file is kept as raw bytes, so the Finally block puts back exactly what was
        ' there, encoding included. Nothing marks that there was no file at all.
        Dim alt = If(File.Exists(Module1.MemoDatei), File.ReadAllBytes(Module1.MemoDatei), Nothing)
        File.WriteAllLines(Module1.MemoDatei, memos)
        Try
            a()
            ' The lines are read inside Try, before Finally restores the old file, so the caller
            ' gets what the action left behind.
            Return File.ReadAllLines(Module1.MemoDatei)
        Finally
            ' This runs even when the action or an assertion throws, so a failing test never
            ' leaves a memo file that was not there before it ran.
            If alt Is Nothing Then File.Delete(Module1.MemoDatei) Else File.WriteAllBytes(Module1.MemoDatei, alt)
        End Try
    End Function

    <Fact>
    Public Sub J02_StrgLeertasteZeigtKurzhilfeDesKnotens()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' The node text "1 Kontakte" yields the "## Kontakte" section, so the leading
                   ' "1 " on the node is not part of the heading that is looked up.
                   Assert.Equal("## Kontakte" & vbCrLf & "Öffnet die Kontakte-Datenbank. F9 und F10 blättern, Strg+S speichert, Strg+F sucht." & vbCrLf, Hilfe("1 Kontakte"))
               End Sub)
    End Sub

    <Fact>
    Public Sub KurzhilfeAbschnittBisZurNaechstenUeberschrift()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' KurzHilfeString is a shared module field. It is swapped for a small known
                   ' text and put back in Finally, so later tests see the real help text again.
                   Dim alt = Module1.KurzHilfeString
                   ' Two headings begin with "Mails", so the expected results show that a section
                   ' ends at the next "## " line and that "Mails" does not pick up the longer
                   ' heading.
                   Module1.KurzHilfeString = "Kurzhilfe" & vbCrLf & "## Mails" & vbCrLf & "Post." & vbCrLf & "## Mails per Imap-Konten" & vbCrLf & "Server."
                   Try
                       ' The first section ends without the line break that comes before the next
                       ' heading.
                       Assert.Equal("## Mails" & vbCrLf & "Post.", Hilfe("Mails"))
                       ' The leading "J " of the node is dropped as well, and the last section
                       ' runs to the end of the text.
                       Assert.Equal("## Mails per Imap-Konten" & vbCrLf & "Server.", Hilfe("J Mails per Imap-Konten"))
                       ' A node with no matching heading gives this message, with the node text in
                       ' quotes.
                       Assert.Equal("Zu ""Internet"" gibt es keine Kurzhilfe.", Hilfe("Internet"))
                   Finally
                       Module1.KurzHilfeString = alt
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub J22_StrgUmschaltMZeigtMemosDesKnotensUndSpeichertNeues()
        ' gezeigt stays Nothing until the first memo form is seen. The hook uses this to act only
        ' once.
        Dim gezeigt As String() = Nothing
        Dim datei = MitMemos({"Programme aktualisieren", "Programme ordnen", "Zahnarzt anrufen"},
            Sub() Ui.Run(Sub()
                             Ui.Starte()
                             ' FokusWort comes from the selected node, here "Programme". The memo
                             ' form then lists only the memos that contain it, not "Zahnarzt
                             ' anrufen".
                             F.tv.SelectedNode = F.tv.Nodes(0)
                             Ui.Vorher = Function(d As Form) As Boolean
                                             ' VB's Or evaluates both sides. The check only keeps
                                             ' the hook from acting on other forms or on a second
                                             ' showing of the memo form.
                                             If Not TypeOf d Is memo Or gezeigt IsNot Nothing Then Return False
                                             Dim m = CType(d, memo)
                                             ' The list is copied before the new memo is entered,
                                             ' so it records what the form showed when it opened.
                                             gezeigt = m.Lst.Items.Cast(Of String).ToArray()
                                             m.Txt.Text = "Programme bereinigen"
                                             m.Txt.Focus()
                                             Taste(m, Keys.Enter)
                                             Return False
                                         End Function
                             Taste(F.tv, Keys.M Or Keys.Shift Or Keys.Control)
                             Assert.Equal("Programme", Module1.FokusWort)
                         End Sub))
        Assert.Equal({"Programme aktualisieren", "Programme ordnen"}, gezeigt)
        ' The saved file still holds the memo that was not shown, and all four memos are sorted
        ' alphabetically, so the new one falls between the two "Programme" memos.
        Assert.Equal({"Programme aktualisieren", "Programme bereinigen", "Programme ordnen", "Zahnarzt anrufen"}, datei)
    End Sub

    <Fact>
    Public Sub MemoUeber80ZeichenAbgelehntSortiertUndLoeschbar()
        ' 6 characters plus 74 make exactly 80, the longest memo that is accepted. The same text
        ' with "y" appended has 81.
        Dim achtzig = "Apfel " & New String("x"c, 74)
        Dim datei = MitMemos({"Brot kaufen"},
            Sub() Ui.Run(Sub()
                             Ui.Starte()
                             ' FokusWort is cleared so that no word left over from an earlier test
                             ' carries into the memo form.
                             Module1.FokusWort = ""
                             Dim m = Global.Easy.My.MyProject.Forms.memo
                             m.Show()
                             ' This gives the shown form time to load before keys are sent to it.
                             Ui.Warte(200)
                             Try
                                 ' The 81-character text goes first and must be refused with the
                                 ' message. The 80-character text after it must be stored.
                                 For Each t In {achtzig & "y", achtzig}
                                     m.Txt.Text = t
                                     m.Txt.Focus()
                                     Taste(m, Keys.Enter)
                                 Next
                                 Assert.Equal("Ein Memo darf nur maximal 80 Zeichen lang sein!", Ui.Gezeigt.Last())
                                 ' This preset answer stands ready for any question that the
                                 ' Delete key raises, so the memo is removed without a real
                                 ' dialog.
                                 Ui.Antwort = DialogResult.Yes
                                 m.Lst.Focus()
                                 m.Lst.SelectedItem = "Brot kaufen"
                                 Taste(m, Keys.Delete)
                             Finally
                                 m.Close()
                             End Try
                         End Sub))
        ' Only the 80-character memo is left: the 81-character one was never saved, and "Brot
        ' kaufen" was deleted.
        Assert.Equal({achtzig}, datei)
    End Sub

    <Fact>
    Public Sub WortEingabeEscapeBrichtOcrSpeichernAb()
        Ui.Run(Sub()
                   Ui.Starte()
                   ' The number of files in the OCR folder before the key press. It is compared at
                   ' the end to show that no file was written.
                   Dim vorher = Directory.GetFiles(Module1.PpOCR).Length
                   ' ScanErfolg is a shared module flag that makes Ctrl+S in the text box take the
                   ' OCR save path. It is reset in Finally whatever happens.
                   Module1.ScanErfolg = True
                   ' A word is ready to be typed. Escape must throw it away, since EingabeES is
                   ' expected to end up empty.
                   Ui.Eingabe = "escapetest"
                   Ui.Vorher = Function(d As Form) As Boolean
                                   ' Only the WortEingabe form is answered: Escape is sent to it
                                   ' and True is returned. Every other form passes through with
                                   ' False.
                                   If Not TypeOf d Is WortEingabe Then Return False
                                   Taste(d, Keys.Escape)
                                   Return True
                               End Function
                   Try
                       Taste(F.rtf, Keys.S Or Keys.Control)
                   Finally
                       Module1.ScanErfolg = False
                   End Try
                   ' The DialogResult is read from the default instance after the form has closed,
                   ' and it must be Cancel.
                   Assert.Equal(DialogResult.Cancel, Global.Easy.My.MyProject.Forms.WortEingabe.DialogResult)
                   Assert.Equal("", Module1.EingabeES)
                   Assert.Equal(vorher, Directory.GetFiles(Module1.PpOCR).Length)
               End Sub)
    End Sub
End Class
