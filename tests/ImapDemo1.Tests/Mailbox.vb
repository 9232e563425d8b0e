Imports MailKit
Imports MailKit.Net.Imap
Imports MimeKit

' The Inbox of user4, filled and read over IMAP (it is also the account's POP3 mailbox).
Friend Module Mailbox
    Public Const User As String = "user4@security.test"

    Public Function Message(subject As String, Optional attachment As String = Nothing) As MimeMessage
        Dim m As New MimeMessage()
        m.From.Add(New MailboxAddress("Ann", "ann@security.test"))
        m.To.Add(MailboxAddress.Parse(User))
        m.Subject = subject
        m.Date = New DateTimeOffset(2026, 12, 1, 10, 0, 0, TimeSpan.Zero)
        Dim builder As New BodyBuilder With {.TextBody = "Body of " & subject}
        If attachment IsNot Nothing Then builder.Attachments.Add(attachment, System.Text.Encoding.ASCII.GetBytes("some notes"))
        m.Body = builder.ToMessageBody()
        Return m
    End Function

    Private Function Open() As ImapClient
        Dim client As New ImapClient()
        client.Connect("localhost", 143, MailKit.Security.SecureSocketOptions.None)
        client.Authenticate(User, "secret")
        client.Inbox.Open(FolderAccess.ReadWrite)
        Return client
    End Function

    ' Empties the Inbox and appends the messages in order.
    Public Sub Fill(ParamArray messages As MimeMessage())
        Using client As ImapClient = Open()
            If client.Inbox.Count > 0 Then
                client.Inbox.AddFlags(UniqueIdRange.All, MessageFlags.Deleted, True)
                client.Inbox.Expunge()
            End If
            For Each m As MimeMessage In messages
                client.Inbox.Append(m)
            Next
            client.Disconnect(True)
        End Using
    End Sub

    ' Waits for a message with this subject to arrive in the Inbox.
    Public Function Arrived(subject As String) As MimeMessage
        For i As Integer = 1 To 100
            Using client As ImapClient = Open()
                For n As Integer = 0 To client.Inbox.Count - 1
                    Dim m As MimeMessage = client.Inbox.GetMessage(n)
                    If m.Subject = subject Then Return m
                Next
            End Using
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function
End Module
