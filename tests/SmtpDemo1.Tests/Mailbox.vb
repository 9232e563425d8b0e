Imports System.IO
Imports MimeKit

' The maildirs of this issue's test accounts (user1..3@security.test) on the mail hosts.
Public Module Mailbox
    Const Root As String = "/var/mail/security.test/"

    Public Sub Clear()
        For Each user In {"user1", "user2", "user3"}
            For Each folder In {"new", "cur"}
                If Directory.Exists(Root & user & "/Maildir/" & folder) Then
                    For Each f In Directory.GetFiles(Root & user & "/Maildir/" & folder)
                        File.Delete(f)
                    Next
                End If
            Next
        Next
    End Sub

    ' Waits for the message with this subject in the user's inbox.
    Public Function Arrived(user As String, subject As String) As MimeMessage
        Dim found As MimeMessage = Nothing
        Ui.WaitUntil(Function()
                         For Each f In Directory.GetFiles(Root & user & "/Maildir/new")
                             Dim m = MimeMessage.Load(f)
                             If m.Subject = subject Then found = m
                         Next
                         Return found IsNot Nothing
                     End Function, 30)
        Return found
    End Function
End Module
