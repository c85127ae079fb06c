Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CmExtras_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmExtras.ItemClicked
        CmExtras.Close()
        Select Case e.ClickedItem.Text
            Case "Einstellungsverwaltung"
                ' A new window each time: Mono does not repaint the tree that the shown-again window
                ' builds anew, so it stayed collapsed with nothing selected on screen.
                My.Forms.einstellungen.ShowDialog() : My.Forms.einstellungen.Dispose()
            Case Mailkonten
                My.Forms.KontenEinstellung.ShowDialog()
            Case CloudC
                OnlinePasswort()
            Case PauC
                PauI = True
                RunterladenDerRskUndAb2017Txt()
                TimerUpdate.Enabled = True
            Case ExImportFUndA
                FUndAImportnachES = True
                DirektOrdner = ""
                Explorer = True
                JokerES = "*.*"
                My.Forms.DateiEinfügen.Show()
            Case BearbeiteBackupDateiC
                ÖffneDatei(BackupDateiFürCloud)
            Case Üe
                LaufwerkeBereitUndIhreGröße()
                Prompt = "Easys Version " & Application.ProductVersion & "  Programm-ID " & ProgId.ToString & vbCrLf & LwString
                mld.ShowDialog()
            Case DosC
                Try
                    Process.Start("cmd.exe")
                Catch
                    Prompt = ErrorToString() : mld.ShowDialog()
                End Try
            Case Aktivierung, AktivierungAnfordern, AktivierungLöschen
                Prompt = e.ClickedItem.Text & ":" & vbCrLf & "Programm-ID " & ProgId.ToString & "  Computer " & My.Computer.Name & DemoVersion
                mld.ShowDialog()
        End Select
        tv.Focus()
    End Sub

End Class
