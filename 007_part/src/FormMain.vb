' A Windows Forms POP3 client that lists the inbox's message headers and opens a chosen message in
' full. Each action starts an asynchronous connect whose callback logs in, downloads, disconnects
' and passes status text and list filling back to the form through Invoke. The shared Pop3 object,
' the msgs collection and the aborted flag link the steps: an item can only be opened after a
' listing, because its server index is looked up in msgs. Closing the form sets aborted and aborts
' the session, so a callback that fails then exits the application instead of reporting an error.
Imports MailBee
Imports MailBee.Mime
Imports MailBee.Pop3Mail

Public Class FormMain

    ''' <summary>
    ''' These delegates let the connect callbacks run UI work on the form's thread through
    ''' Me.Invoke.
    ''' </summary>
    Private Delegate Sub FillMessageListDelegate()
    Private Delegate Sub UpdateUIDelegate(ByVal ctl As Control, ByVal propertyValue As Object)
    Private Delegate Sub UnlockControlsDelegate()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New FormMain)
    End Sub

    ''' <summary>
    ''' Target of UpdateUIDelegate, so a callback can set any control's text with one Invoke call.
    ''' </summary>
    Private Sub UpdateControlText(ByVal ctl As Control, ByVal propertyValue As Object)
        ctl.Text = CStr(propertyValue)
    End Sub

    ''' <summary>
    ''' Re-enables the controls that both starting handlers disable; the callbacks' Finally blocks
    ''' call it unless the form is closing.
    ''' </summary>
    Private Sub UnlockControls()
        Me.buttonGetMailList.Enabled = True
        Me.listViewMsgs.Enabled = True
    End Sub

    ''' <summary>
    ''' Created once by InitializeMagnitudeBee's first successful call and reused for every later
    ''' connection.
    ''' </summary>
    Private pop As Pop3 = Nothing
    ''' <summary>
    ''' Headers from the last listing, in the same order as the list view rows, so a row index is
    ''' also an index into this collection.
    ''' </summary>
    Private msgs As MailBee.Mime.MailMessageCollection = Nothing
    Private aborted As Boolean = False
    Private currentMsgIndex As Integer

    ''' <summary>
    ''' Runs on the UI thread through Invoke; the item text stays empty and state image 0 marks
    ''' messages with attachments.
    ''' </summary>
    Private Sub FillMessageList()
        Dim msg As MailBee.Mime.MailMessage
        Dim li As ListViewItem

        For Each msg In msgs
            li = New ListViewItem

            If msg.HasAttachments Then
                li.StateImageIndex = 0
            End If

            li.SubItems.Add(msg.From.AsString)
            li.SubItems.Add(msg.To.AsString)
            li.SubItems.Add(msg.Subject)
            li.SubItems.Add(msg.Date.ToString)
            li.SubItems.Add(msg.SizeOnServer.ToString)

            Me.listViewMsgs.Items.Add(li)
            ' DoEvents keeps the form responsive during a long fill and lets a Close click set
            ' aborted, which stops the loop early.
            Application.DoEvents()
            If aborted Then Exit Sub
        Next msg
    End Sub

    Private msgCountTotal As Integer
    Private msgCountDownloaded As Integer

    ''' <summary>
    ''' Raised during DownloadMessageHeaders, once per message; with 10 in the inbox the label reads
    ''' "3 of 10" after the third.
    ''' </summary>
    Private Sub OnMessageDownloaded(ByVal sender As Object, _
        ByVal e As Pop3MessageDownloadedEventArgs)
        msgCountDownloaded += 1
        Me.labelStatus.Text = String.Format("Downloading message headers list, " & _
            "approx. {0} of {1} received", Me.msgCountDownloaded, Me.msgCountTotal)
    End Sub

    ''' <summary>
    ''' Completion callback for the listing's BeginConnect; login, header download and disconnect
    ''' run here, off the UI thread.
    ''' </summary>
    Private Sub ConnectCallbackAndGetMessageList(ByVal result As IAsyncResult)
        Try
            Dim auth As AuthenticationMethods
            pop.EndConnect()
            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Logging in an account..."})
            ' LoginAllSecure is used only when the checkbox is ticked; otherwise plain Login.
            auth = IIf(Me.checkBoxTrySecureAuth.Checked, _
                AuthenticationMethods.LoginAllSecure, _
                AuthenticationMethods.Login)
            pop.Login(Me.textBoxPop3User.Text, Me.textBoxPop3Password.Text, auth)

            ' Retrieving list of messages.
            If pop.InboxMessageCount > 0 Then
                ' Counters are reset before each download so progress starts from zero on every
                ' listing.
                Me.msgCountTotal = pop.InboxMessageCount
                Me.msgCountDownloaded = 0
                ' The handler is attached only for this download, and the Finally removes it even
                ' on failure so a later listing does not count twice.
                AddHandler pop.MessageDownloaded, AddressOf OnMessageDownloaded
                Try
                    msgs = pop.DownloadMessageHeaders
                Finally
                    RemoveHandler pop.MessageDownloaded, AddressOf OnMessageDownloaded
                End Try
                ' Reversing msgs itself, not just the view, keeps row indices aligned with the
                ' collection.
                If Me.checkBoxNewerFirst.Checked Then
                    msgs.Reverse()
                End If
            Else
                ' msgs stays Nothing here because the click cleared it, so the fill step below is
                ' skipped.
                MessageBox.Show("Inbox contains no messages")
            End If

            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Disconnecting..."})
            ' The session is closed before the list is filled; filling needs only the headers
            ' already downloaded.
            pop.Disconnect()

            If Not (msgs Is Nothing) Then
                ' If we got a list of messages from server, then add them to the UI (listview).
                Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                    New Object() {Me.labelStatus, "Populating the list with messages..."})
                Me.Invoke(New FillMessageListDelegate(AddressOf FillMessageList))
            End If

            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Completed successfully"})

        Catch ex As MailBee.MailBeeException
            ' After Close, Abort makes the pending call throw; the application exits instead of
            ' showing an error or unlocking controls.
            If aborted Then
                Application.Exit()
                Return
            ElseIf pop.IsConnected Then
                Try
                    pop.Disconnect()
                Catch innerEx As MailBee.MailBeeException
                    MessageBox.Show(innerEx.Message, "Error")
                End Try
            End If
            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Failed"})
            MessageBox.Show(ex.Message, "Error")

        Catch ex As Exception
            If aborted Then
                Application.Exit()
                Return
            End If
            MessageBox.Show(ex.Message)
            If pop.IsConnected Then
                Try
                    pop.Disconnect()
                Catch innerEx As MailBee.MailBeeException
                    MessageBox.Show(innerEx.Message, "Error")
                End Try
            End If
        Finally
            If Not aborted Then
                Me.Invoke(New UnlockControlsDelegate(AddressOf UnlockControls))
            End If
        End Try
    End Sub

    Private Sub buttonGetMailList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonGetMailList.Click
        msgs = Nothing
        ' If the license key is rejected, pop stays Nothing and the handler stops; the next click
        ' tries again.
        If Not Me.InitializeMailBee Then Exit Sub

        ' An empty server box falls back to localhost, and the box is updated so item activation
        ' connects to the same host.
        If Me.textBoxPop3Server.Text.Length = 0 Then
            Me.textBoxPop3Server.Text = "localhost"
        End If

        Me.buttonGetMailList.Enabled = False
        Me.listViewMsgs.Enabled = False
        Me.listViewMsgs.Items.Clear()
        Me.labelStatus.Text = "Connecting..."

        ' Connects on POP3 port 110 with no state object; the callback does the rest of the
        ' listing.
        pop.BeginConnect(textBoxPop3Server.Text, 110, True, _
            New AsyncCallback(AddressOf ConnectCallbackAndGetMessageList), Nothing)
    End Sub

    ''' <summary>
    ''' Progress for a full download, measured against the size the header listing reported, e.g.
    ''' "4096 bytes of 20000".
    ''' </summary>
    Private Sub OnMessageDataChunkReceived(ByVal sender As Object, _
        ByVal e As Pop3MessageDataChunkReceivedEventArgs)
        Me.labelStatus.Text = String.Format("Downloading entire message, " & _
            "approx. {0} bytes of {1} received", e.TotalBytesReceived, _
            Me.msgs(currentMsgIndex).SizeOnServer)
    End Sub

    ''' <summary>
    ''' Completion callback for item activation; result.AsyncState holds the row index passed to
    ''' BeginConnect.
    ''' </summary>
    Private Sub ConnectCallbackAndGetEntireMessage(ByVal result As IAsyncResult)
        Dim msg As MailBee.Mime.MailMessage = Nothing
        Try
            Dim auth As AuthenticationMethods
            pop.EndConnect()
            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Logging in an account..."})
            auth = IIf(Me.checkBoxTrySecureAuth.Checked, _
                AuthenticationMethods.LoginAllSecure, _
                AuthenticationMethods.Login)
            pop.Login(Me.textBoxPop3User.Text, Me.textBoxPop3Password.Text, auth)

            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Message Search..."})
            AddHandler pop.MessageDataChunkReceived, _
                AddressOf Me.OnMessageDataChunkReceived
            Try
                ' The row index picks the header in msgs, whose IndexOnServer names the message to
                ' fetch.
                msg = pop.DownloadEntireMessage( _
                    Me.msgs(CType(result.AsyncState, Integer)).IndexOnServer)
            Finally
                RemoveHandler pop.MessageDataChunkReceived, _
                    AddressOf Me.OnMessageDataChunkReceived
            End Try

            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Disconnecting..."})
            pop.Disconnect()

            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Completed successfully"})

        Catch ex As MailBee.MailBeeException
            If aborted Then
                Application.Exit()
                Return
            ElseIf pop.IsConnected Then
                Try
                    pop.Disconnect()
                Catch innerEx As MailBee.MailBeeException
                    MessageBox.Show(innerEx.Message, "Error")
                End Try
            End If
            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateControlText), _
                New Object() {Me.labelStatus, "Failed"})
            MessageBox.Show(ex.Message, "Error")

        Catch ex As Exception
            If aborted Then
                Application.Exit()
                Return
            End If
            MessageBox.Show(ex.Message)
            If pop.IsConnected Then
                Try
                    pop.Disconnect()
                Catch innerEx As MailBee.MailBeeException
                    MessageBox.Show(innerEx.Message, "Error")
                End Try
            End If
        Finally
            If Not aborted Then
                Me.Invoke(New UnlockControlsDelegate(AddressOf UnlockControls))
            End If
        End Try

        ' msg stays Nothing after any failure, so the viewer opens only when the download
        ' succeeded.
        If Not (msg Is Nothing) Then
            Dim dlg As New FormViewMsg(msg)
            dlg.ShowDialog()
        End If
    End Sub

    Private Sub listViewMsgs_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles listViewMsgs.ItemActivate
        Me.buttonGetMailList.Enabled = False
        Me.listViewMsgs.Enabled = False
        Me.labelStatus.Text = "Connecting..."
        ' The first selected index is the activated row; OnMessageDataChunkReceived also reads it
        ' to look up the size on the server.
        Me.currentMsgIndex = CType(sender, ListView).SelectedIndices(0)

        pop.BeginConnect(textBoxPop3Server.Text, 110, True, _
            New AsyncCallback(AddressOf Me.ConnectCallbackAndGetEntireMessage), _
            Me.currentMsgIndex)
    End Sub

    ''' <summary>
    ''' aborted is set before Abort so that callbacks failing from the abort already see it and exit
    ''' quietly.
    ''' </summary>
    Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        aborted = True
        If Not pop Is Nothing Then
            pop.Abort()
        End If
    End Sub

    Private Sub buttonAbortAndClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAbortAndClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False only when setting the key or creating Pop3 raises a MailBeeException; an
    ''' existing pop is reused without re-reading the key box.
    ''' </summary>
    Private Function InitializeMailBee() As Boolean
        If pop Is Nothing Then
            Try
                MailBee.Global.LicenseKey = Me.textBoxKey.Text
                pop = New Pop3()
            Catch ex As MailBeeException
                MessageBox.Show(ex.Message, "Error")
                Return False
            End Try
        End If
        Return True
    End Function

End Class
