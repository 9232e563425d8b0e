' Connects to an IMAP server using the form's server, login and password boxes, with SSL from the
' start on port 993 when the SSL box is checked and the default port otherwise. One routine only
' lists the account's folders, then shows them in a dialog and writes the chosen folder's name
' into the folder box. The other selects that folder and downloads the newest messages, up to the
' max-count box, into msgs. Both keep an in-memory log so a MailBee failure can be reported with
' its text, while a user abort only clears isOperationInProgress. The loader works on the shared
' imp field and leaves resetting controls and the flag to its caller.
Option Strict Off
Option Explicit On

Imports MailBee
Imports MailBee.ImapMail
Imports MailBee.Security

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

#Region "Load from IMAP"
    ' Lists the folders of the IMAP account and puts the one the user picks into the folder box
    Private Async Function SelectImapFolderFromListAsync() As Task
        Dim imap As Imap
        Dim imapFolders As FolderCollection

        ' If the licence check fails, the routine returns before any connection is made or status
        ' text changes.
        If Not SetLicense(False, True, False) Then Exit Function

        imap = New Imap
        imapFolders = Nothing
        imap.Log.Enabled = True
        imap.Log.MemoryLog = True
        imap.Log.MaxSize = 4096


        lStatus.Text = "Connecting to IMAP server"
        ' Controls are locked and the flag is raised before the first await, so no other operation
        ' can start while the connection is pending.
        LockControls(False)
        isOperationInProgress = True
        Try
            If cbUseImapSsl.Checked Then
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
            imap.Dispose()

        Catch ex As MailBeeUserAbortException
            isOperationInProgress = False
            imap.Dispose()
        Catch ex As MailBeeException
            ' The memory log is read before imap is disposed, and then shown together with the
            ' exception message.
            Dim dbgInfo As String = imap.Log.GetMemoryLog()
            imap.Dispose()
            ShowErrorReport(ex.Message, dbgInfo)
        End Try
        imap = Nothing

        SetStatusAfterOperation()
        ' The listing is a whole operation of its own, so it clears the flag itself.
        isOperationInProgress = False
        LockControls(True)

        ' After a failure or an abort imapFolders is still Nothing, so no dialog is shown.
        If imapFolders IsNot Nothing Then
            Dim imapFoldersForm As New fSelectImapFolder
            Dim imapFolderItem As Folder
            For Each imapFolderItem In imapFolders
                imapFoldersForm.lbImapFolderList.Items.Add(imapFolderItem.Name)
            Next

            If imapFoldersForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso imapFoldersForm.lbImapFolderList.SelectedIndex > -1 Then
                ' The list box was filled in the order of imapFolders, so the selected index maps
                ' straight back into the collection.
                tbImapFolderName.Text = imapFolders(imapFoldersForm.lbImapFolderList.SelectedIndex).Name
            End If

            imapFoldersForm.Dispose()
        End If
    End Function

    ' Loads spam and non-spam messages from an IMAP folder asynchronously
    Private Async Function LoadFromImapFolderAsync() As Task
        Dim count As Integer = 0

        If Not SetLicense(False, True, False) Then Exit Function

        imp = New Imap
        imp.Log.Enabled = True
        imp.Log.MemoryLog = True
        imp.Log.MaxSize = 4096
        lStatus.Text = "Connecting to IMAP server"
        Application.DoEvents()
        Try
            If cbUseImapSsl.Checked Then
                imp.SslMode = SslStartupMode.OnConnect
                Await imp.ConnectAsync(tbImapServerName.Text, 993)
            Else
                Await imp.ConnectAsync(tbImapServerName.Text)
            End If
            lStatus.Text = "Logging in IMAP account"
            Await imp.LoginAsync(tbImapLogin.Text, tbImapPassword.Text)
            lStatus.Text = "Selecting IMAP folder"
            Await imp.SelectFolderAsync(tbImapFolderName.Text)
            ' count is the smaller of the max-count box and the folder's message count: a box of
            ' 100 with 250 messages gives 100, and 500 with 30 messages gives 30. Option Strict
            ' Off lets IIf's Object result go into an Integer.
            count = IIf(nudMaxMsgCount.Value > imp.MessageCount, imp.MessageCount, Convert.ToInt32(nudMaxMsgCount.Value))
            If count > 0 Then
                ' The progress bar's maximum equals the number of messages about to be downloaded.
                pbLoading.Maximum = count
                AddHandler imp.EnvelopeDownloaded, AddressOf OnEnvelopeDownloaded
                lStatus.Text = "Downloading e-mails"
                ' The range covers the last count messages, 1-based: with MessageCount 250 and
                ' count 100 it is "151:250". The result replaces msgs.
                msgs = Await imp.DownloadEntireMessagesAsync((imp.MessageCount - count + 1).ToString() + ":" + _
                    imp.MessageCount.ToString(), False)
            End If
            lStatus.Text = "Disconnecting from server"
            Await imp.DisconnectAsync()
            ' An empty folder is still disconnected normally before the user is told.
            If count = 0 Then
                MessageBox.Show("The selected IMAP folder does not contain any messages.")
            End If
        Catch ex As MailBeeUserAbortException
            ' Only the flag is cleared here, which is what makes LoadMessagesAsync skip filtering.
            isOperationInProgress = False
        Catch ex As MailBeeException
            Dim dbgInfo As String = imp.Log.GetMemoryLog()
            imp.Dispose()
            ShowErrorReport(ex.Message, dbgInfo)
        End Try
        imp = Nothing
    End Function

#End Region
End Class
