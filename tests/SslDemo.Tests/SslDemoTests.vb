Imports MimeKit
Imports TestSupport
Imports Xunit

Public Class SslDemoTests
    Public Sub New()
        ' The trial key is stored before the global key is blanked, so a fallback key exists.
        TrialKey.Ensure()
        ' As at a program start: no key typed yet, so the stored one counts.
        MailBee.Global.LicenseKey = ""
    End Sub

    Private Shared Sub SetText(form As FormMain, name As String, text As String)
        Ui.Find(Of TextBox)(form, name).Text = text
    End Sub

    Private Shared Sub Check(form As FormMain, name As String, value As Boolean)
        Ui.Find(Of CheckBox)(form, name).Checked = value
    End Sub

    ''' <summary>
    ''' A self-signed localhost certificate gives two messages first: its description, with the
    ''' expiry left open by .+, and the UntrustedRoot reason.
    ''' </summary>
    Private Shared Sub AssertCertificateShown(messages As IEnumerable(Of String))
        Assert.Matches("^Server certificate issued to ""localhost"" by ""localhost"" and expires at .+\.$", messages(0))
        Assert.Equal("Server certificate is invalid because: UntrustedRoot.", messages(1))
    End Sub

    ' Sends from the form: 465 with TLS on connect, or 25 with STARTTLS; with or without login.
    Private Shared Sub Send(form As FormMain, subject As String, startTls As Boolean, auth As Boolean)
        ' The port is left to the form; SendsOverTls checks the port the form chose.
        SetText(form, "textBoxSmtpServer", "localhost")
        Check(form, "checkBoxTLSOverSmtp", startTls)
        Check(form, "checkBoxUseSmtpAuth", auth)
        SetText(form, "textBoxSmtpUserName", User)
        SetText(form, "textBoxSmtpPassword", "secret")
        SetText(form, "textBoxSmtpFrom", "ann@security.test")
        SetText(form, "textBoxSmtpTo", User)
        SetText(form, "textBoxSmtpSubject", subject)
        SetText(form, "textBoxSmtpBody", "Hello over TLS")
        Ui.Find(Of Button)(form, "buttonSend").PerformClick()
        ' Certificate messages can come before the result, so the wait skips them and ends on the
        ' first other message.
        Ui.WaitUntil(Function() Ui.Messages.Any(Function(m) Not m.StartsWith("Server certificate")))
    End Sub

    <Theory, InlineData(False, False), InlineData(True, True)>
    Public Sub SendsOverTls(startTls As Boolean, auth As Boolean)
        Ui.Run(
            Sub()
                Fill()
                Using form As New FormMain()
                    form.Show()
                    ' Booleans concatenate as text, so the subject is, for example, "Sent
                    ' FalseFalse" or "Sent TrueTrue".
                    Send(form, "Sent " & startTls & auth, startTls, auth)
                    ' STARTTLS leads to port 25, and TLS on connect to port 465.
                    Assert.Equal(If(startTls, "25", "465"), Ui.Find(Of TextBox)(form, "textBoxSmtpPort").Text)
                    ' With the powerup box unchecked, no certificate messages are shown; the
                    ' result is the only message.
                    Assert.Equal({"Send process has been completed."}, Ui.Messages)
                    Dim got As MimeMessage = Arrived("Sent " & startTls & auth)
                    Assert.Equal("ann@security.test", got.From.Mailboxes.Single().Address)
                    Assert.Equal("Hello over TLS", got.TextBody.Trim())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AWrongKeyIsRefusedThenASendWithTheKeyBoxEmptyArrives()
        Ui.Run(
            Sub()
                Fill()
                Using form As New FormMain()
                    form.Show()
                    ' A typed key takes precedence and this one is rejected, so nothing is sent.
                    SetText(form, "textBoxLicenseKey", "MN110-0123456789ABCDEF0123456789AB-CDEF")
                    Send(form, "Wrong key", False, False)
                    Assert.Equal({"The license key is invalid."}, Ui.Messages)
                    Ui.Messages.Clear()
                    ' An empty key box falls back to the stored key, which the constructor left in
                    ' effect by blanking the global key.
                    SetText(form, "textBoxLicenseKey", "")
                    Send(form, "After the wrong key", False, False)
                    Assert.Equal({"Send process has been completed."}, Ui.Messages)
                    Assert.Equal("Hello over TLS", Arrived("After the wrong key").TextBody.Trim())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SendShowsTheServerCertificate()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Check(form, "checkBoxUsePowerup", True)
                    Send(form, "Certificate", False, False)
                    AssertCertificateShown(Ui.Messages)
                    ' The result comes third, after the two certificate messages.
                    Assert.Equal("Send process has been completed.", Ui.Messages(2))
                End Using
            End Sub)
    End Sub

    ' The last message over POP3 or IMAP, with TLS on connect or STARTTLS (then with the certificate shown).
    <Theory, InlineData(True, False), InlineData(True, True), InlineData(False, False), InlineData(False, True)>
    Public Sub GetsTheLastMessage(pop3 As Boolean, startTls As Boolean)
        Ui.Run(
            Sub()
                ' Two messages are stored; only the later one, "Last", must be shown.
                Fill(Message("First"), Message("Last"))
                Using form As New FormMain()
                    form.Show()
                    Ui.Find(Of RadioButton)(form, If(pop3, "radioButtonPop3", "radioButtonImap")).Checked = True
                    Check(form, "checkBoxTLSOverPop3Imap", startTls)
                    ' The powerup box follows startTls, so certificate messages appear only in the
                    ' STARTTLS cases, matching the check below.
                    Check(form, "checkBoxUsePowerup", startTls)
                    SetText(form, "textBoxIncomingMailServer", "localhost")
                    SetText(form, "textBoxIncomingMailUserName", User)
                    SetText(form, "textBoxIncomingMailPassword", "secret")
                    Ui.Find(Of Button)(form, "buttonGetLastEmail").PerformClick()
                    ' The wait also ends on more than two messages: two certificate messages plus
                    ' an error make three, so a failure cannot hang the test.
                    Ui.WaitUntil(Function() Ui.Find(Of TextBox)(form, "textBoxIncomingMailSubject").Text <> "" OrElse Ui.Messages.Count > 2)
                    ' Worked ports: POP3 gives 110 with STARTTLS and 995 without it; IMAP gives
                    ' 143 and 993.
                    Assert.Equal(If(pop3, If(startTls, "110", "995"), If(startTls, "143", "993")), Ui.Find(Of TextBox)(form, "textBoxIncomingMailPort").Text)
                    Assert.Equal({"""Ann"" <ann@security.test>", User, "Last", "Body of Last"},
                        {"From", "To", "Subject", "Body"}.Select(Function(n) Ui.Find(Of TextBox)(form, "textBoxIncomingMail" & n).Text.TrimEnd()))
                    If startTls Then AssertCertificateShown(Ui.Messages) Else Assert.Empty(Ui.Messages)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ABadPortOrNoServerIsReported()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    ' "99x" is not a number, so the first click reports a format error; the port
                    ' is then fixed and the server emptied to reach the empty-server check.
                    SetText(form, "textBoxIncomingMailPort", "99x")
                    Ui.Find(Of Button)(form, "buttonGetLastEmail").PerformClick()
                    Ui.WaitUntil(Function() Ui.Messages.Count = 1)
                    SetText(form, "textBoxIncomingMailPort", "995")
                    SetText(form, "textBoxIncomingMailServer", "")
                    Ui.Find(Of Button)(form, "buttonGetLastEmail").PerformClick()
                    Ui.WaitUntil(Function() Ui.Messages.Count = 2)
                    Assert.Equal({"Input string was not in a correct format.", "Server name is empty."}, Ui.Messages)
                End Using
            End Sub)
    End Sub
End Class
