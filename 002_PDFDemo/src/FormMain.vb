Imports System
Imports System.Text
Imports System.Windows.Forms
Imports MailBee.Pdf

Public Partial Class FormMain
	Inherits Form

	''' <summary>
	''' Shared by InitializeMailBee, which creates it, and buttonConvert_Click, which uses it for
	''' every conversion after the first successful construction.
	''' </summary>
	Private conv As HtmlToPdf = Nothing


	''' <summary>
	''' Windows Forms and its file dialogs need a single-threaded apartment.
	''' </summary>
	<STAThread()> _
	Public Shared Sub Main()
		Application.Run(New FormMain())
	End Sub


	Public Sub New()
		InitializeComponent()
	End Sub


	Private Sub buttonSelectFromFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSelectFromFile.Click
		' Only an OK result copies the chosen path, so a cancelled dialog leaves the text box as
		' it was; setting Text raises TextChanged, which recomputes the Convert button state.
		If openFileDialogHtml.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			textBoxHtmlFilePath.Text = openFileDialogHtml.FileName
		End If
	End Sub


	Private Sub buttonSelectToFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSelectToFile.Click
		' Same pattern as the input dialog: the output path changes only on OK.
		If saveFileDialogPdf.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			textBoxPdfFilePath.Text = saveFileDialogPdf.FileName
		End If
	End Sub


	Private Function InitializeMailBee() As Boolean
		' The converter is built once, on the first conversion, so the licence key is read only
		' then and later edits are ignored. If construction fails, conv stays Nothing and the next
		' click tries again.
		If conv Is Nothing Then
			Try
				' An empty box leaves the global licence key unchanged.
				If (textBoxLicenseKey.Text.Length > 0) Then
					MailBee.Global.LicenseKey = textBoxLicenseKey.Text
				End If

				' The licence key is assigned above before the converter is constructed, so a key
				' typed in the box is in place when HtmlToPdf is created.
				conv = New HtmlToPdf()
			Catch ex As MailBee.MailBeeException
				MessageBox.Show(ex.Message, "Error")
				Return False
			End Try
		End If
		Return True
	End Function

	Private Sub buttonConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonConvert.Click

		' The error has already been shown.
		If Not InitializeMailBee() Then
			Return
		End If

		Try
			' Sources are tested in this order and the first checked one is used;
			' EnableConvertButton only enables the button when one of them is checked with
			' non-empty input.
			If radioButtonFromFile.Checked Then
				conv.ConvertFile(textBoxHtmlFilePath.Text, textBoxPdfFilePath.Text)
			ElseIf radioButtonFromUrl.Checked Then
				' New Uri throws UriFormatException on malformed text, which the second Catch
				' turns into a message box instead of a crash.
				conv.Convert(New Uri(textBoxHtmlUrl.Text), textBoxPdfFilePath.Text)
			ElseIf radioButtonFromHtmlSource.Checked Then
				conv.Convert(textBoxHtmlSource.Text, textBoxPdfFilePath.Text)
			End If
			' Reached only when the chosen conversion call returned without throwing.
			MessageBox.Show("Conversion completed")
		Catch ex As MailBee.MailBeeException
			MessageBox.Show(ex.Message, "Error")
		Catch ex As UriFormatException
			MessageBox.Show(ex.Message, "Error")
		End Try
	End Sub


	''' <summary>
	''' CheckedChanged fires on both the option being cleared and the one being selected, and each
	''' handler simply recomputes the button state.
	''' </summary>
	Private Sub radioButtonFromFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioButtonFromFile.CheckedChanged
		EnableConvertButton()
	End Sub


	Private Sub radioButtonFromUrl_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioButtonFromUrl.CheckedChanged
		EnableConvertButton()
	End Sub


	Private Sub radioButtonFromHtmlSource_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioButtonFromHtmlSource.CheckedChanged
		EnableConvertButton()
	End Sub


	Private Sub textBoxHtmlFilePath_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxHtmlFilePath.TextChanged
		EnableConvertButton()
	End Sub


	Private Sub textBoxHtmlUrl_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxHtmlUrl.TextChanged
		EnableConvertButton()
	End Sub


	Private Sub textBoxHtmlSource_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxHtmlSource.TextChanged
		EnableConvertButton()
	End Sub


	Private Sub textBoxPdfFilePath_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxPdfFilePath.TextChanged
		EnableConvertButton()
	End Sub


	Private Sub EnableConvertButton()
		buttonConvert.Enabled = ( _
			(radioButtonFromFile.Checked AndAlso textBoxHtmlFilePath.Text.Length > 0) OrElse _
			(radioButtonFromUrl.Checked AndAlso textBoxHtmlUrl.Text.Length > 7) OrElse _
			(radioButtonFromHtmlSource.Checked AndAlso textBoxHtmlSource.Text.Length > 0) _
			) AndAlso textBoxPdfFilePath.Text.Length > 0
	End Sub

End Class
