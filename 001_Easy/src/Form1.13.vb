Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CmExtras_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CmExtras.ItemClicked
        CmExtras.Close()
        Select Case e.ClickedItem.Text
            Case "Einstellungsverwaltung"
                My.Forms.einstellungen.ShowDialog()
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
