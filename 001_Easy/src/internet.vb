' A browser form that opens iSeite in the Web control on load and routes context-menu clicks and
' browser keys to navigation, page saving, the quickstart dialogs and closing. EingabeES carries
' text into and out of WortEingabe and QDialog, and IgnorEnter is set before those dialogs open.
' IstOkay, which is reset whenever the form is shown, decides whether Escape asks before closing.
' Saving goes through texte.SichernUnter, which supplies TxtName.
Imports System.IO
Public Class internet
    ''' <summary>
    ''' cm_ItemClicked matches items by their displayed text, so each constant serves as both the
    ''' label and the Case key. The two literal item strings in Load and in the Select must stay
    ''' identical.
    ''' </summary>
    Private Const CmÖffnen As String = "Öffne Internetseite   Strg+O"
    Private Const CmSpeichern As String = "Speicher Webseite   Strg+S"
    Private Const CmNächstBesuchte As String = "Nächste besuchte Seite aufrufen  Alt+Pfeilrechts"
    Private Const CmZielSpeichern As String = "Ziel speichern untern"
    Private Const CmZuletztBesuchteSeite As String = "Zuletzt besuchte Seite aufrufen  Alt+Pfeillinks"
    Private Const hText As String = "Ktx-Taste TAB/Umschalt+Tab=Links Enter=FolgeLink " & vbCrLf & "F)ormularfeld H=Überschrift L)iste T)abelle Strg+P=Drucken"

    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        cm.Close()
        Select Case e.ClickedItem.ToString
            Case "Eigenschaftendialog   Alt+Enter"
                IgnorEnter = True
                Web.ShowPropertiesDialog()
            Case CmÖffnen
                IgnorEnter = True
                EingabeES = "Öffne Internetseite "
                WortEingabe.ShowDialog()
                ' An empty or blank entry falls back to the start page iSeite.
                If EingabeES.Trim = "" Then
                    EingabeES = iSeite
                End If
                Web.Navigate(EingabeES)
            Case "Quickstartverknüpfung erstellen   Strg+Umschalt+Q"
                IgnorEnter = True
                ' When Url is Nothing, iSeite is used as the page address instead.
                EingabeES = If(Web.Url?.ToString, iSeite)
                QDialog.ShowDialog()
            Case CmSpeichern
                SichereWebSeite()
            Case CmNächstBesuchte
                If Web.GoForward Then
                End If
            Case CmZuletztBesuchteSeite
                If Web.GoBack Then
                End If
        End Select

    End Sub

    Private Sub internet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SprechblasenI = 1 Then
            LblHilfe.Text = hText
            LblHilfe.Visible = True
        End If

        ' Clearing first keeps the menu from duplicating its items each time Load runs.
        cm.Items.Clear()
        cm.Items.Add("Eigenschaftendialog   Alt+Enter")
        cm.Items.Add(CmÖffnen)
        cm.Items.Add("Quickstartverknüpfung erstellen   Strg+Umschalt+Q")
        cm.Items.Add(CmSpeichern)
        cm.Items.Add(CmNächstBesuchte)
        cm.Items.Add(CmZuletztBesuchteSeite)
        With Web
            .Navigate(iSeite)
            .Visible = True
            .Show()

        End With
        Text = "Browser  Easys " & ProgId.ToString

        Me.Focus()
    End Sub

    Private Sub internet_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.Shift Or Keys.T
                ' This stops the key from also reaching the focused control.
                e.SuppressKeyPress = True
                TöneAnAus()

        End Select

    End Sub

    Private Sub internet_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        IstOkay = False
    End Sub

    ''' <summary>
    ''' The name comes from texte.SichernUnter and is lower-cased. It gets ".html" unless it already
    ''' ends in .htm or .html, and it is prefixed with PpI when it has no backslash. For example,
    ''' "Seite" becomes PpI &amp; "seite.html".
    ''' </summary>
    Private Sub SichereWebSeite()
        AktPfad = PpI
        texte.SichernUnter()
        TxtName = TxtName.ToLower
        If Not TxtName.EndsWith(".htm") And
        Not TxtName.EndsWith(".html") Then TxtName &= ".html"
        If Not TxtName.Contains("\") Then TxtName = PpI & TxtName
        Prompt = TxtName
        TauscheOrdnerKurzangaben()
        ' 6 is the Yes result of MsgBox, so a file that does not exist yet is written without
        ' asking.
        Dim Antwort As Integer = 6
        If File.Exists(TxtName) Then Antwort = MsgBox(TxtName & " Datei existiert schon!Überschreiben?", MsgBoxStyle.YesNo, "Abfrage")

        If Antwort = 6 Then
            ' False makes WriteAllText replace an existing file instead of appending to it.
            My.Computer.FileSystem.WriteAllText(TxtName,
              Web.DocumentText.ToString, False)
            Xk()
        End If

    End Sub

    Private Sub Web_FileDownload(sender As Object, e As EventArgs) Handles Web.FileDownload

    End Sub

    ''' <summary>
    ''' Keys are read here, on the browser control, because it holds the focus while a page is
    ''' shown.
    ''' </summary>
    Private Sub Web_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Web.PreviewKeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.F11
                Form1.AufnahmeStart()
            Case Keys.Alt Or Keys.Enter
                Close()
            Case Keys.Control Or Keys.Q
                ' Disposing the default instance first makes ShowDialog open a freshly created
                ' quickies form.
                quickies.Dispose()
                quickies.ShowDialog()
            Case Keys.Control Or Keys.Shift Or Keys.Q
                IgnorEnter = True
                ' Mono's WebBrowser has no engine and no Url (Nothing ended the program): the page it was sent to.
                EingabeES = If(Web.Url?.ToString, iSeite)
                QDialog.ShowDialog()
            Case Keys.Control Or Keys.S
                SichereWebSeite()
            Case Keys.Escape
                Dim Antwort As Integer = 6
                ' Coming from the editor, Antwort stays 6, so the form closes without asking.
                If KommeVomEditor Then
                    Xk()
                Else

                    ' Once a question has been answered with No, IstOkay is True, and the next
                    ' Escape only clears it. So with No each time, Escape alternates between
                    ' asking and doing nothing.
                    If IstOkay Then
                        IstOkay = False
                        Exit Sub

                    End If
                    xWarn()
                    Antwort = MsgBox("Sitzung beenden?", MsgBoxStyle.YesNo, "Abfrage")
                End If
                If Antwort = 6 Then Close()
                IstOkay = True
        End Select

    End Sub
End Class
