' Sends a plain-text message over SMTP, optionally S/MIME signed and then encrypted, and fetches
' the newest inbox message over POP3 or IMAP, decrypting it and checking its signature. The
' checkbox and button handlers pick certificates and store them in three fields (signingCert,
' encryptionCerts, decryptionStore), which the send and receive paths read later. Each action
' first assigns the license key through InitMailBeeLicense and stops if the key is rejected. The
' Async Sub click handlers only await Task-returning functions, where the real work and the
' MailBeeException handling happen.
Imports MailBee
Imports MailBee.Mime
Imports MailBee.Pop3Mail
Imports MailBee.ImapMail
Imports MailBee.SmtpMail
Imports MailBee.Security

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the message from the text boxes, then applies signing and encryption. Each step
    ''' replaces smtp.Message with the wrapped result, so the signature sits inside the encrypted
    ''' envelope. Reversing the two steps would sign the encrypted content instead.
    ''' </summary>
    Private Async Function buttonSend_ClickAsync() As Task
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

            ' Both the checkbox and a loaded certificate are required. If signingCert is Nothing,
            ' the message goes out unsigned without any notice.
            If checkBoxSign.Checked AndAlso signingCert IsNot Nothing Then
                smtp.Message = smime.Sign(smtp.Message, signingCert)
            End If

            If checkBoxEncrypt.Checked AndAlso encryptionCerts IsNot Nothing Then
                smtp.Message = smime.Encrypt(smtp.Message, encryptionCerts)
            End If

            ' With the checkbox off, the user name and password are still passed to Add, but
            ' authentication is disabled through the None mode.
            Dim mode As AuthenticationMethods = IIf(checkBoxUseSMTPAuth.Checked, AuthenticationMethods.Auto, AuthenticationMethods.None)
            Dim server As SmtpServer = smtp.SmtpServers.Add(textBoxSMTPServer.Text, textBoxSMTPUserName.Text, textBoxSMTPPassword.Text, mode)
            server.AuthOptions = AuthenticationOptions.PreferSimpleMethods ' our demo server requirement

            Await smtp.SendAsync()
            MessageBox.Show("The message was sent successfully.")

        Catch ex As MailBeeException
            ' Only MailBeeException is caught here; any other exception propagates out to the
            ' Async Sub click handler.
            MessageBox.Show(ex.Message, "Error")

            If TypeOf ex Is MailBeeSmimeWin32Exception Then
                Dim certEx As MailBeeSmimeWin32Exception = CType(ex, MailBeeSmimeWin32Exception)
                ' Only this one native error code adds an explanatory hint after the general error
                ' box.
                If certEx.NativeErrorCode = &H8009200B Then
                    MessageBox.Show("This error means the specified certificate does " & _
                        "not contain the Private key required for signing.")
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the last inbox message, or Nothing when the inbox is empty. Passing
    ''' InboxMessageCount as the index picks the newest message; for example, with 5 messages it
    ''' downloads index 5.
    ''' </summary>
    Private Async Function GetMessageFromPop3ServerAsync() As Task(Of MailMessage)
        Dim pop3 As New Pop3()
        Dim msg As MailMessage = Nothing

        Try
            Await pop3.ConnectAsync(textBoxIncomingMailServer.Text)
            Await pop3.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.Auto, _
                AuthenticationOptions.PreferSimpleMethods, Nothing) ' our demo server requirements!

            If pop3.InboxMessageCount > 0 Then
                msg = pop3.DownloadEntireMessage(pop3.InboxMessageCount)
            End If

            ' On the normal path the connection closes here, so IsConnected is false in Finally
            ' and the cleanup is skipped.
            Await pop3.DisconnectAsync()

        Finally
            ' Reached while still connected only when an earlier step threw. Errors from
            ' Disconnect are swallowed so the original exception reaches the caller.
            If pop3.IsConnected Then
                Try
                    pop3.Disconnect()
                Catch
                End Try
            End If
        End Try

        Return msg
    End Function

    ''' <summary>
    ''' Mirrors the POP3 path, but a folder must be selected first because MessageCount describes
    ''' the selected folder. The newest message has the highest index.
    ''' </summary>
    Private Async Function GetMessageFromImapServerAsync() As Task(Of MailMessage)
        Dim imap As New Imap()
        Dim msg As MailMessage = Nothing

        Try
            Await imap.ConnectAsync(textBoxIncomingMailServer.Text)
            Await imap.LoginAsync(textBoxIncomingMailUserName.Text, textBoxIncomingMailPassword.Text, AuthenticationMethods.Auto, _
                AuthenticationOptions.PreferSimpleMethods, Nothing) ' our demo server requirements!

            Await imap.SelectFolderAsync("Inbox")

            If imap.MessageCount > 0 Then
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

    Private Async Function buttonGetLastEmail_ClickAsync() As Task
        ' The fields are cleared before the license check, so they stay empty even when the key is
        ' rejected.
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

            ' The status labels are reset before the null check, so an empty mailbox shows "No"
            ' and "None" instead of stale values.
            labelEncrypted.Text = "No"
            labelSignature.Text = "None"
            labelSignature.ForeColor = Color.Black

            If msg IsNot Nothing Then

                Dim smime As New Smime()

                ' prevent problems with messages encrypted by S-MIME with digital signature and a text body
                msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never

                labelEncrypted.Text = IIf(msg.IsEncrypted, "Yes", "No")

                If msg.IsEncrypted Then
                    ' The default Personal store is created lazily, the first time only. It stays
                    ' in the field, so the notice appears once, unless buttonDecryptUsing_Click
                    ' has already set a store.
                    If decryptionStore Is Nothing Then
                        decryptionStore = New CertificateStore("MY")
                        MessageBox.Show("To decrypt a message, you may need to specify a store " & _
                            "containing the certificate required for decryption. " & _
                            Console.Out.NewLine & "By default, ""MY"" (Personal) system store of the " & _
                            "certificates will be used.")
                    End If
                    ' Decryption yields a new message object that replaces msg. The parser setting
                    ' is applied again because it belongs to that new object.
                    Dim result As SmimeResult = smime.Decrypt(msg, decryptionStore)
                    msg = result.DecryptedMessage
                    msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never
                End If


                ' The check runs on the decrypted message, so a signature placed inside the
                ' encryption, as the send path does, is found here.
                If msg.IsSigned Then

                    ' The result is a flag set in which None means no verification problem was
                    ' detected.
                    Dim vr As SmimeResult = smime.Verify(msg, MessageVerificationFlags.All, Nothing)

                    Dim tempVerificationResult As MessageVerificationFlags = vr.VerificationResult

                    If tempVerificationResult = MessageVerificationFlags.None Then
                        labelSignature.Text = "Valid"
                    Else
                        Dim verificationResult As String = String.Empty
                        ' Walks the flag bits from the lowest upward, appending each set flag's
                        ' enum name and clearing it. For a result of 5: mask 1 matches and leaves
                        ' 4; mask 2 adds nothing; mask 4 matches and leaves 0, and the loop stops.
                        ' The label then shows two names separated by a comma.
                        Dim verificationResultFlagToCheck As Integer = 1
                        Dim verificationResultFlagSet As MessageVerificationFlags

                        While CInt(tempVerificationResult) > 0
                            verificationResultFlagSet = CType((CInt(tempVerificationResult) And verificationResultFlagToCheck), MessageVerificationFlags)

                            If verificationResultFlagSet <> MessageVerificationFlags.None Then
                                If verificationResult.Length > 0 Then
                                    verificationResult += ", "
                                End If

                                verificationResult += verificationResultFlagSet.ToString()
                                tempVerificationResult = CType((CInt(tempVerificationResult) And Not verificationResultFlagToCheck), MessageVerificationFlags)
                            End If

                            ' The mask doubles each pass (1, 2, 4, 8…) until every set bit has
                            ' been consumed.
                            verificationResultFlagToCheck = verificationResultFlagToCheck << 1
                        End While

                        labelSignature.Text = verificationResult
                        labelSignature.ForeColor = Color.Red
                    End If
                End If

                ' These fields come from the final msg, which is the decrypted message when the
                ' original was encrypted.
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
                ' The decryption-store hint is shown only for this specific native error code.
                If certEx.NativeErrorCode = &H8009200C Then
                    MessageBox.Show("This error means the specified store does not contain the " & _
                        "certificate required for decryption.")
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Set by the checkbox handlers and read by the send path. Nothing means signing is not
    ''' applied.
    ''' </summary>
    Private signingCert As Certificate = Nothing
    ''' <summary>
    ''' Nothing when encryption is off or when any recipient lacked a certificate.
    ''' </summary>
    Private encryptionCerts As CertificateCollection = Nothing
    ''' <summary>
    ''' Used by the receive path. It is replaced only through the store selection dialog, or created
    ''' as the Personal store on first decryption.
    ''' </summary>
    Private decryptionStore As CertificateStore = Nothing

    ''' <summary>
    ''' Main constructor.
    ''' </summary>
    Public Sub New()
        ' Required for Windows Form Designer support.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    <STAThread()> _
    Shared Sub Main()
        ' Runs the message loop until the main form closes.
        Application.Run(New FormMain())
    End Sub

    ''' <summary>
    ''' Assigns the MailBee license key entered on the form.
    ''' </summary>
    Private Function InitMailBeeLicense() As Boolean
        ' A rejected key raises MailBeeLicenseException, which is reported here so callers only
        ' check the Boolean.
        Try
            ' Assign MailBee license key.
            Global.MailBee.Global.LicenseKey = textBoxLicenseKey.Text
            Return True
        Catch e As MailBee.MailBeeLicenseException
            MessageBox.Show(e.Message, "Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This Async Sub awaits the task so its MailBeeException handling runs on the UI thread.
    ''' </summary>
    Private Async Sub buttonSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSend.Click
        Await buttonSend_ClickAsync()
    End Sub

    Private Async Sub buttonGetLastEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetLastEmail.Click
        Await buttonGetLastEmail_ClickAsync()
    End Sub

    ''' <summary>
    ''' Enables or disables "User Name" and "Password" text boxes on SMTP tab depending on
    ''' "Authenticate on SMTP Server" checkbox.
    ''' </summary>
    Private Sub checkBoxUseSMTPAuth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxUseSMTPAuth.Click
        ' Keeps the credential boxes in step with the authentication checkbox.
        textBoxSMTPUserName.Enabled = checkBoxUseSMTPAuth.Checked
        textBoxSMTPPassword.Enabled = checkBoxUseSMTPAuth.Checked
    End Sub

    ''' <summary>
    ''' Loads signing certificate with private key from the default system (Personal "MY") store by sender's e-mail address.
    ''' </summary>
    Private Sub LoadSigningCertFromSender()
        ' Cleared first so that a failed lookup leaves no certificate from an earlier attempt.
        signingCert = Nothing
        Dim certStore As New CertificateStore("MY", CertStoreType.System, Nothing)
        Dim senderEmail As String = MailBee.Mime.EmailAddress.Parse(textBoxSMTPFrom.Text).Email
        ' A result below 1 rejects an address with no "@" (-1) and one starting with "@" (0).
        If senderEmail.IndexOf("@"c) < 1 Then
            MessageBox.Show("No sender (account@domain) specified.", "Error")
            checkBoxSign.Checked = False
        Else
            ' Takes the first matching certificate that has a private key. Certificates without
            ' one are skipped because signing needs the private key.
            Dim certs As CertificateCollection = certStore.FindCertificates(senderEmail, CertificateFields.EmailAddress)
            Dim found As Boolean = False
            For Each cert As Certificate In certs
                If cert.HasPrivateKey Then
                    signingCert = cert
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                MessageBox.Show("No private certificate found for the sender (" & senderEmail & ").")
                ' Unchecking fires checkBoxSign_CheckedChanged again, and that pass only clears
                ' signingCert.
                checkBoxSign.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles sign message checkbox check/uncheck event, displays certificates selection form if required.
    ''' </summary>
    Private Sub checkBoxSign_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxSign.CheckedChanged
        ' Cleared on every toggle, so unchecking discards the previous choice and rechecking looks
        ' it up again.
        signingCert = Nothing
        If checkBoxSign.Checked Then
            If Not InitMailBeeLicense() Then
                ' Setting Checked to False re-enters this handler. That inner call only clears
                ' the certificate.
                checkBoxSign.Checked = False
                Return
            End If

            If checkBoxManualCertSelect.Checked Then
                Dim cs As New CertSearch(True)
                If cs.ShowDialog() = DialogResult.OK Then
                    ' On OK, the first certificate returned by the dialog is used for signing.
                    signingCert = cs.ResultCertificates(0)
                Else
                    ' A cancelled dialog unchecks the box, and the nested handler call leaves
                    ' signingCert as Nothing.
                    checkBoxSign.Checked = False
                End If
            Else
                Me.LoadSigningCertFromSender()
            End If

            If signingCert IsNot Nothing Then
                MessageBox.Show("The message will be signed with """ & signingCert.EmailAddress & """ certificate during sending.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads encryption certificates from the default system Address Book store by recipients' accounts / domains.
    ''' </summary>
    Private Sub LoadEncryptionCertsFromRecipients()
        ' Recipients' certificates are looked up in the system AddressBook store, and every
        ' recipient must have one.
        Dim addrBookStore As New CertificateStore("AddressBook", CertStoreType.System, Nothing)
        encryptionCerts = Nothing
        ' The To field may hold several addresses, and each one gets its own lookup.
        Dim eaColl As MailBee.Mime.EmailAddressCollection = MailBee.Mime.EmailAddressCollection.Parse(textBoxSMTPTo.Text)
        If eaColl.Count = 0 Then
            MessageBox.Show("No recipients specified.", "Error")
            checkBoxEncrypt.Checked = False
            Return
        Else
            encryptionCerts = New CertificateCollection()
            For Each eAddr As MailBee.Mime.EmailAddress In eaColl
                Dim certs As CertificateCollection = addrBookStore.FindCertificates(eAddr.Email, CertificateFields.EmailAddress)
                ' One recipient without a certificate discards the whole collection. Otherwise the
                ' first match for each address is used.
                If certs.Count = 0 Then
                    MessageBox.Show("No certificate found for """ & eAddr.Email & """ recipient.", "Error")
                    ' Unchecking re-enters checkBoxEncrypt_CheckedChanged, which also clears
                    ' encryptionCerts before the next line sets it to Nothing.
                    checkBoxEncrypt.Checked = False
                    encryptionCerts = Nothing
                    Exit For
                Else
                    encryptionCerts.Add(certs(0))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles encrypt message checkbox check/uncheck event, displays certificates selection form if required.
    ''' </summary>
    Private Sub checkBoxEncrypt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxEncrypt.CheckedChanged
        ' Cleared on every toggle so that an unchecked box never leaves stale recipient
        ' certificates.
        encryptionCerts = Nothing
        If checkBoxEncrypt.Checked Then
            If Not InitMailBeeLicense() Then
                checkBoxEncrypt.Checked = False
                Return
            End If

            If checkBoxManualCertSelect.Checked Then
                Dim cs As New CertSearch(False)
                If cs.ShowDialog() = DialogResult.OK Then
                    ' Unlike signing, all certificates returned by the dialog are kept.
                    encryptionCerts = cs.ResultCertificates
                Else
                    checkBoxEncrypt.Checked = False
                End If
            Else
                Me.LoadEncryptionCertsFromRecipients()
            End If

            ' Still Nothing here when selection was cancelled or any recipient lacked a
            ' certificate, so no confirmation is shown.
            If encryptionCerts IsNot Nothing Then
                ' Joins the certificate addresses as a quoted, comma-separated list: for two
                ' certificates, "A", "B".
                Dim recipients As String = String.Empty
                For Each cert As Certificate In encryptionCerts
                    If recipients.Length > 0 Then
                        recipients &= ", """ & cert.EmailAddress & """"
                    Else
                        recipients &= """" & cert.EmailAddress & """"
                    End If
                Next
                MessageBox.Show("The message will be encrypted with " & recipients & " certificate(s) during sending.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles "Decrypt using" button click, displays store selection form.
    ''' </summary>
    Private Sub buttonDecryptUsing_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDecryptUsing.Click
        If Not InitMailBeeLicense() Then
            Return
        End If

        ' Only OK replaces the store; cancelling keeps the previous or default store.
        Dim ss As New SelectStore()
        If ss.ShowDialog() = DialogResult.OK Then
            decryptionStore = ss.ResultStore
        End If
    End Sub

End Class
