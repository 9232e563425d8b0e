Partial Class fHelp
    Inherits System.Windows.Forms.Form
    Private textBox1 As System.Windows.Forms.TextBox
    Private bOK As System.Windows.Forms.Button

    Private components As System.ComponentModel.Container = Nothing

    '
    ' Clean up any resources being used.
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.textBox1 = New System.Windows.Forms.TextBox
        Me.bOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'textBox1
        '
        Me.textBox1.Location = New System.Drawing.Point(8, 8)
        Me.textBox1.Multiline = True
        Me.textBox1.Name = "textBox1"
        Me.textBox1.ReadOnly = True
        Me.textBox1.Size = New System.Drawing.Size(620, 320)
        Me.textBox1.TabIndex = 1
        Me.textBox1.Text = "To train the spam filter:" & ControlChars.CrLf & _
        ControlChars.CrLf & "0) Specify your MailBee.NET license key (not required if al" & _
        "ready specified in the registry)" & ControlChars.CrLf & ControlChars.CrLf & _
        "1) Select a folder on your computer where the spam filter will save its databas" & _
        "e with the results of the training" & ControlChars.CrLf & ControlChars.CrLf & _
        "2) Select a folder with .EML files on your computer (or POP3 mailbox or IMAP fo" & _
        "lder on the mail server) which contains spam or non-spam e-mails, then click Lo" & _
        "ad Messages" & ControlChars.CrLf & ControlChars.CrLf & "3) For performance sake, this sam" & _
        "ple by default loads only the last 100 messages from the specified source (howe" & _
        "ver, you can change this value)" & ControlChars.CrLf & ControlChars.CrLf & "4) After the sample l" & _
        "oads the messages, it applies spam filter to them (if no database trained yet, t" & _
        "he outcome for all e-mails will be Unsure)" & ControlChars.CrLf & ControlChars.CrLf & "5) Use spam" & _
        " training controls (All Spam, etc) to let the filter know which e-mails are spam" & _
        " or not spam" & ControlChars.CrLf & ControlChars.CrLf & "6) You can click 'Just Re-filter' any" & _
        " time to see how the training affects the spam recognition (e-mails will be scor" & _
        "ed again, but they won't be re-loaded from the mail server or disk as they are a" & _
        "lready in memory)" & ControlChars.CrLf & ControlChars.CrLf & "7) Click Save Database to save the re" & _
        "sults for later use (you can load this database next time)" & ControlChars.CrLf & ControlChars.CrLf & _
        "It's recommended to train the filter with at least 500 spam and 500 non-spam e-m" & _
        "ails with different content to achieve some satisfactory results. Also, because " & _
        "spam e-mails constantly change, it's required to keep training the filter over t" & _
        "he time."
        '
        'bOK
        '
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Location = New System.Drawing.Point(280, 336)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(80, 24)
        Me.bOK.TabIndex = 0
        Me.bOK.Text = "OK"
        '
        'fHelp
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 367)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.textBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Usage"
        Me.ResumeLayout(False)

    End Sub

End Class
