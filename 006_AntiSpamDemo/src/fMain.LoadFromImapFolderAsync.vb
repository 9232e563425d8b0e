Option Strict Off
Option Explicit On

Imports MailBee
Imports MailBee.ImapMail
Imports MailBee.Security

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

#Region "Load from IMAP"
    Private Async Function LoadFromImapFolderAsync() As Task
        Dim imap As Imap
        Dim imapFolders As FolderCollection

        If Not SetLicense(False, True, False) Then Exit Function

        imap = New Imap
        imapFolders = Nothing
        imap.Log.Enabled = True
        imap.Log.MemoryLog = True
        imap.Log.MaxSize = 4096


        lStatus.Text = "Connecting to IMAP server"
        LockControls(False)
        isOperationInProgress = True
        Try
            If cbUseImapSsl.Checked Then
                ' With SSL on connect the port is 993; without SSL the default port is used.
                imap.SslMode = SslStartupMode.OnConnect
                Await imap.ConnectAsync(tbImapServerName.Text, 993)
            Else
                Await imap.ConnectAsync(tbImapServerName.Text)
            End If

            lStatus.Text = "Logging in IMAP account"
            Await imap.LoginAsync(tbImapLogin.Text, tbImapPassword.Text)

            lStatus.Text = "Listing IMAP folders"

            imapFolders = Await imap.DownloadFoldersAsync()

            lStatus.Text = "Disconnecting from server"
            Await imap.DisconnectAsync()

        Catch ex As MailBeeUserAbortException
            ' A user abort skips the error report and leaves imapFolders as Nothing.
            isOperationInProgress = False
        Catch ex As MailBeeException
            ' The memory log must be read before Dispose.
            Dim dbgInfo As String = imap.Log.GetMemoryLog()
            imap.Dispose()
            ShowErrorReport(ex.Message, dbgInfo)
        End Try
        imap = Nothing

        SetStatusAfterOperation()
        ' Clearing the flag here means LoadMessagesAsync does not call FilterMessages after this
        ' source.
        isOperationInProgress = False
        LockControls(True)

        If imapFolders IsNot Nothing Then
            Dim imapFoldersForm As New fSelectImapFolder
            Dim imapFolderItem As Folder
            For Each imapFolderItem In imapFolders
                imapFoldersForm.lbImapFolderList.Items.Add(imapFolderItem.Name)
            Next

            If imapFoldersForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso imapFoldersForm.lbImapFolderList.SelectedIndex > -1 Then
                ' The list items were added in the same order as imapFolders, so the selected
                ' index maps straight to a folder.
                tbImapFolderName.Text = imapFolders(imapFoldersForm.lbImapFolderList.SelectedIndex).Name
            End If

            imapFoldersForm.Dispose()
        End If
    End Function

#End Region
End Class
