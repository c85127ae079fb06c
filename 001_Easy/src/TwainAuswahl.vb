''' <summary>
''' Lets the user pick scan settings (colour mode, resolution, brightness, contrast), which are kept
''' as one underscore-separated line in the file TwainDatei. On load, the file is created with the
''' default if it is missing. LadeTwain then parses it and fills the four lists, preselecting the
''' stored values. Closing with OK turns the selected list texts back into numbers and writes them
''' to the file. Reset rewrites the default and reloads.
''' </summary>
Public Class TwainAuswahl
    Private Sub CmdAbbruch_Click(sender As Object, e As EventArgs) Handles CmdAbbruch.Click
        Me.Close() 'dialoqgresult cancel wird damit automatisch übernommen
    End Sub
    Private Sub CmdZurücksetzen_Click(sender As Object, e As EventArgs) Handles CmdZurücksetzen.Click
        My.Computer.FileSystem.WriteAllText(TwainDatei, DefaulTwain.ToString, False)
        LadeTwain()
        Me.LFarbe.Focus()
        Xk()
    End Sub

    ''' <summary>
    ''' Field order is resolution_brightness_contrast_colour, with colour 1-based: here 100 DPI,
    ''' brightness 300, contrast 0 and colour 2, which selects Graustufen.
    ''' </summary>
    Private DefaulTwain As String = "100_300_0_2"
    Private TwainString As String = ""
    Private Param As Array
	Private Sub LadeTwain()
		TwainString = My.Computer.FileSystem.ReadAllText(TwainDatei)
		Param = TwainString.Split("_"c)
		LFarbe.Items.Clear()
		LFarbe.Items.Add("Schwarzweiß")
		LFarbe.Items.Add("Graustufen")
		LFarbe.Items.Add("Farbe")
		LFarbe.SelectedIndex = CInt(Val(Param(3)) - 1)

		LAufl.Items.Clear()
		For A As Integer = 100 To 500 Step 100
			LAufl.Items.Add("Auflösung " & A.ToString & "  DPI")
			' Only stored values from 100 to 500 in steps of 100 get selected; for example, 300
			' gives index 300 \ 100 - 1 = 2.
			If Val(Param(0)) = A Then LAufl.SelectedIndex = A \ 100 - 1
		Next
		Dim ZS As Integer = -1
		LHell.Items.Clear()
		For A As Integer = -900 To 900 Step 100
			ZS += 1
			LHell.Items.Add("Helligkeit " & A.ToString & "   ")
			' ZS counts the added entries, so -900 is index 0 and 300 is index 12.
			If Val(Param(1)) = A Then LHell.SelectedIndex = ZS
		Next
		ZS = -1
		LKontrast.Items.Clear()
		For A As Integer = -900 To 900 Step 100
			ZS += 1
			LKontrast.Items.Add("Kontrast " & A.ToString & "   ")
			If Val(Param(2)) = A Then LKontrast.SelectedIndex = ZS
		Next

	End Sub

	Private Sub TwainAuswahl_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		If Me.DialogResult = DialogResult.OK Then
			' The offsets match the texts built in LadeTwain: "Auflösung " has 10 characters,
			' "Helligkeit " 11 and "Kontrast " 9. Trim removes the trailing space that follows a
			' three-character value such as 300.
			TwainString = LAufl.SelectedItem.ToString.Substring(10, 3) & "_"
			TwainString &= LHell.SelectedItem.ToString.Substring(11, 4).Trim & "_"
			TwainString &= LKontrast.SelectedItem.ToString.Substring(9, 4).Trim & "_"
			TwainString &= (LFarbe.SelectedIndex + 1).ToString
			My.Computer.FileSystem.WriteAllText(TwainDatei, TwainString, False)
		End If
	End Sub

	Private Sub TwainAuswahl_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
		Select Case e.KeyData
			Case Keys.Enter
				Me.DialogResult = DialogResult.OK
			Case Keys.Escape
				Me.DialogResult = DialogResult.Cancel
		End Select
	End Sub
	Private Sub TwainAuswahl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		If My.Computer.FileSystem.FileExists(TwainDatei) = False Then
			My.Computer.FileSystem.WriteAllText(TwainDatei, DefaulTwain.ToString, False)
		End If
		LadeTwain()
	End Sub

	Private Sub TwainAuswahl_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		LFarbe.Visible = True
		LAufl.Visible = True
		LHell.Visible = True
		LKontrast.Visible = True
		CmdOk.Visible = True
		CmdAbbruch.Visible = True
		CmdZurücksetzen.Visible = True
		Me.LFarbe.Focus()

	End Sub


End Class
