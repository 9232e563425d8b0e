' Clears msgs, the list and the progress bar, locks controls and raises isOperationInProgress,
' then loads from the .EML folder, IMAP or POP3 for tab 0, 1 or 2. Messages are filtered only if
' the flag is still set after loading, and the status, flag, progress bar and controls are reset
' afterwards.
Partial Public Class fMain
    Inherits System.Windows.Forms.Form

#Region "Filter Messages"
    Private Async Function LoadMessagesAsync() As Task
        If Not SetLicense(True, False, False) Then Exit Function

        msgs.Clear()
        lvMessages.Items.Clear()
        pbLoading.Value = 0
        LockControls(False)
        isOperationInProgress = True

        Select Case tcSrcSelector.SelectedIndex
            Case 0
                Await LoadFromLocalFolderAsync()
            Case 1
                Await LoadFromImapFolderAsync()
            Case 2
                Await LoadFromPop3MailboxAsync()
        End Select

        pbLoading.Value = 0
        Application.DoEvents()
        If isOperationInProgress Then
            FilterMessages()
        End If

        SetStatusAfterOperation()
        isOperationInProgress = False
        pbLoading.Value = 0
        LockControls(True)
    End Function
#End Region

End Class
