' Sends an e-mail composed in the form with the MailBee SMTP component, either through a relay
' server with optional authentication or directly via DNS MX lookup. The form-level mailer object
' is shared by all three handlers: attachments and bodies loaded by the other buttons build up on
' mailer.Message until a send reads it. Each handler first calls InitializeMailBee and stops if it
' returns False. While a send is running, the editing buttons stay disabled, and UnlockControls
' re-enables them unless the aborted flag is set.
Imports System.IO
Imports MailBee
Imports MailBee.Mime

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Private Async Sub buttonSendMail_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Sets the library-wide socket buffer to 1 MB (1024 × 1024 bytes) before any connection is
        ' opened.
        MailBee.Global.TcpBufSize = 1048576

        If Not InitializeMailBee() Then
            Return
        End If

        ' Both server lists are reset on every click, so repeated sends don't append another relay
        ' or DNS entry each time.
        mailer.DnsServers.Clear()
        mailer.SmtpServers.Clear()
        If textBoxSmtpServer.Text.Length = 0 Then
            MessageBox.Show("No SMTP relay server specified, will attempt to send via DNS MX lookup." + vbCrLf + _
            "If your host does not have all the DNS records set, anti-spam software on the receipient e-mail server may reject your e-mail.")
            ' With no relay given, the system's DNS servers are detected so that the recipients'
            ' MX hosts can be resolved directly.
            mailer.DnsServers.Autodetect()
        Else
            ' The combo box's selected index is also the index into authMethodArray, so both must
            ' list the methods in the same order.
            If Me.authMethodArray(Me.comboBoxAuthMethod.SelectedIndex) = AuthenticationMethods.None Then
                MessageBox.Show("SMTP authentication is not used. In this mode," + vbCrLf + _
                "most mail servers will allow sending to local recipients only.")
            End If
            mailer.SmtpServers.Add(textBoxSmtpServer.Text, _
            textBoxSmtpUserName.Text, _
            textBoxSmtpPassword.Text, _
            authMethodArray(comboBoxAuthMethod.SelectedIndex))
            msgsToSend = 1
        End If

        mailer.From.AsString = textBoxFrom.Text
        mailer.To.AsString = textBoxTo.Text
        mailer.Cc.AsString = textBoxCc.Text
        mailer.Bcc.AsString = textBoxBcc.Text

        mailer.Subject = textBoxSubject.Text

        ' Exactly one body part is filled and the other is emptied, so text left over from a
        ' previous send or load doesn't go out as an extra part.
        If checkBoxHtml.Checked Then
            mailer.Message.BodyPlainText = String.Empty
            mailer.Message.BodyHtmlText = textBoxBody.Text
        Else
            mailer.Message.BodyPlainText = textBoxBody.Text
            mailer.Message.BodyHtmlText = String.Empty
        End If

        ' Blocks edits to attachments and body while the asynchronous send runs; the Finally block
        ' undoes this.
        buttonAddAttach.Enabled = False
        buttonClearAttachmentsList.Enabled = False
        buttonLoadBody.Enabled = False
        buttonSendMail.Enabled = False

        ' Clearing the log makes it cover only this send attempt.
        mailer.Log.Clear()

        Try

            Await mailer.SendAsync()

            labelStatus.Text = "Ready"

            ' A send can succeed while some recipients are refused, so those are reported
            ' separately.
            If mailer.GetRefusedRecipients().Count > 0 Then
                MessageBox.Show("The message was sent successfully to at least one recipient." + vbCrLf + "However, it could not have been delivered to the following recipients:" + vbCrLf + mailer.GetRefusedRecipients.ToString())
            Else
                MessageBox.Show("The message was sent successfully")
            End If

        Catch ex As MailBeeException

            ' When the aborted flag is set, the application exits without showing the error or
            ' unlocking controls.
            If Me.aborted Then
                Application.Exit()
                Return
            ElseIf mailer.IsConnected Then
                ' Drops a connection left open by the failure so the next click starts from a
                ' fresh connection.
                Try
                    mailer.Disconnect()
                Catch ex2 As MailBeeException
                    MessageBox.Show(ex2.Message, "Error")
                End Try
            End If

            labelStatus.Text = "Failed"
            MessageBox.Show(ex.Message, "Error")
            If TypeOf ex Is MailBeeConnectionException Then
                MessageBox.Show("Typical reason is blocked SMTP port. The port may be blocked by" + vbCrLf + _
                "firewall, antispam or antivirus software installed on your system or your ISP's network.")
            End If
        Finally
            If Not Me.aborted Then
                UnlockControls()
            End If
        End Try

    End Sub

    Private Async Sub buttonAddAttach_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not InitializeMailBee() Then
            Return
        End If

        Dim fileDialog As New OpenFileDialog
        If fileDialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' Attachments accumulate on the message across clicks; the list box shows only the file
        ' name of each one.
        Await mailer.Message.Attachments.AddAsync(fileDialog.FileName)
        listBoxAttachs.Items.Add(Path.GetFileName(fileDialog.FileName))

    End Sub

    Private Async Sub buttonLoadBody_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not InitializeMailBee() Then
            Return
        End If

        Dim fileDialog As New OpenFileDialog
        If fileDialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        ' Avoid duplicating attachments
        mailer.Message.Attachments.Clear()
        ' This also discards files added through buttonAddAttach, because the HTML import below
        ' adds its embedded files to the same collection.
        listBoxAttachs.Items.Clear()

        If checkBoxHtml.Checked Then

            ' Load HTML body together with its embedded files.
            Await mailer.Message.LoadBodyTextAsync( _
            fileDialog.FileName, _
            MessageBodyType.Html, _
            System.Text.Encoding.Default, _
            ImportBodyOptions.ImportEmbeddedFiles)

            ' Display embedded attachments if any.
            For Each att As MailBee.Mime.Attachment In mailer.Message.Attachments
                ' Right after the clear and import, every attachment in the collection came from
                ' the HTML file.
                listBoxAttachs.Items.Add(att.Filename & " (Embedded in the body)")
            Next

            ' Display imported HTML content
            textBoxBody.Text = mailer.Message.BodyHtmlText

        Else

            ' Load a plaintext body and display it in textBoxBody.
            Await mailer.Message.LoadBodyTextAsync( _
            fileDialog.FileName, _
            MessageBodyType.PlainText)
            ' In plain-text mode the attachment list stays empty after this load.
            textBoxBody.Text = mailer.Message.BodyPlainText

        End If

    End Sub

End Class
