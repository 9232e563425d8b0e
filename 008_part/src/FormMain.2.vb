Option Strict On

Imports System.Security.Cryptography.X509Certificates

Imports MailBee
Imports MailBee.ImapMail
Imports MailBee.Mime
Imports MailBee.Pop3Mail
Imports MailBee.Security
Imports MailBee.SmtpMail

Public Class FormMain

    Dim pop As MailBee.Pop3Mail.Pop3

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

    ''' <summary>
    ''' This is a field rather than a local so the catch block can still reach it to disconnect.
    ''' </summary>
    Private imp As ImapMail.Imap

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
                ' the index. It is widened to Long for the download call.
                If (imp.MessageCount > 0) Then
                    ' download the top message
                    Dim message As MailMessage = Await imp.DownloadEntireMessageAsync(CLng(imp.MessageCount), False)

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

    Private Async Sub buttonDownloadLastEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDownloadLastEmail.Click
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
