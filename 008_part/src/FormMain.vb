Imports MailBee
Imports MailBee.Mime
Imports MailBee.SmtpMail
Imports MailBee.Pop3Mail
Imports MailBee.ImapMail
Imports MailBee.Security

Partial Public Class FormMain

	Private mailer As Smtp = Nothing
	Private pop As Pop3 = Nothing
    ''' <summary>
    ''' This is a field rather than a local so the catch block can still reach it to disconnect.
    ''' </summary>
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
		Try
			' Set your license key.
			MailBee.Global.LicenseKey = textBoxLicenseKey.Text

			' A new Smtp is created per send, after the key is set, so the TlsStarted handler is
			' never attached twice to the same object.
			mailer = New Smtp()
			If checkBoxUsePowerup.Checked Then
				AddHandler mailer.TlsStarted, AddressOf smtp_TlsStarted
			End If

			' Specify an SMTP server that accepts, and knows how to properly handle and redirect,
			' messages sent from your IP address. 
			Dim server As New SmtpServer()
			server.Name = textBoxSmtpServer.Text.Trim()
			' The port text must be an integer; the Catch below shows the error of any other text.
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
		Catch ex As FormatException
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

    ''' <summary>
    ''' This fetches the newest message over POP3 and shows it. Only MailBee errors are caught and
    ''' shown here.
    ''' </summary>
    Private Async Function DownloadLastEmailViaPop3Async() As Task
        Try
            Global.MailBee.Global.LicenseKey = textBoxLicenseKey.Text

            ' A new object is created on each download, so no state carries over from an earlier
            ' attempt.
            pop = New Pop3Mail.Pop3()

            Dim portNumber As Integer

            Try
                ' A non-numeric port stops the method before any connection is made. This is why a
                ' bad port is reported before an empty server name.
                portNumber = Integer.Parse(textBoxIncomingMailPort.Text)
            Catch ex As FormatException
                MessageBox.Show(ex.Message, "Error")
                Exit Function
            End Try

            If (checkBoxTLSOverPop3Imap.Checked) Then
                ' this will cause Pop3.Connect() to connect to regular port and switch it to SSL mode, and return an error if it fails
                pop.SslMode = SslStartupMode.UseStartTls
            Else
                ' this will cause Pop3.Connect() to connect to SSL port and return an error if it fails to establish
                ' an SSL session with it
                pop.SslMode = SslStartupMode.OnConnect
            End If

            If (textBoxIncomingMailServer.Text.Length <> 0) Then
                ' connect
                Await pop.ConnectAsync(textBoxIncomingMailServer.Text, portNumber)

                ' issue STARTTLS to switch to SSL mode
                If (checkBoxUsePowerup.Checked) Then
                    ' our code sends STARTTLS and switches to SSL if the port is not SSL enabled
                    If (checkBoxTLSOverPop3Imap.Checked) Then
                        Await pop.StartTlsAsync()
                    End If
                    ' The certificate is shown only when this option is checked. By this point the
                    ' connection has been made and, if chosen, STARTTLS has been sent.
                    DisplayServerCertInfo(pop.SslCertificates)
                End If

                ' log in
                Await pop.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.All, AuthenticationOptions.AllowAlternativeUserName, Nothing)

                ' POP3 numbers messages from 1 up, so the newest is at index InboxMessageCount.
                ' With 5 messages, message 5 is downloaded. Zero means there is nothing to fetch.
                If (pop.InboxMessageCount > 0) Then
                    ' download the top message
                    Dim message As MailMessage = Await pop.DownloadEntireMessageAsync(pop.InboxMessageCount)

                    ' process and display it
                    message.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never
                    ' These fields are filled only after the parser mode above is set, so the
                    ' plain-text body is never converted from HTML.
                    textBoxIncomingMailFrom.Text = message.From.AsString
                    textBoxIncomingMailTo.Text = message.To.AsString
                    textBoxIncomingMailSubject.Text = message.Subject
                    textBoxIncomingMailBody.Text = message.BodyPlainText
                Else
                    MessageBox.Show("Mailbox is empty.")
                End If

                ' disconnect
                Await pop.DisconnectAsync()
            Else
                MessageBox.Show("Server name is empty.", "Error")
            End If
        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")

            If (TypeOf ex Is MailBeeSslWin32Exception) Then
                MessageBox.Show("This error often means you're attempting to connect to a regular port as it was SSL port. To connect to regular port 110 in SSL mode, use TLS Over Regular Port option.")
            End If

            ' After a failure, the session may still be open. It is closed here so the object is
            ' not left connected. A failure while closing is shown separately.
            If (pop IsNot Nothing) AndAlso (pop.IsConnected) Then
                Try
                    pop.Disconnect()
                Catch ex2 As MailBeeException
                    MessageBox.Show(ex2.Message, "Error")
                End Try
            End If
        End Try
    End Function

    Private Async Function DownloadLastEmailViaImapAsync() As Task
        Try
            Global.MailBee.Global.LicenseKey = textBoxLicenseKey.Text

            imp = New ImapMail.Imap()

            Dim portNumber As Integer

            Try
                portNumber = Integer.Parse(textBoxIncomingMailPort.Text)
            Catch ex As FormatException
                MessageBox.Show(ex.Message, "Error")
                Exit Function
            End Try

            If (checkBoxTLSOverPop3Imap.Checked) Then
                ' this will cause Imap.Connect() to connect to a regular port and switch it to SSL mode, and return an error if it fails
                imp.SslMode = SslStartupMode.UseStartTls
            Else
                ' this will cause Imap.Connect() to connect to SSL port and return an error if it fails to establish
                ' an SSL session with it
                imp.SslMode = SslStartupMode.OnConnect
            End If

            If (textBoxIncomingMailServer.Text.Length <> 0) Then
                ' connect
                Await imp.ConnectAsync(textBoxIncomingMailServer.Text, portNumber)

                ' issue STARTTLS to switch to SSL mode
                If (checkBoxUsePowerup.Checked) Then
                    ' our code sends STARTTLS and switches to SSL if the port is not SSL enabled
                    If (checkBoxTLSOverPop3Imap.Checked) Then
                        Await imp.StartTlsAsync()
                    End If
                    DisplayServerCertInfo(imp.SslCertificates)
                End If

                ' log in
                Await imp.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.All, AuthenticationOptions.AllowAlternativeUserName, Nothing)

                ' mailbox or mail folder must be selected prior to using mailbox-specific commands
                Await imp.SelectFolderAsync("Inbox")

                ' The newest message in Inbox has the highest index, so MessageCount is used as
                ' the index.
                If (imp.MessageCount > 0) Then
                    ' download the top message
                    Dim message As MailMessage = Await imp.DownloadEntireMessageAsync(imp.MessageCount, False)

                    ' process and display it
                    message.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never
                    textBoxIncomingMailFrom.Text = message.From.AsString
                    textBoxIncomingMailTo.Text = message.To.AsString
                    textBoxIncomingMailSubject.Text = message.Subject
                    textBoxIncomingMailBody.Text = message.BodyPlainText
                Else
                    MessageBox.Show("Mailbox is empty.")
                End If

                ' disconnect
                Await imp.DisconnectAsync()
            Else
                MessageBox.Show("Server name is empty.", "Error")
            End If
        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")

            If (TypeOf ex Is MailBeeSslWin32Exception) Then
                MessageBox.Show("This error often means you're attempting to connect to a regular port as it was SSL port. To connect to regular port 143 in SSL mode, use TLS Over Regular Port option.")
            End If

            If (imp IsNot Nothing) AndAlso (imp.IsConnected) Then
                Try
                    imp.Disconnect()
                Catch ex2 As MailBeeException
                    MessageBox.Show(ex2.Message, "Error")
                End Try
            End If
        End Try
    End Function

    Private Async Sub buttonGetLastEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonGetLastEmail.Click
        ' Results are cleared first so old values are not left showing when the mailbox is empty
        ' or the download fails.
        textBoxIncomingMailFrom.Text = String.Empty
        textBoxIncomingMailTo.Text = String.Empty
        textBoxIncomingMailSubject.Text = String.Empty
        textBoxIncomingMailBody.Text = String.Empty

        ' Any choice other than POP3 goes to IMAP.
        If (radioButtonPop3.Checked) Then
            Await DownloadLastEmailViaPop3Async()
        Else
            Await DownloadLastEmailViaImapAsync()
        End If
    End Sub

End Class
