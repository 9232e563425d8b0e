Imports MailBee
Imports MailBee.AddressCheck
Imports MailBee.SmtpMail

' This class is used to learn from the previous attempts to validate an e-mail
' address remotely. For example, if we connect to an MX server we receive
' a status via the ConnectToServerError and later on RcptToResponseError
' events. What we learn here is... Well, you will discover what's hidden here
' while reading the code!
Class ReasonAnalyzer
    ''' <summary>
    ''' Only shared members exist, so no instance is ever created.
    ''' </summary>
    Private Sub New()

    End Sub


    ' This method aims at "guessing" the current status of an e-mail address
    ' on the basis of our previous knowledge and new facts obtained during the
    ' last check. This is what we call "learning": for instance, if we're 
    ' moderately sure that a mail box is active and 
    ' no error has occurred during the last attempt to validate it, then we
    ' can assume that a very probable real status of that address is "Good".
    Public Shared Function GetNewStatus(ByVal previousStatus As AddressStatus, ByVal result As AddressValidationLevel, ByVal reason As MailBeeException) As AddressStatus

        Dim newstatus As AddressStatus = previousStatus

        ' Any level not listed below leaves the previous status unchanged, because there is no
        ' Case Else.
        Select Case result

            Case AddressValidationLevel.OK
                ' Nice, our verification procedure has run successfully
                If previousStatus <> AddressStatus.Good Then
                    newstatus = AddressStatus.Good
                End If
            Case AddressValidationLevel.RegexCheck
                ' Well, this address is definitely badly formatted,
                ' so it is marked as "Bad".
                newstatus = AddressStatus.Bad
            Case AddressValidationLevel.DnsQuery
                ' Unlikely but still possible: you think that a domain is 
                ' reliable, but see that something goes wrong. We decided 
                ' that in case of bad mail server a known good... becomes 
                ' "ProbablyBad", but a known ProbablyBad is promoted to Bad.
                If previousStatus = AddressStatus.Good OrElse previousStatus = AddressStatus.ProbablyGreylisted Then
                    newstatus = AddressStatus.ProbablyBad
                Else
                    newstatus = AddressStatus.Bad
                End If
                ' Of course, other actions can be taken. For instance, you may
                ' change the way you learn like this.
            Case AddressValidationLevel.SmtpConnection
                ' Something went wrong: the mailbox doesn`t exist or the server
                ' doesn`t know of its existence. Sometimes the server lies, 
                ' saying it accepted a mail to unexisting addresses, so we had 
                ' to promote a known good to probably bad.
                ' If a known ProbablyBad goes in this branch of code, we 
                ' tentatively set it to "Bad"
                If previousStatus = AddressStatus.Good OrElse previousStatus = AddressStatus.ProbablyGreylisted Then
                    newstatus = AddressStatus.ProbablyBad
                Else
                    newstatus = AddressStatus.Bad
                End If
            Case AddressValidationLevel.SendAttempt
                ' The huge cake of real life soon to be 
                ' swallowed by Real Developers: Real Verification Issues!!
                Dim nse As IMailBeeNegativeSmtpResponseException = TryCast(reason, IMailBeeNegativeSmtpResponseException)
                Dim isNSE As Boolean = (nse IsNot Nothing)
                ' A permanent negative reply makes the address Bad whatever its previous status
                ' was.
                If isNSE AndAlso (Not nse.IsTransientError) Then
                    ' Ok, this is a "real" error that is not Greylisting fooling our check
                    newstatus = AddressStatus.Bad
                ElseIf previousStatus = AddressStatus.Good Then
                    ' A known good apparently becomes greylisted, or something weird 
                    ' (like a server always timing out)
                    If isNSE Then
                        newstatus = AddressStatus.ProbablyGreylisted
                    Else
                        newstatus = AddressStatus.ProbablyBad
                    End If
                ElseIf previousStatus = AddressStatus.ProbablyGreylisted Then
                    ' A known ProbablyGreylisted apparently never goes back to good: 
                    ' this means that something weird happened OR that the server
                    ' doesn't accept retries OR that the server just quit accepting 
                    ' mail from us. In any case, it's quite unsafe to deliver 
                    ' mail to such address now, so promoting to probably bad seems
                    ' a good idea.
                    If isNSE Then
                        newstatus = AddressStatus.ProbablyBad
                    Else
                        newstatus = AddressStatus.ProbablyBad
                    End If
                Else
                    ' A ProbablyBad or Bad address that fails a send attempt in any way ends as
                    ' Bad.
                    newstatus = AddressStatus.Bad
                End If
        End Select

        Return newstatus
    End Function

End Class
