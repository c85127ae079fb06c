Imports System.Threading

' Test helper: runs the program's forms on one UI thread (My.Forms default instances are per thread)
' and answers every modal dialog (mld, JaNein, WortEingabe, MessageBox) the moment it shows.
Public Module Ui
    Private UiThread As Thread
    Private Bote As Control
    Private Hängt As Boolean
    Private WithEvents Antworter As Windows.Forms.Timer
    ''' <summary>Result given to the modal dialogs; Eingabe is what WortEingabe returns (Nothing: its preset).</summary>
    Public Antwort As DialogResult = DialogResult.OK
    Public Eingabe As String = Nothing
    ''' <summary>Every Prompt a modal dialog showed, in order.</summary>
    Public Gezeigt As New List(Of String)
    ''' <summary>Called with each modal dialog before it is answered (reset after each Run); True: it answered the dialog itself.</summary>
    Public Vorher As Func(Of Form, Boolean)

    Public Sub Run(a As Action)
        If UiThread Is Nothing Then
            Dim bereit As New ManualResetEvent(False)
            UiThread = New Thread(Sub()
                                      Bote = New Control()
                                      Bote.CreateControl()
                                      Antworter = New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                      bereit.Set()
                                      Application.Run()
                                  End Sub)
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.IsBackground = True
            UiThread.Start()
            bereit.WaitOne()
        End If
        Dim fehler As Exception = Nothing
        ' A test that hangs the UI thread fails after three minutes, and so do all after it.
        If Hängt Then Throw New TimeoutException("Ein früherer Test hängt den UI-Thread.")
        Dim fertig = Bote.BeginInvoke(Sub()
                                          Try
                                              a()
                                          Catch ex As Exception
                                              fehler = ex
                                          End Try
                                      End Sub)
        Hängt = Not fertig.AsyncWaitHandle.WaitOne(180000)
        If Hängt Then Throw New TimeoutException("Der Test hängt.")
        Antwort = DialogResult.OK : Eingabe = Nothing : Vorher = Nothing
        If fehler IsNot Nothing Then Throw New Exception(fehler.ToString(), fehler)
    End Sub

    ''' <summary>Starts the program's main window once, as the program does, and waits for Shown.</summary>
    Public Sub Starte()
        If Global.Easy.My.MyProject.Forms.Form1.Visible Then Exit Sub
        Global.Easy.My.MyProject.Forms.Form1.Show()
        Warte(1500)
    End Sub

    ''' <summary>A key pressed on a control: its OnKeyDown raises KeyDown for the form's own handlers.</summary>
    Public Sub Taste(c As Control, k As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
    End Sub

    Public Sub Warte(ms As Integer)
        Dim ende = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Private Sub Antworter_Tick(sender As Object, e As EventArgs) Handles Antworter.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible Then
                Gezeigt.Add(Easy.Module1.Prompt)
                If Vorher IsNot Nothing AndAlso Vorher(f) Then Continue For
                If TypeOf f Is Easy.WortEingabe Then
                    Easy.Module1.EingabeES = If(Antwort <> DialogResult.OK, "", If(Eingabe, CType(f, Easy.WortEingabe).Txt.Text))
                End If
                f.DialogResult = Antwort
            End If
        Next
    End Sub
End Module
