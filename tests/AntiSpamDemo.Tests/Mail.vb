Imports MailKit
Imports MailKit.Net.Imap
Imports MimeKit

' The dozen test messages: even numbers spam-like, odd ones not; as .EML files, in an IMAP folder
' and in the POP3 mailbox (INBOX) of user6.
Friend Module Mail
    Public Const User As String = "user6@security.test"
    Public ReadOnly Subjects As String() = {
        "Cheap pills online, huge discount", "Minutes of the project meeting",
        "You won the lottery, claim your prize", "Quarterly report draft for review",
        "Casino bonus: free spins today", "Lunch on Friday?",
        "Make money fast from home", "Code review of the parser branch",
        "Replica watches at the lowest price", "Holiday schedule for December",
        "Claim your free gift card now", "Server maintenance window on Sunday"}

    Public Function IsSpam(subject As String) As Boolean
        Return Array.IndexOf(Subjects, subject) Mod 2 = 0
    End Function

    Public Function MakeEmlFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "antispam-vb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For i As Integer = 0 To 11
            Dim spam As Boolean = i Mod 2 = 0
            Dim m As New MimeMessage()
            m.From.Add(MailboxAddress.Parse(If(spam, "deals@promo.test", "anna@security.test")))
            m.To.Add(MailboxAddress.Parse(User))
            m.Subject = Subjects(i)
            m.Body = New TextPart("plain") With {.Text = If(spam,
                "Click here to buy cheap pills and win money at our casino! Claim your free prize now, limited offer, act fast, best price guaranteed.",
                "Hi team, here are the notes from our project meeting. Please review the report before Friday and send comments. Regards, Anna")}
            ' The program looks for "*.EML", which Mono matches case-sensitively.
            m.WriteTo(Path.Combine(folder, String.Format("msg{0:00}.EML", i + 1)))
        Next
        Return folder
    End Function

    ' Empties the folder (created when missing) and appends the files of emlFolder in name order.
    Public Sub FillImapFolder(folderName As String, emlFolder As String)
        Using client As New ImapClient()
            client.ServerCertificateValidationCallback = Function(s, c, ch, e) True
            client.Connect("localhost", 143, MailKit.Security.SecureSocketOptions.None)
            client.Authenticate(User, "secret")
            Dim folder As IMailFolder
            Try
                folder = client.GetFolder(folderName)
            Catch ex As FolderNotFoundException
                folder = client.GetFolder(client.PersonalNamespaces(0)).Create(folderName, True)
            End Try
            folder.Open(FolderAccess.ReadWrite)
            If folder.Count > 0 Then
                folder.AddFlags(UniqueIdRange.All, MessageFlags.Deleted, True)
                folder.Expunge()
            End If
            For Each f As String In Directory.GetFiles(emlFolder).OrderBy(Function(n) n)
                folder.Append(MimeMessage.Load(f))
            Next
            client.Disconnect(True)
        End Using
    End Sub

    ' Runs act on the first shown form of type T, then closes that form with OK.
    Public Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is T AndAlso f.Visible Then
                        timer.Stop()
                        act(DirectCast(f, T))
                        f.DialogResult = DialogResult.OK
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
    End Sub
End Module
