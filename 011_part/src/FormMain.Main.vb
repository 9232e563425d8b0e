Imports MailBee

Partial Public Class FormMain
    Private mailer As MailBee.SmtpMail.Smtp

    ' The methods in the order of comboBoxAuthMethod's items.
    Private authMethodArray() As AuthenticationMethods = New AuthenticationMethods() { _
        AuthenticationMethods.None, _
        AuthenticationMethods.Regular, _
        AuthenticationMethods.SaslPlain, _
        AuthenticationMethods.SaslCramMD5, _
        AuthenticationMethods.Auto}

    Private msgsToSend As Integer

    ' Set when the window is closed during a send; the send's error path then exits.
    Private aborted As Boolean

    ''' <summary>
    ''' Windows Forms and OpenFileDialog need a single-threaded apartment.
    ''' </summary>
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

        ' No authentication until the user picks a method.
        comboBoxAuthMethod.SelectedIndex = 0

        ' The handlers in FormMain.vb have no Handles clause.
        AddHandler buttonSendMail.Click, AddressOf buttonSendMail_Click
        AddHandler buttonAddAttach.Click, AddressOf buttonAddAttach_Click
        AddHandler buttonLoadBody.Click, AddressOf buttonLoadBody_Click
    End Sub

    Private Sub buttonClearAttachmentsList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonClearAttachmentsList.Click

        ' If mailer not initialized, initialize
        If Not InitializeMailBee() Then
            Return
        End If

        ' Clear both together so the list shows what will be sent.
        mailer.Message.Attachments.Clear()
        listBoxAttachs.Items.Clear()

    End Sub

    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' A send is running while its button is locked: abort it and let its error path exit.
        If Not aborted AndAlso Not mailer Is Nothing AndAlso Not buttonSendMail.Enabled Then
            aborted = True
            e.Cancel = True
            mailer.Abort()
        End If

    End Sub

    Private Sub UnlockControls()
        buttonAddAttach.Enabled = True
        buttonClearAttachmentsList.Enabled = True
        buttonLoadBody.Enabled = True
        buttonSendMail.Enabled = True
    End Sub

    ''' <summary>
    ''' Creates the shared Smtp object on first use only. Later calls return True without reading
    ''' the key box, so editing the key afterwards has no effect.
    ''' </summary>
    Private Function InitializeMailBee() As Boolean
        ' Try to initialize object
        If mailer Is Nothing Then
            Try
                ' The key must be set before the constructor runs. If it throws, mailer stays
                ' Nothing and the next click retries with the current key.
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
