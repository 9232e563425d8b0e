Imports MailBee
Imports MailBee.Mime
Imports MailBee.Pop3Mail
Imports MailBee.ImapMail
Imports MailBee.SmtpMail
Imports MailBee.Security

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a plain-text message, optionally signs and then encrypts it, and sends it. Only
    ''' MailBee errors are caught; any other exception propagates to the caller.
    ''' </summary>
    Private Async Function buttonSendEmail_ClickAsync() As Task
        If Not InitMailBeeLicense() Then
            Return
        End If

        Try
            Dim smime As New MailBee.Security.Smime()

            Dim smtp As New Smtp()
            smtp.Message.From.AsString = textBoxSMTPFrom.Text
            smtp.Message.To.AsString = textBoxSMTPTo.Text
            smtp.Message.Subject = textBoxSMTPSubject.Text
            smtp.Message.BodyPlainText = textBoxSMTPBody.Text

            ' Signing comes before encryption, so the signature ends up inside the encrypted
            ' envelope. That is why the receive path decrypts first and verifies afterwards. If
            ' the box is checked but no certificate is set, the message is sent unsigned without
            ' any warning.
            If checkBoxSign.Checked AndAlso signingCert IsNot Nothing Then
                smtp.Message = smime.Sign(smtp.Message, signingCert)
            End If

            If checkBoxEncrypt.Checked AndAlso encryptionCerts IsNot Nothing Then
                smtp.Message = smime.Encrypt(smtp.Message, encryptionCerts)
            End If

            ' IIf returns Object, so the result must be cast back to the enum.
            Dim mode As AuthenticationMethods = CType(IIf(checkBoxUseSMTPAuth.Checked, AuthenticationMethods.Auto, AuthenticationMethods.None), AuthenticationMethods)
            Dim server As SmtpServer = smtp.SmtpServers.Add(textBoxSMTPServer.Text, textBoxSMTPUserName.Text, textBoxSMTPPassword.Text, mode)
            server.AuthOptions = AuthenticationOptions.PreferSimpleMethods ' our demo server requirement

            Await smtp.SendAsync()
            MessageBox.Show("The message was sent successfully.")

        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")

            If TypeOf ex Is MailBeeSmimeWin32Exception Then
                Dim certEx As MailBeeSmimeWin32Exception = CType(ex, MailBeeSmimeWin32Exception)
                If certEx.NativeErrorCode = &H8009200B Then
                    MessageBox.Show("This error means the specified certificate does " & _
                        "not contain the Private key required for signing.")
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the last message in the inbox, or Nothing if the inbox is empty.
    ''' </summary>
    Private Async Function GetMessageFromPop3ServerAsync() As Task(Of MailMessage)
        Dim pop3 As New Pop3()
        Dim msg As MailMessage = Nothing

        Try
            Await pop3.ConnectAsync(textBoxIncomingMailServer.Text)
            Await pop3.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.Auto, _
                AuthenticationOptions.PreferSimpleMethods, Nothing) ' our demo server requirements!

            If pop3.InboxMessageCount > 0 Then
                ' POP3 message numbers start at 1, so the count is the index of the last message.
                msg = pop3.DownloadEntireMessage(pop3.InboxMessageCount)
            End If

            Await pop3.DisconnectAsync()

        Finally
            ' This only runs a cleanup disconnect when an earlier step threw. Errors from it are
            ' swallowed so the original exception still propagates.
            If pop3.IsConnected Then
                Try
                    pop3.Disconnect()
                Catch
                End Try
            End If
        End Try

        Return msg
    End Function

    Private Async Function GetMessageFromImapServerAsync() As Task(Of MailMessage)
        Dim imap As New Imap()
        Dim msg As MailMessage = Nothing

        Try
            Await imap.ConnectAsync(textBoxIncomingMailServer.Text)
            Await imap.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.Auto, _
                AuthenticationOptions.PreferSimpleMethods, Nothing) ' our demo server requirements!

            Await imap.SelectFolderAsync("Inbox")

            If imap.MessageCount > 0 Then
                ' As with POP3, the message count is the sequence number of the last message.
                msg = Await imap.DownloadEntireMessageAsync(imap.MessageCount, False)
            End If

            Await imap.DisconnectAsync()

        Finally
            If imap.IsConnected Then
                Try
                    imap.Disconnect()
                Catch
                End Try
            End If
        End Try

        Return msg
    End Function

    ''' <summary>
    ''' Fields are cleared before the license check, so a failed check or an empty mailbox leaves no
    ''' data from a previous message.
    ''' </summary>
    Private Async Function buttonReceiveEmail_ClickAsync() As Task
        textBoxIncomingMailFrom.Text = String.Empty
        textBoxIncomingMailTo.Text = String.Empty
        textBoxIncomingMailSubject.Text = String.Empty
        textBoxIncomingMailBody.Text = String.Empty

        If Not InitMailBeeLicense() Then
            Return
        End If

        Try
            Dim msg As MailMessage

            If radioButtonPop3.Checked Then
                msg = Await GetMessageFromPop3ServerAsync()
            Else
                msg = Await GetMessageFromImapServerAsync()
            End If

            ' Status labels are reset before the null check, so an empty mailbox shows "No" and
            ' "None".
            labelEncrypted.Text = "No"
            labelSignature.Text = "None"
            labelSignature.ForeColor = Color.Black

            If msg IsNot Nothing Then

                Dim smime As New Smime()

                ' prevent problems with messages encrypted by S-MIME with digital signature and a text body
                msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never

                labelEncrypted.Text = IIf(msg.IsEncrypted, "Yes", "No")

                If msg.IsEncrypted Then
                    If decryptionStore Is Nothing Then
                        ' The default store is created once and kept in the field, so this notice
                        ' appears only on the first encrypted message.
                        decryptionStore = New CertificateStore("MY")
                        MessageBox.Show("To decrypt a message, you may need to specify a store " & _
                            "containing the certificate required for decryption. " & _
                            Console.Out.NewLine & "By default, ""MY"" (Personal) system store of the " & _
                            "certificates will be used.")
                    End If
                    Dim result As DecryptionResult = smime.Decrypt(msg, decryptionStore)
                    msg = result.DecryptedMessage
                    ' Decrypt returns a different message object, so the parser setting has to be
                    ' applied again.
                    msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never
                End If


                If msg.IsSigned Then

                    Dim vr As VerificationResult = smime.Verify(msg, MessageVerificationFlags.All, Nothing)

                    ' This copy is consumed bit by bit below.
                    Dim tempVerificationResult As MessageVerificationFlags = vr.VerificationResult

                    If tempVerificationResult = MessageVerificationFlags.None Then
                        labelSignature.Text = "Valid"
                    Else
                        Dim verificationResult As String = String.Empty
                        Dim verificationResultFlagToCheck As Integer = 1
                        Dim verificationResultFlagSet As MessageVerificationFlags

                        ' Each set bit is named from the lowest bit upward, and the loop stops
                        ' once no bits remain. For example, a result of 5 names bit 1 and bit 4,
                        ' joined with ", ".
                        While CInt(tempVerificationResult) > 0
                            verificationResultFlagSet = CType((CInt(tempVerificationResult) And verificationResultFlagToCheck), MessageVerificationFlags)

                            If verificationResultFlagSet <> MessageVerificationFlags.None Then
                                If verificationResult.Length > 0 Then
                                    verificationResult += ", "
                                End If

                                verificationResult += verificationResultFlagSet.ToString()
                                tempVerificationResult = CType((CInt(tempVerificationResult) And Not verificationResultFlagToCheck), MessageVerificationFlags)
                            End If

                            verificationResultFlagToCheck = verificationResultFlagToCheck << 1
                        End While

                        labelSignature.Text = verificationResult
                        labelSignature.ForeColor = Color.Red
                    End If
                End If

                textBoxIncomingMailFrom.Text = msg.From.ToString()
                textBoxIncomingMailTo.Text = msg.To.ToString()
                textBoxIncomingMailSubject.Text = msg.Subject
                textBoxIncomingMailBody.Text = msg.BodyPlainText
            Else
                MessageBox.Show("Mailbox is empty.")
            End If
        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")

            If TypeOf ex Is MailBeeSmimeWin32Exception Then
                Dim certEx As MailBeeSmimeWin32Exception = CType(ex, MailBeeSmimeWin32Exception)
                If certEx.NativeErrorCode = &H8009200C Then
                    MessageBox.Show("This error means the specified store does not contain the " & _
                        "certificate required for decryption.")
                End If
            End If
        End Try
    End Function

End Class
