Option Strict Off
Option Explicit On

Imports System.IO
Imports MailBee
Imports MailBee.AntiSpam
Imports MailBee.ImapMail
Imports MailBee.Pop3Mail
Imports MailBee.Mime
Imports MailBee.Security

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    ' Internal variables
    Private databaseFolder As String = String.Empty
    Private localFolder As String = String.Empty
    Private bayes As BayesFilter = Nothing
    ' Messages
    Private imp As Imap = Nothing
    Private pop As Pop3 = Nothing
    Private msgs As New MailMessageCollection
    ' States
    Private isAntiSpamLicensed As Boolean = False
    Private isImapLicensed As Boolean = False
    Private isPop3Licensed As Boolean = False
    Private isTrainingNotSaved As Boolean = False
    Private isOperationInProgress As Boolean = False

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

    ' Checks whether required product components are licensed
    Private Function SetLicense(ByVal needAntiSpam As Boolean, ByVal needImap As Boolean, ByVal needPop3 As Boolean) As Boolean
        ' Each flag is set only after the key is assigned without a license exception. A rejected
        ' key leaves the flag false, so the next call retries with the current text box value.
        Try
            If needAntiSpam AndAlso Not isAntiSpamLicensed Then
                MailBee.Global.LicenseKey = tbLicenseKey.Text
                ' bayes is created only here, so every handler that uses it first calls SetLicense
                ' with needAntiSpam set.
                bayes = New BayesFilter
                isAntiSpamLicensed = True
            End If
            If needImap AndAlso Not isImapLicensed Then
                MailBee.Global.LicenseKey = tbLicenseKey.Text
                isImapLicensed = True
            End If
            If needPop3 AndAlso Not isPop3Licensed Then
                MailBee.Global.LicenseKey = tbLicenseKey.Text
                isPop3Licensed = True
            End If
        Catch exc As MailBeeLicenseException
            System.Windows.Forms.MessageBox.Show(exc.Message)
            Return False
        End Try
        Return True
    End Function

    ' Trims a trailing slash from the directory name
    Private Function RTrimBackSlash(ByVal path As String) As String
        ' Only one trailing backslash is removed, so "C:\db\" becomes "C:\db" before "\spam.dat"
        ' is appended.
        If path.EndsWith("\") Then
            Return path.Substring(0, path.Length - 1)
        End If
        Return path
    End Function

    ' Selects the filter database folder
    Private Function SelectDatabaseFolder(ByVal ask As Boolean) As Boolean
        If ask AndAlso MessageBox.Show(Me, "The database folder not specified. Select it?", "Question", _
            MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
            Return False
        End If
        If fbdDatabaseFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            databaseFolder = fbdDatabaseFolder.SelectedPath
            tbDatabaseFolder.Text = fbdDatabaseFolder.SelectedPath
            Return True
        End If
        Return False
    End Function

    ' Enables selection of the filter database folder
    Private Sub bSelectDatabaseFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSelectDatabaseFolder.Click
        SelectDatabaseFolder(False)
    End Sub

    ' Loads a spam filter database from a local folder
    Private Async Sub bLoadDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bLoadDatabase.Click
        Await OpenDatabase()
    End Sub

    ' Saves the spam filter database to a local folder
    Private Async Sub bSaveDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSaveDatabase.Click
        Await SaveDatabase()
    End Sub

    ' Selects the local folder with .EML files
    Private Function SelectLocalFolder(ByVal ask As Boolean) As Boolean
        If ask AndAlso MessageBox.Show(Me, "The local folder with .EML files not specified. Select it?", "Question", _
            MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
            Return False
        End If
        If fbdLocalFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            localFolder = fbdLocalFolder.SelectedPath
            tbLocalFolder.Text = fbdLocalFolder.SelectedPath
            Return True
        End If
        Return False
    End Function

    ' Enables selection of the local folder with .EML files
    Private Sub bSelectLocalFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSelectLocalFolder.Click
        SelectLocalFolder(False)
    End Sub

    ' Lists folders for IMAP account and lets the user pick one
    Private Async Sub bListImapFolders_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bListImapFolders.Click
        Await SelectImapFolderFromListAsync()
    End Sub

    ' Loads spam and non-spam messages from a POP3 mailbox asynchronously
    Private Async Function LoadFromPop3MailboxAsync() As Task
        Dim count As Integer = 0

        If Not SetLicense(False, False, True) Then Exit Function

        ' Initialize Pop3 object
        pop = New Pop3
        pop.Log.Enabled = True
        pop.Log.MemoryLog = True
        pop.Log.MaxSize = 4096
        lStatus.Text = "Connecting to POP3 server"
        Try
            If cbUsePop3Ssl.Checked Then
                ' The same rule applies here, with port 995 for POP3 over SSL.
                pop.SslMode = SslStartupMode.OnConnect
                Await pop.ConnectAsync(tbPop3ServerName.Text, 995)
            Else
                Await pop.ConnectAsync(tbPop3ServerName.Text)
            End If
            lStatus.Text = "Logging in POP3 account"
            Await pop.LoginAsync(tbPop3Login.Text, tbPop3Password.Text)
            count = IIf(nudMaxMsgCount.Value > pop.InboxMessageCount, pop.InboxMessageCount, Convert.ToInt32(nudMaxMsgCount.Value))
            ' Load the last N messages
            If count > 0 Then
                pbLoading.Maximum = count
                AddHandler pop.MessageDownloaded, AddressOf OnMessageDownloaded
                lStatus.Text = "Downloading e-mails"
                ' The start index is 1-based and the second argument is how many to fetch.
                ' With InboxMessageCount 250 and count 100 this downloads messages 151 to 250.
                msgs = Await pop.DownloadEntireMessagesAsync(pop.InboxMessageCount - count + 1, count)
            End If
            lStatus.Text = "Disconnecting from server"
            Await pop.DisconnectAsync()
            If count = 0 Then
                MessageBox.Show("The POP3 mailbox does not contain any messages.")
            End If
        Catch ex As MailBeeUserAbortException
            isOperationInProgress = False
        Catch ex As MailBeeException
            Dim dbgInfo As String = pop.Log.GetMemoryLog()
            pop.Dispose()
            ShowErrorReport(ex.Message, dbgInfo)
        End Try
        pop = Nothing
    End Function

    ' Adds a message to a listview item collection
    Private Sub AddMessageToListView(ByVal index As Integer, ByVal score As Integer, ByVal msg As MailMessage)
        Dim result As String

        ' Scores above 66 are Spam, below 34 Not spam, and 34 to 66 inclusive Unsure.
        If score > 66 Then
            result = "Spam"
        ElseIf score < 34 Then
            result = "Not spam"
        Else
            result = "Unsure"
        End If
        ' The array order must match the column order in lvMessages, because SetYouSay writes to
        ' sub-item 3 by position.
        Dim lvi As New ListViewItem(New String() { _
            index.ToString(), _
            score.ToString(), _
            result, _
            String.Empty, _
            msg.From.AsString, _
            msg.To.AsString, _
            msg.Subject})
        lvMessages.Items.Add(lvi)
    End Sub

    ' Filters messages using Bayesian algorithm and displays the results
    Private Sub FilterMessages()
        lStatus.Text = "Scoring e-mails"
        Application.DoEvents()
        pbLoading.Maximum = msgs.Count
        For i As Integer = 0 To msgs.Count - 1
            Dim score As Integer = bayes.ScoreMessage(msgs(i))
            ' Row numbers shown to the user are 1-based.
            AddMessageToListView(i + 1, score, msgs(i))
            pbLoading.Value += 1
            Application.DoEvents()
            ' Handle user abort request
            If Not isOperationInProgress Then Exit For
        Next
    End Sub

    ' Loads messages from the selected source and filters them
    Private Async Sub bLoadMessages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bLoadMessages.Click
        Await LoadMessagesAsync()
    End Sub

    ' Scores the messages in memory again
    Private Sub bRefilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bRefilter.Click
        If Not SetLicense(True, False, False) Then Exit Sub

        lvMessages.Items.Clear()
        pbLoading.Value = 0
        LockControls(False)
        Application.DoEvents()
        isOperationInProgress = True
        FilterMessages()
        SetStatusAfterOperation()
        isOperationInProgress = False
        pbLoading.Value = 0
        LockControls(True)
    End Sub

    ' Trains the filter based on the data entered by operator
    Private Sub TrainFilter(ByVal msgIndices As System.Collections.IList, ByVal isSpam As Boolean)
        If Not SetLicense(True, False, False) Then Exit Sub

        pbLoading.Value = 0
        lStatus.Text = "Training the filter"
        LockControls(False)
        Application.DoEvents()
        isOperationInProgress = True
        If msgIndices Is Nothing Then
            ' Tag all
            pbLoading.Maximum = msgs.Count
            For i As Integer = 0 To msgs.Count - 1
                bayes.TrainFilter(msgs(i), isSpam)
                SetYouSay(i, isSpam)
                pbLoading.Value += 1
                Application.DoEvents()
                ' Handle user abort request
                If Not isOperationInProgress Then Exit For
            Next
            If msgs.Count > 0 Then
                isTrainingNotSaved = True
            End If
        Else
            ' Tag only selected
            pbLoading.Maximum = msgIndices.Count
            ' SelectedIndices are row positions in lvMessages, used directly as msgs indices.
            For Each n As Integer In msgIndices
                bayes.TrainFilter(msgs(n), isSpam)
                SetYouSay(n, isSpam)
                pbLoading.Value += 1
                Application.DoEvents()
                ' Handle user abort request
                If Not isOperationInProgress Then Exit For
            Next
            If msgIndices.Count > 0 Then
                isTrainingNotSaved = True
            End If
        End If
        SetStatusAfterOperation()
        isOperationInProgress = False
        pbLoading.Value = 0
        If isTrainingNotSaved Then
            lDatabaseStatus.Text = "Unsaved changes"
        End If
        LockControls(True)
    End Sub

    ' Marks the selected message as spam or not spam
    Private Sub SetYouSay(ByVal index As Integer, ByVal isSpam As Boolean)
        ' Column 3 is "You Say".
        lvMessages.Items(index).SubItems(3).Text = IIf(isSpam, "Spam", "Not spam")
    End Sub

    ' Marks all messages as spam
    Private Sub bMarkAllAsSpam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMarkAllAsSpam.Click
        TrainFilter(Nothing, True)
    End Sub

    ' Marks all messages as not spam
    Private Sub bMarkAllAsNotSpam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMarkAllAsNotSpam.Click
        TrainFilter(Nothing, False)
    End Sub

    ' Marks the selected messages as spam
    Private Sub bMarkSelectedAsSpam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMarkSelectedAsSpam.Click
        TrainFilter(lvMessages.SelectedIndices, True)
    End Sub

    ' Marks the selected messages as not spam
    Private Sub bMarkSelectedAsNotSpam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMarkSelectedAsNotSpam.Click
        TrainFilter(lvMessages.SelectedIndices, False)
    End Sub

    ' Shows the error report in a separate form
    Private Sub ShowErrorReport(ByVal excMessage As String, ByVal logContents As String)
        Dim f As New fErrorReport
        f.tbReport.Text = excMessage + ControlChars.CrLf + ControlChars.CrLf + "Last 4KB of the log file follows:" + ControlChars.CrLf + logContents
        f.ShowDialog()
        f.Dispose()
    End Sub

    ' Enables/disables form controls depending on whether the long-running operation is pending
    Private Sub LockControls(ByVal enable As Boolean)
        bLoadMessages.Enabled = enable
        bRefilter.Enabled = enable
        bMarkAllAsSpam.Enabled = enable
        bMarkSelectedAsSpam.Enabled = enable
        bMarkAllAsNotSpam.Enabled = enable
        bMarkSelectedAsNotSpam.Enabled = enable
        bLoadDatabase.Enabled = enable
        bSaveDatabase.Enabled = enable
        bListImapFolders.Enabled = enable
    End Sub

    ' Configures form status label depending on whether async operation completed or aborted
    Private Sub SetStatusAfterOperation()
        ' A cleared flag means an abort exception or closing the form stopped the operation.
        If isOperationInProgress Then
            lStatus.Text = String.Empty
        Else
            lStatus.Text = "Aborted"
        End If
    End Sub

    ' Shows how-to article
    Private Sub bHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bHelp.Click
        Dim f As New fHelp
        f.ShowDialog(Me)
        f.Dispose()
    End Sub

    ' Before closing the program
    Private Sub fMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If isTrainingNotSaved Then
            e.Cancel = MessageBox.Show(Me, "Discard the training results and exit without saving?" + ControlChars.NewLine + _
                "Click 'No' to return and save the database.", "Warning", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No
            ' Staying leaves a running load, scoring or training going.
            If e.Cancel Then Return
        End If
        ' pop and imp are set only while a load is running. Abort makes the pending call throw
        ' MailBeeUserAbortException, which the loader catches and which clears the flag.
        If pop IsNot Nothing Then
            pop.Abort()
        ElseIf imp IsNot Nothing Then
            imp.Abort()
        End If
        ' Clearing the flag stops the polling loops in loading, scoring and training.
        If isOperationInProgress Then
            isOperationInProgress = False
        End If
    End Sub

    ' When the filter database folder is changed manually
    Private Sub tbDatabaseFolder_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDatabaseFolder.TextChanged
        databaseFolder = tbDatabaseFolder.Text
    End Sub

    ' When the local folder path is changed manually
    Private Sub tbLocalFolder_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLocalFolder.TextChanged
        localFolder = tbLocalFolder.Text
    End Sub

    ' Indicates the progress of envelope download from IMAP folder
    Private Sub OnEnvelopeDownloaded(ByVal sender As Object, ByVal e As ImapEnvelopeDownloadedEventArgs)
        ' The guard keeps Value from going past Maximum.
        If pbLoading.Value < pbLoading.Maximum Then
            pbLoading.Value += 1
        End If
    End Sub

    ' Indicates the progress of message download from POP3 mailbox
    Private Sub OnMessageDownloaded(ByVal sender As Object, ByVal e As Pop3MessageDownloadedEventArgs)
        pbLoading.Value += 1
    End Sub

End Class
