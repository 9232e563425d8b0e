Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports MimeKit

Public Class SmtpDemo2Tests
    Const Sent As String = "The message was sent successfully"

    Public Sub New()
        TrialKey.Ensure()
        Mailbox.Clear()
    End Sub

    ' Fills the form to send from user1 to the given address with a new subject; returns it.
    Private Shared Function Fill(form As FormMain, server As String, toAddress As String) As String
        form.Show()
        ' The GUID makes each subject unique, so Mailbox.Arrived finds only the message sent in
        ' this call.
        Dim subject = "011 " & Guid.NewGuid().ToString()
        Ui.Find(Of TextBox)(form, "textBoxFrom").Text = "user1@security.test"
        Ui.Find(Of TextBox)(form, "textBoxTo").Text = toAddress
        Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject
        Ui.Find(Of TextBox)(form, "textBoxBody").Text = "Body of " & subject
        Ui.Find(Of TextBox)(form, "textBoxSmtpServer").Text = server
        Return subject
    End Function

    ' Clicks a button whose handler awaits, and waits until the buttons are unlocked again.
    Private Shared Sub Click(form As FormMain, button As String)
        Ui.Find(Of Button)(form, button).PerformClick()
        ' The wait ends only when both buttons are enabled again, so the next step never acts
        ' while the clicked handler is still running.
        Ui.WaitUntil(Function() Ui.Find(Of Button)(form, "buttonSendMail").Enabled AndAlso Ui.Find(Of Button)(form, "buttonLoadBody").Enabled)
    End Sub

    ''' <summary>
    ''' Returns the last message shown during the send, which is its result; earlier notes stay in
    ''' Ui.Messages, so callers can read them by index.
    ''' </summary>
    Private Shared Function Send(form As FormMain) As String
        ' The count is taken before the click, so the wait needs a new message and cannot end on
        ' one left from an earlier send.
        Dim count = Ui.Messages.Count
        Ui.Find(Of Button)(form, "buttonSendMail").PerformClick()
        Ui.WaitUntil(Function() Ui.Find(Of Button)(form, "buttonSendMail").Enabled AndAlso Ui.Messages.Count > count)
        Return Ui.Messages.Last()
    End Function

    <Theory>
    <InlineData(0)>
    <InlineData(3)>
    Public Sub SendsToToCcAndBccWithAndWithoutAuthAndListsTheRefused(choice As Integer)
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user1@security.test")
                       Ui.Find(Of TextBox)(form, "textBoxCc").Text = "user2@security.test"
                       ' There is no mailbox for nouser, so that recipient is refused; the other
                       ' three still get the message, and the result lists only the refused one.
                       Ui.Find(Of TextBox)(form, "textBoxBcc").Text = "user3@security.test, nouser@security.test"
                       Ui.Find(Of TextBox)(form, "textBoxSmtpUserName").Text = "user1@security.test"
                       Ui.Find(Of TextBox)(form, "textBoxSmtpPassword").Text = "secret"
                       ' The two indexes chosen by the theory lead to different message counts:
                       ' with 0 a second message comes before the result, with 3 the result is the
                       ' only one.
                       Ui.Find(Of ComboBox)(form, "comboBoxAuthMethod").SelectedIndex = choice
                       Assert.Equal("The message was sent successfully to at least one recipient." & vbCrLf &
                                    "However, it could not have been delivered to the following recipients:" & vbCrLf &
                                    "nouser@security.test", Send(form))
                       Assert.Equal(If(choice = 0, 2, 1), Ui.Messages.Count)
                       Assert.Equal("Ready", Ui.Find(Of Label)(form, "labelStatus").Text)
                       Dim m = Mailbox.Arrived("user1", subject)
                       ' The Cc header stays in the arrived message, but Bcc is stripped from the
                       ' headers even though user3 still receives it.
                       Assert.Equal("user2@security.test", m.Cc.ToString())
                       Assert.Empty(m.Bcc)
                       Assert.NotNull(Mailbox.Arrived("user2", subject))
                       Assert.NotNull(Mailbox.Arrived("user3", subject))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SendsThroughTheMxOfTheRecipientDomain()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       ' With no relay server given, the recipient domain's MX is used; a note
                       ' about this is shown first, then the plain success result.
                       Dim subject = Fill(form, "", "user2@security.test")
                       Assert.Equal(Sent, Send(form))
                       ' Index 0 is the note, because Send returns the last message.
                       Assert.StartsWith("No SMTP relay server specified", Ui.Messages(0))
                       Assert.NotNull(Mailbox.Arrived("user2", subject))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SendsHtmlThenPlainWithoutTheOtherBody()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Dim subject = Fill(form, "", "user2@security.test")
                       Ui.Find(Of TextBox)(form, "textBoxBody").Text = "<p>Hello</p>"
                       Ui.Find(Of CheckBox)(form, "checkBoxHtml").Checked = True
                       ' The returned text is ignored here; delivery is checked through the
                       ' mailbox instead.
                       Send(form)
                       Dim html = Mailbox.Arrived("user2", subject)
                       Assert.Equal("<p>Hello</p>", html.HtmlBody.TrimEnd())
                       ' An HTML-only send carries no text body, and the plain send after it
                       ' carries no HTML body.
                       Assert.Null(html.TextBody)

                       ' The same form is reused; a changed subject lets the second arrival be
                       ' told apart from the first.
                       Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject & " plain"
                       Ui.Find(Of TextBox)(form, "textBoxBody").Text = "Hello"
                       Ui.Find(Of CheckBox)(form, "checkBoxHtml").Checked = False
                       Send(form)
                       Dim plain = Mailbox.Arrived("user2", subject & " plain")
                       Assert.Equal("Hello", plain.TextBody.TrimEnd())
                       Assert.Null(plain.HtmlBody)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AttachesAFileThenRemovesAll()
        Ui.Run(Sub()
                   ' A fixed name in the temp folder, overwritten on each run.
                   Dim name = Path.Combine(Path.GetTempPath(), "i3-attached.txt")
                   System.IO.File.WriteAllText(name, "attached")
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       ' The path is queued before the click that asks for a file.
                       Ui.Files.Enqueue(name)
                       Click(form, "buttonAddAttach")
                       Dim list = Ui.Find(Of ListBox)(form, "listBoxAttachs")
                       ' The list may fill after the buttons unlock, so this waits for its single
                       ' item.
                       Ui.WaitUntil(Function() list.Items.Count = 1)
                       Assert.Equal("i3-attached.txt", list.Items(0))
                       Send(form)
                       ' The attachment carries only the file name, not the temp folder path.
                       Assert.Equal({"i3-attached.txt"}, Mailbox.Arrived("user2", subject).Attachments.Select(Function(p) p.ContentDisposition.FileName))
                       ' This is asserted right after the click with no wait, so clearing is
                       ' expected to finish within the click.
                       Ui.Find(Of Button)(form, "buttonClearAttachmentsList").PerformClick()
                       Assert.Empty(list.Items)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub LoadsAPlainBodyFromAFile()
        Ui.Run(Sub()
                   Dim name = Path.Combine(Path.GetTempPath(), "i3-body.txt")
                   System.IO.File.WriteAllText(name, "Plain body" & vbCrLf & "from a file")
                   Using form As New FormMain()
                       form.Show()
                       Ui.Files.Enqueue(name)
                       Click(form, "buttonLoadBody")
                       Dim body = Ui.Find(Of TextBox)(form, "textBoxBody")
                       ' The body may be filled after Click returns, so this waits for any text.
                       Ui.WaitUntil(Function() body.Text.Length > 0)
                       ' The file's CRLF line break is kept as it was in the text box.
                       Assert.Equal("Plain body" & vbCrLf & "from a file", body.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub LoadsAnHtmlBodyWithItsImagesAndSendsThemInline()
        Ui.Run(Sub()
                   Dim dir = Path.Combine(Path.GetTempPath(), "i3-page")
                   Directory.CreateDirectory(dir)
                   ' The image sits next to the page, so the page's relative src resolves to it.
                   System.IO.File.WriteAllBytes(Path.Combine(dir, "pic.png"), {137, 80, 78, 71, 13, 10, 26, 10})
                   System.IO.File.WriteAllText(Path.Combine(dir, "page.html"), "<html><body><img src=""pic.png""><a href=""http://example.test/"">x</a></body></html>")
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       ' HTML mode is set before loading, so the page is taken as an HTML body
                       ' with images.
                       Ui.Find(Of CheckBox)(form, "checkBoxHtml").Checked = True
                       Ui.Files.Enqueue(Path.Combine(dir, "page.html"))
                       Click(form, "buttonLoadBody")
                       Dim list = Ui.Find(Of ListBox)(form, "listBoxAttachs")
                       Ui.WaitUntil(Function() list.Items.Count = 1)
                       ' The image is listed as embedded rather than as a plain attachment, and
                       ' its src in the body is rewritten to a cid reference.
                       Assert.Equal("pic.png (Embedded in the body)", list.Items(0))
                       Assert.Contains("<img src=""cid:", Ui.Find(Of TextBox)(form, "textBoxBody").Text)
                       Send(form)
                       Dim m = Mailbox.Arrived("user2", subject)
                       ' Exactly one part is named pic.png; it must be inline, and its Content-ID
                       ' must match the cid in the HTML, while the link href stays unchanged.
                       Dim image = m.BodyParts.OfType(Of MimePart)().Single(Function(p) p.FileName = "pic.png")
                       Assert.False(image.IsAttachment)
                       Assert.Contains("<img src=""cid:" & image.ContentId & """>", m.HtmlBody)
                       Assert.Contains("href=""http://example.test/""", m.HtmlBody)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AClosedPortFailsAndUnlocksTheButtons()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Fill(form, "127.0.0.2", "user2@security.test")
                       Assert.StartsWith("Typical reason is blocked SMTP port.", Send(form))
                       ' A failure adds two messages: the connect error and then the hint that
                       ' Send returns, hence Count - 2.
                       Assert.StartsWith("Could not connect to 127.0.0.2:25.", Ui.Messages(Ui.Messages.Count - 2))
                       Assert.Equal("Failed", Ui.Find(Of Label)(form, "labelStatus").Text)
                       ' The attach button being enabled shows the form unlocked its buttons after
                       ' the failure.
                       Assert.True(Ui.Find(Of Button)(form, "buttonAddAttach").Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowDuringASendEndsTheProgram()
        ' A server that goes silent after DATA.
        Dim silent As New TcpListener(IPAddress.Parse("127.0.0.3"), 25)
        silent.Start()
        ' Shared between the server task and the UI callback; it turns true once DATA is answered.
        Dim inData As Boolean = False
        Task.Run(Sub()
                     Using client = silent.AcceptTcpClient(), reader As New StreamReader(client.GetStream()), writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                         writer.WriteLine("220 silent")
                         Dim line = reader.ReadLine()
                         While line IsNot Nothing
                             ' After DATA the server answers 354 and then nothing more, so the
                             ' client waits for the end-of-data reply with no end.
                             If line = "DATA" Then writer.WriteLine("354 go on") : inData = True
                             ' Before DATA every command, such as EHLO, MAIL or RCPT, gets 250.
                             If Not inData Then writer.WriteLine("250 ok")
                             ' The loop ends only when the client closes the connection and
                             ' ReadLine returns Nothing.
                             line = reader.ReadLine()
                         End While
                     End Using
                 End Sub)
        ' The program runs from its Main, and its window is closed once the send is in DATA.
        Ui.Run(Sub()
                   ' RunMain starts the program through Main, hands its window to the callback,
                   ' and yields True only if the program ended; otherwise the message is reported.
                   Assert.True(Ui.RunMain(Of FormMain)(AddressOf FormMain.Main,
                                                       Sub(form)
                                                           Fill(form, "127.0.0.3", "user2@security.test")
                                                           Ui.Find(Of Button)(form, "buttonSendMail").PerformClick()
                                                           ' A limit of 30 is given, and the window is closed
                                                           ' only once the send is stuck inside DATA.
                                                           Ui.WaitUntil(Function() inData, 30)
                                                           form.Close()
                                                       End Sub), "The program did not end.")
               End Sub)
        silent.Stop()
    End Sub
End Class
