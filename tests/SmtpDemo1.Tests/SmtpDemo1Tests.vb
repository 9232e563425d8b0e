Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports MimeKit

''' <summary>
''' The constructor empties the mailboxes of user1 to user3 before every test, so Arrived only sees
''' mail sent by this test.
''' </summary>
Public Class SmtpDemo1Tests
    ''' <summary>
    ''' The exact status text a successful send shows.
    ''' </summary>
    Const Sent As String = "The message was sent successfully"

    Public Sub New()
        TrialKey.Ensure()
        Mailbox.Clear()
    End Sub

    ' Fills the form to send from user1 to the given address with a new subject; returns it.
    Private Shared Function Fill(form As FormMain, server As String, toAddress As String) As String
        form.Show()
        Dim subject = "001 " & Guid.NewGuid().ToString()
        Ui.Find(Of TextBox)(form, "textBoxFrom").Text = "user1@security.test"
        Ui.Find(Of TextBox)(form, "textBoxTo").Text = toAddress
        Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject
        Ui.Find(Of TextBox)(form, "textBoxBody").Text = "Body of " & subject
        Ui.Find(Of TextBox)(form, "textBoxSmtpServer").Text = server
        Return subject
    End Function

    ''' <summary>
    ''' The tests read Ui.Messages right after this click, so sending is expected to be finished
    ''' when it returns.
    ''' </summary>
    Private Shared Sub Send(form As FormMain)
        Ui.Find(Of Button)(form, "buttonSendMail").PerformClick()
    End Sub

    <Fact>
    Public Sub SendsThroughTheRelayWithAuthentication()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       Ui.Find(Of CheckBox)(form, "checkBoxUseAuth").Checked = True
                       Ui.Find(Of TextBox)(form, "textBoxSmtpUserName").Text = "user1@security.test"
                       Ui.Find(Of TextBox)(form, "textBoxSmtpPassword").Text = "secret"
                       Send(form)
                       Assert.Equal({Sent}, Ui.Messages)
                       ' TrimEnd removes a trailing line break from the body.
                       Assert.Equal("Body of " & subject, Mailbox.Arrived("user2", subject).TextBody.TrimEnd())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AuthenticatesWithARelayThatOffersOnlyPlainAndLogin()
        ' A scripted relay that accepts one connection. EHLO gets a two-line reply offering only
        ' PLAIN and LOGIN, the AUTH line is recorded, DATA swallows lines up to ".", QUIT gets 221
        ' and every other line gets 250.
        Dim relay As New TcpListener(IPAddress.Parse("127.0.0.4"), 25)
        relay.Start()
        Dim auth As String = Nothing
        Task.Run(Sub()
                     Using client = relay.AcceptTcpClient(), reader As New StreamReader(client.GetStream()), writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                         writer.WriteLine("220 relay")
                         Dim line = reader.ReadLine()
                         While line IsNot Nothing
                             If line.StartsWith("EHLO") Then
                                 writer.WriteLine("250-relay" & vbCrLf & "250 AUTH PLAIN LOGIN")
                             ElseIf line.StartsWith("AUTH") Then
                                 auth = line : writer.WriteLine("235 ok")
                             ElseIf line = "DATA" Then
                                 writer.WriteLine("354 go on")
                                 Do : line = reader.ReadLine() : Loop Until line = "."
                                 writer.WriteLine("250 ok")
                             Else
                                 writer.WriteLine(If(line = "QUIT", "221 bye", "250 ok"))
                             End If
                             line = reader.ReadLine()
                         End While
                     End Using
                 End Sub)
        Try
            Ui.Run(Sub()
                       Using form As New FormMain()
                           Fill(form, "127.0.0.4", "user2@security.test")
                           Ui.Find(Of CheckBox)(form, "checkBoxUseAuth").Checked = True
                           Ui.Find(Of TextBox)(form, "textBoxSmtpUserName").Text = "user1@security.test"
                           Ui.Find(Of TextBox)(form, "textBoxSmtpPassword").Text = "secret"
                           Send(form)
                           Assert.Equal({Sent}, Ui.Messages)
                           ' Of the two offered methods, the program must pick PLAIN.
                           Assert.StartsWith("AUTH PLAIN", auth)
                       End Using
                   End Sub)
        Finally
            ' Frees the port even when an assertion fails.
            relay.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SendsThroughTheRelayWithoutAuthentication()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       Send(form)
                       ' Without authentication, the warning comes first and the success text
                       ' second.
                       Assert.Equal({"SMTP authentication is not used. In this mode, most mail servers will allow sending to local recipients only.", Sent}, Ui.Messages)
                       Assert.NotNull(Mailbox.Arrived("user2", subject))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SendsThroughTheMxOfTheRecipientDomain()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       ' An empty server box sends through the MX of the recipient's domain, after
                       ' a message starting with the hint.
                       Dim subject = Fill(form, "", "user3@security.test")
                       Send(form)
                       Assert.StartsWith("No SMTP relay server specified", Ui.Messages(0))
                       Assert.Equal(Sent, Ui.Messages(1))
                       Assert.NotNull(Mailbox.Arrived("user3", subject))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ADomainWithoutMxFails()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Fill(form, "", "user1@nomx.test")
                       Send(form)
                       ' Skip(1) drops the hint shown for the empty server box; the only other
                       ' message must be this error.
                       Assert.Equal({"The domain nomx.test has no MX record."}, Ui.Messages.Skip(1))
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Three sends from one form check that each message carries only its own kind of body, so the
    ''' HTML setting does not stick between sends.
    ''' </summary>
    <Fact>
    Public Sub SendsPlainThenHtmlThenPlainWithoutTheOtherBody()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       Send(form)
                       Assert.Null(Mailbox.Arrived("user2", subject).HtmlBody)

                       Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject & " html"
                       Ui.Find(Of TextBox)(form, "textBoxBody").Text = "<p>Hello <b>HTML</b></p>"
                       Ui.Find(Of CheckBox)(form, "checkBoxHTML").Checked = True
                       Send(form)
                       Dim m = Mailbox.Arrived("user2", subject & " html")
                       Assert.Equal("<p>Hello <b>HTML</b></p>", m.HtmlBody.TrimEnd())
                       Assert.Null(m.TextBody)

                       Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject & " plain"
                       Ui.Find(Of TextBox)(form, "textBoxBody").Text = "Hello"
                       Ui.Find(Of CheckBox)(form, "checkBoxHTML").Checked = False
                       Send(form)
                       m = Mailbox.Arrived("user2", subject & " plain")
                       Assert.Equal("Hello", m.TextBody.TrimEnd())
                       Assert.Null(m.HtmlBody)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AttachesTwoFilesThenRemovesAll()
        Ui.Run(Sub()
                   Dim a = Path.Combine(Path.GetTempPath(), "i3-one.txt"), b = Path.Combine(Path.GetTempPath(), "i3-two.csv")
                   File.WriteAllText(a, "first file")
                   File.WriteAllText(b, "x,y")
                   Using form As New FormMain()
                       Dim subject = Fill(form, "127.0.0.1", "user2@security.test")
                       ' Each path is queued just before its click so that it answers the file
                       ' dialog that click opens. The list shows only the file names.
                       Ui.Files.Enqueue(a)
                       Ui.Find(Of Button)(form, "buttonAddAttach").PerformClick()
                       Ui.Files.Enqueue(b)
                       Ui.Find(Of Button)(form, "buttonAddAttach").PerformClick()
                       Dim list = Ui.Find(Of ListBox)(form, "listBoxAttachs")
                       Assert.Equal({"i3-one.txt", "i3-two.csv"}, list.Items.Cast(Of String)())
                       Send(form)
                       Dim m = Mailbox.Arrived("user2", subject)
                       ' Attachments arrive in the order they were added.
                       Assert.Equal({"i3-one.txt", "i3-two.csv"}, m.Attachments.Select(Function(p) p.ContentDisposition.FileName))
                       ' The .txt attachment is read as a TextPart.
                       Assert.Equal("first file", CType(m.Attachments.First(), TextPart).Text)

                       ' After clearing the list, a second send with a new subject must carry no
                       ' attachments.
                       Ui.Find(Of Button)(form, "buttonClearAttachmentsList").PerformClick()
                       Assert.Empty(list.Items)
                       Ui.Find(Of TextBox)(form, "textBoxSubject").Text = subject & " again"
                       Send(form)
                       Assert.Empty(Mailbox.Arrived("user2", subject & " again").Attachments)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AWrongLicenceKeyGivesTheLicenceError()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Fill(form, "127.0.0.1", "user2@security.test")
                       Ui.Find(Of TextBox)(form, "textBoxKey").Text = "MN110-0123456789ABCDEF0123456789AB-CDEF"
                       Send(form)
                       Assert.Equal({"The license key is invalid."}, Ui.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AClosedPortGivesTheConnectionErrorAndTheHint()
        Ui.Run(Sub()
                   Using form As New FormMain()
                       Fill(form, "127.0.0.2", "user2@security.test")
                       Send(form)
                       ' Authentication is off here, so Messages(0) is the warning about it and
                       ' the connection error follows at index 1.
                       Assert.StartsWith("Could not connect to 127.0.0.2:25.", Ui.Messages(1))
                       Assert.StartsWith("Typical reason is blocked SMTP port.", Ui.Messages(2))
                   End Using
               End Sub)
    End Sub
End Class
