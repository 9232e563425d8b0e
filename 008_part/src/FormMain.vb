Imports MailBee
Imports MailBee.Mime
Imports MailBee.SmtpMail
Imports MailBee.Pop3Mail
Imports MailBee.ImapMail
Imports MailBee.Security

Public Class FormMain

	Private mailer As Smtp = Nothing
	Private pop As Pop3 = Nothing
	Private imp As Imap = Nothing

	'/// <summary>
	'/// Required class constructor.
	'/// </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	'/// <summary>
	'/// The main entry point for the application.
	'/// </summary>
	<STAThread> _
	Public Shared Sub Main()
		Application.Run(New FormMain())
	End Sub

	Private Sub checkBoxTLSOverSmtp_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxTLSOverSmtp.CheckedChanged
		' Checked means STARTTLS on the plain SMTP port 25. Unchecked means TLS from the first
		' byte on port 465, which matches the designer default.
		If checkBoxTLSOverSmtp.Checked Then
			textBoxSmtpPort.Text = "25"
		Else
			textBoxSmtpPort.Text = "465"
		End If
	End Sub


	Private Sub SetIncomingMailPorts()
		' STARTTLS uses the plain ports (110 POP3, 143 IMAP). Otherwise TLS starts on connect on
		' 995 or 993. The designer starts with POP3 and unchecked, which gives 995.
		If checkBoxTLSOverPop3Imap.Checked Then
			If radioButtonPop3.Checked Then
				textBoxIncomingMailPort.Text = "110"
			Else
				textBoxIncomingMailPort.Text = "143"
			End If
		Else
			If radioButtonPop3.Checked Then
				textBoxIncomingMailPort.Text = "995"
			Else
				textBoxIncomingMailPort.Text = "993"
			End If
		End If
	End Sub

	Private Sub checkBoxTLSOverPop3Imap_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxTLSOverPop3Imap.CheckedChanged
		SetIncomingMailPorts()
	End Sub

	Private Sub radioButtonPop3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioButtonPop3.CheckedChanged
		SetIncomingMailPorts()
	End Sub

	''' <summary>
	''' This handler is wired to both Click and CheckedChanged. Running it twice only repeats the
	''' same assignments.
	''' </summary>
	Private Sub checkBoxUseSmtpAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxUseSmtpAuth.Click, checkBoxUseSmtpAuth.CheckedChanged
		textBoxSmtpUserName.Enabled = checkBoxUseSmtpAuth.Checked
		textBoxSmtpPassword.Enabled = checkBoxUseSmtpAuth.Checked
	End Sub

	Private Sub smtp_TlsStarted(ByVal sender As Object, ByVal e As TlsStartedEventArgs)
		' Index 0 is the only server that buttonSend_Click adds.
		Dim mailer As Smtp = CType(sender, Smtp)
		DisplayServerCertInfo(mailer.SmtpServers(0).SslCertificates)
	End Sub


	Private Async Sub buttonSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSend.Click
		' A new Smtp is created per send, so the TlsStarted handler is never attached twice to the
		' same object.
		mailer = New Smtp()
		If checkBoxUsePowerup.Checked Then
			AddHandler mailer.TlsStarted, AddressOf smtp_TlsStarted
		End If

		Try
			' Set your license key.
			MailBee.Global.LicenseKey = textBoxLicenseKey.Text

			' Specify an SMTP server that accepts, and knows how to properly handle and redirect,
			' messages sent from your IP address. 
			Dim server As New SmtpServer()
			server.Name = textBoxSmtpServer.Text.Trim()
			' The port text must be an integer. The Catch below handles only MailBeeException.
			server.Port = Convert.ToInt32(textBoxSmtpPort.Text)

			If checkBoxTLSOverSmtp.Checked Then
				server.SslMode = SslStartupMode.UseStartTls
			Else
				server.SslMode = SslStartupMode.OnConnect
			End If

			If checkBoxUseSmtpAuth.Checked Then
				' If the SMTP server requires authentication, you can use the properties below.
				server.AccountName = textBoxSmtpUserName.Text.Trim()
				server.Password = textBoxSmtpPassword.Text.Trim()
				server.AuthMethods = AuthenticationMethods.SaslCramMd5 Or AuthenticationMethods.SaslLogin Or AuthenticationMethods.SaslPlain
			End If

			mailer.SmtpServers.Add(server)

			With mailer
				' Compose the "From" e-mail header. 
				.Message.From.Email = textBoxSmtpFrom.Text.Trim()	' Set this to a valid email address.

				' Compose the "To" list. 
				.Message.To.AsString = textBoxSmtpTo.Text.Trim()

				' You can add CC and BCC recipients is much the same way.

				' Compose the subject and the body. 
				.Message.Subject = textBoxSmtpSubject.Text.Trim()
				' A trailing line feed is appended to the typed body.
				.Message.BodyPlainText = textBoxSmtpBody.Text + vbLf
			End With

			' Send the message.
			Await mailer.SendAsync()

			MessageBox.Show("Send process has been completed.")
		Catch ex As MailBeeException
			MessageBox.Show(ex.Message, "Error")
		End Try
	End Sub


	Private Sub DisplayServerCertInfo(ByVal certs As ClientServerCertificates)
		Try
			MailBee.Global.LicenseKey = textBoxLicenseKey.Text
			MessageBox.Show("Server certificate issued to """ & certs.Server.IssuedTo & """ by """ & certs.Server.IssuedBy & """ and expires at " & certs.Server.ValidToDate.ToString() & ".")

			' Verify server certificate.
			Dim flags As CertificateValidationFlags = certs.Server.Validate()
			' None means the validation reported no problem.
			If flags = CertificateValidationFlags.None Then
				MessageBox.Show("Server certificate is valid.")
			Else
				Dim errors As String = String.Empty

				Dim i As Integer = 1
				' Each pass tests one bit and clears it once reported, so the loop stops after the
				' highest set bit. For flags = 6: i = 1 adds nothing, i = 2 adds a name and leaves
				' 4, i = 4 adds a second name and leaves 0.
				While CInt(flags) > 0
					Dim flag As CertificateValidationFlags = CType(CInt(flags) And i, CertificateValidationFlags)
					If flag <> CertificateValidationFlags.None Then
						If errors.Length > 0 Then
							errors += ", "
						End If

						errors += flag.ToString()
						flags = CType(CInt(flags) And Not i, CertificateValidationFlags)
					End If

					i <<= 1
				End While

				MessageBox.Show("Server certificate is invalid because: " & errors & ".")
			End If
		Catch ex As MailBeeException
			MessageBox.Show(ex.Message, "Error")
		End Try
	End Sub

	Private Async Function DownloadLastEmailViaPop3Async() As Task
		pop = New Pop3()

		Try
			' Set your license key.
			MailBee.Global.LicenseKey = textBoxLicenseKey.Text

			' Initialize the POP3 object.
			If checkBoxTLSOverPop3Imap.Checked Then
				pop.SslMode = SslStartupMode.UseStartTls
			Else
				pop.SslMode = SslStartupMode.OnConnect
			End If

			' Connecting to the POP3 server and logging in.
			Await pop.ConnectAsync(textBoxIncomingMailServer.Text.Trim(), Convert.ToInt32(textBoxIncomingMailPort.Text))

			' This runs after connecting and before login, so the details are shown before
			' credentials are sent.
			If checkBoxUsePowerup.Checked Then
				DisplayServerCertInfo(pop.SslCertificates)
			End If

			Await pop.LoginAsync(textBoxIncomingMailUserName.Text.Trim(), textBoxIncomingMailPassword.Text.Trim())

			' Message numbers start at 1, so the count is the number of the newest message. A
			' count of zero skips the download.
			If pop.InboxMessageCount > 0 Then
				' Downloading and parsing the most recent message.
				Dim msg As MailMessage = Await pop.DownloadEntireMessageAsync(pop.InboxMessageCount)

				textBoxIncomingMailFrom.Text = msg.From.ToString()
				textBoxIncomingMailTo.Text = msg.To.ToString()
				textBoxIncomingMailSubject.Text = msg.Subject
				textBoxIncomingMailBody.Text = msg.BodyPlainText
			Else
				MessageBox.Show("The Inbox is empty.")
			End If

			Await pop.DisconnectAsync()
		Catch ex As MailBeeException
			MessageBox.Show(ex.Message, "Error")
		End Try
	End Function

	Private Async Function DownloadLastEmailViaImapAsync() As Task
		imp = New Imap()

		Try
			' Set your license key.
			MailBee.Global.LicenseKey = textBoxLicenseKey.Text

			' Initialize the IMAP object.
			If checkBoxTLSOverPop3Imap.Checked Then
				imp.SslMode = SslStartupMode.UseStartTls
			Else
				imp.SslMode = SslStartupMode.OnConnect
			End If

			' Connecting, logging into the server and selecting Inbox.
			Await imp.ConnectAsync(textBoxIncomingMailServer.Text.Trim(), Convert.ToInt32(textBoxIncomingMailPort.Text))

			If checkBoxUsePowerup.Checked Then
				DisplayServerCertInfo(imp.SslCertificates)
			End If

			Await imp.LoginAsync(textBoxIncomingMailUserName.Text.Trim(), textBoxIncomingMailPassword.Text.Trim())
			' The message count below depends on a folder being selected first.
			Await imp.SelectFolderAsync("Inbox")

			If imp.MessageCount > 0 Then
				' Downloading and parsing the most recent message.
				Dim msg As MailMessage = Await imp.DownloadEntireMessageAsync(imp.MessageCount, False)

				textBoxIncomingMailFrom.Text = msg.From.ToString()
				textBoxIncomingMailTo.Text = msg.To.ToString()
				textBoxIncomingMailSubject.Text = msg.Subject
				textBoxIncomingMailBody.Text = msg.BodyPlainText
			Else
				MessageBox.Show("The Inbox is empty.")
			End If

			Await imp.DisconnectAsync()
		Catch ex As MailBeeException
			MessageBox.Show(ex.Message, "Error")
		End Try
	End Function

	Private Async Sub buttonGetLastEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetLastEmail.Click
		' There are only two radio buttons, so unchecked POP3 means IMAP.
		If radioButtonPop3.Checked Then
			Await DownloadLastEmailViaPop3Async()
		Else
			Await DownloadLastEmailViaImapAsync()
		End If
	End Sub
End Class
