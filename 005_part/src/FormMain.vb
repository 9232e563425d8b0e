Imports MailBee
Imports MailBee.Mime
Imports MailBee.ImapMail

''' <summary>
''' Main form class.
''' </summary>
Public Class FormMain

    ''' <summary>
    ''' Initializes a new instance of <seealso cref="FormMain"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Imap Object "

    ''' <summary>
    ''' Imap object which is used to implement all application logic with IMAP mail.
    ''' </summary>
    Private imp As Imap = Nothing

#End Region

#Region " Private fields "

    Private msg As Message

#End Region

#Region " Application UI "

    ''' <summary>
    ''' Main entry point of application.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New FormMain())
    End Sub

    ''' <summary>
    ''' Implements Buttom "Display Last Message" action
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub buttonLastMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonLastMessage.Click
        If Not InitializeMailBee() Then
            Return
        End If

        If textBoxImapServer.Text.Length = 0 Then
            textBoxImapServer.Text = "localhost"
        End If

        ' Cleared before connecting so that after an error or an empty inbox the boxes never show
        ' the previous message.
        textBoxFrom.Text = ""
        textBoxTo.Text = ""
        textBoxSubject.Text = ""
        textBoxBody.Text = ""
        textBoxAttachments.Text = ""

        Try
            ' Connect
            imp.Connect(textBoxImapServer.Text, 143)

            ' Unchecked forces Regular login; checked leaves the method choice to the library.
            If checkBoxTrySecureAuth.Checked Then
                ' Authenticate
                imp.Login(textBoxImapUserName.Text, textBoxImapPassword.Text)
            Else
                ' Authenticate
                imp.Login(textBoxImapUserName.Text, textBoxImapPassword.Text, AuthenticationMethods.Regular)
            End If


            'Select Inbox folder
            If imp.SelectFolder("Inbox") Then
                ' Messages are numbered from 1, so MessageCount is the newest: with 5 messages,
                ' message 5 is downloaded.
                If imp.MessageCount > 0 Then
                    ' download the last message from a folder (messages are indexed from 1
                    ' to MessageCount)
                    Dim msg As MailMessage = imp.DownloadEntireMessage(imp.MessageCount, False)

                    ' To disable auto HTML-to-text conversion
                    msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.Never

                    textBoxFrom.Text = msg.From.AsString
                    textBoxTo.Text = msg.To.AsString
                    textBoxSubject.Text = msg.Subject
                    textBoxBody.Text = msg.BodyPlainText
                    textBoxAttachments.Text = ""

                    ' Enumerate attachments
                    For Each attach As Mime.Attachment In msg.Attachments
                        ' Each name gets a trailing separator, e.g. "a.txt; b.pdf; ".
                        textBoxAttachments.Text = textBoxAttachments.Text & attach.Filename & "; "
                    Next
                Else
                    MessageBox.Show("Inbox is empty")
                End If
            End If

            ' Close connection with the server
            imp.Disconnect()
        Catch ex As MailBeeException
            MessageBox.Show(ex.Message, "Error")
            ' The error may come from Connect itself, so Disconnect is called only when a
            ' connection exists.
            If imp.IsConnected Then
                imp.Disconnect()
            End If
        End Try
    End Sub

#End Region

#Region " Initialization "

    ''' <summary>
    ''' Initializes <seealso cref="MailBee"/> environment.
    ''' </summary>
    ''' <returns><b>True</b> - in succes case, otherwise <b>False</b>.</returns>
    Private Function InitializeMailBee() As Boolean
        ' The Imap object is created once and kept, so the licence key is read only on the first
        ' successful click; later edits to that box have no effect. A failure leaves imp as
        ' Nothing, so the next click tries again.
        If imp Is Nothing Then
            Try
                ' Setting license key.
                MailBee.Global.LicenseKey = textBoxLicenseKey.Text

                ' Initialize object for work with IMAP.
                imp = New Imap
            Catch x As MailBeeException
                MessageBox.Show(x.Message, "Error")
                Return False
            End Try
        End If

        Return True
    End Function

#End Region

End Class
