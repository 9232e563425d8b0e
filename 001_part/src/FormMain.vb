' A Windows Forms window that composes and sends one e-mail through a single MailBee Smtp object
' held in the mailer field and created on first need. Each button handler first calls
' InitializeMailBee, which sets the library license key from the form and builds that object once.
' Attachment buttons add to or clear the shared message while the list box shows file names. The
' send handler then rebuilds servers, addresses, subject and body before sending.
Imports System.ComponentModel
Imports System.IO
Imports MailBee
Imports MailBee.SmtpMail

Public Class FormMain
    ''' <summary>
    ''' Stays Nothing until InitializeMailBee succeeds; after that the same object, including its
    ''' attachments, is reused for every send.
    ''' </summary>
    Private mailer As MailBee.SmtpMail.Smtp

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New FormMain())
    End Sub

    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support.
        '
        InitializeComponent()
    End Sub

    Private Sub buttonSendMail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSendMail.Click

        ' If mailer not initialized, initialize
        If Not InitializeMailBee() Then
            Return
        End If

        ' Since MailBee.NET object uses exceptions to report errors, 
        ' all subsequent interaction with MailBee.NET object must be in the try block
        Try

            ' Clear the lists
            mailer.DnsServers.Clear()
            ' Cleared on every send so that servers added on an earlier click do not pile up in
            ' the reused object.
            mailer.SmtpServers.Clear()

            ' Add server to the list
            If textBoxSmtpServer.Text.Length = 0 Then
                MessageBox.Show("No SMTP relay server specified, will attempt to send via DNS MX lookup. If " + _
                    "your host does not have all the DNS records set, anti-spam software on the receipient e-mail server may reject your e-mail.")
                ' With no relay given, DNS servers are autodetected so the recipient's mail
                ' exchangers can be looked up directly.
                mailer.DnsServers.Autodetect()
            Else
                If checkBoxUseAuth.Checked Then
                    ' Several SASL methods are passed as one combined bit mask rather than a
                    ' single choice.
                    mailer.SmtpServers.Add(textBoxSmtpServer.Text, textBoxSmtpUserName.Text, _
                        textBoxSmtpPassword.Text, AuthenticationMethods.SaslCramMD5 Or AuthenticationMethods.SaslNtlm Or _
                        AuthenticationMethods.SaslLogin Or AuthenticationMethods.SaslPlain)
                Else
                    MessageBox.Show("SMTP authentication is not used. In this mode, most mail servers will allow sending to local recipients only.")
                    mailer.SmtpServers.Add(textBoxSmtpServer.Text)
                End If
            End If

            ' Set from/to/subject
            mailer.From.AsString = textBoxFrom.Text
            mailer.To.AsString = textBoxTo.Text
            mailer.Subject = textBoxSubject.Text

            ' Set message
            If checkBoxHTML.Checked Then
                ' One body is filled and the other emptied, so text from the other mode on a
                ' previous send does not linger.
                mailer.Message.BodyPlainText = String.Empty
                mailer.Message.BodyHtmlText = textBoxBody.Text
            Else
                mailer.Message.BodyPlainText = textBoxBody.Text
                mailer.Message.BodyHtmlText = String.Empty
            End If

            ' Send it
            If mailer.Send() Then
                MessageBox.Show("The message was sent successfully")
            End If

        Catch ex As MailBeeException

            ' Something went wrong                
            MessageBox.Show(ex.Message, "Error")

            ' Connection failures get an extra hint after the generic error message.
            If TypeOf ex Is MailBeeConnectionException Then
                MessageBox.Show("Typical reason is blocked SMTP port. The port may be blocked by firewall, antispam or antivirus software installed on your system or your ISP's network.")
            End If

            Return

        End Try

    End Sub

    Private Sub buttonAddAttach_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonAddAttach.Click

        ' If mailer not initialized, initialize
        If Not InitializeMailBee() Then
            Return
        End If

        ' Show OpenFileDialog
        Dim Dlg As New OpenFileDialog
        If Dlg.ShowDialog = DialogResult.OK Then
            ' The full path goes to the message and only the file name to the list box;
            ' attachments stay on the message across sends until cleared.
            mailer.Message.Attachments.Add(Dlg.FileName)
            listBoxAttachs.Items.Add(Path.GetFileName(Dlg.FileName))
        End If

    End Sub

    Private Sub buttonClearAttachmentsList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonClearAttachmentsList.Click

        ' If mailer not initialized, initialize
        If Not InitializeMailBee() Then
            Return
        End If

        ' Clearing both keeps the list box in step with the message's attachments.
        mailer.Message.Attachments.Clear()
        listBoxAttachs.Items.Clear()

    End Sub

    Private Sub checkBoxUseAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBoxUseAuth.CheckedChanged

        ' The credential boxes are usable only while authentication is ticked, matching the send
        ' handler, which reads them only then.
        textBoxSmtpUserName.Enabled = checkBoxUseAuth.Checked
        textBoxSmtpPassword.Enabled = checkBoxUseAuth.Checked

    End Sub

    Private Function InitializeMailBee() As Boolean
        ' Try to initialize object
        If mailer Is Nothing Then
            Try
                ' The key is set before Smtp is constructed. If construction fails, mailer stays
                ' Nothing, so the next click retries with whatever key is then in the box.
                MailBee.Global.LicenseKey = textBoxKey.Text
                mailer = New MailBee.SmtpMail.Smtp()
            Catch ex As MailBee.MailBeeException
                MessageBox.Show(ex.Message, "Error")
                Return False
            End Try
        End If
        Return True
    End Function

End Class
