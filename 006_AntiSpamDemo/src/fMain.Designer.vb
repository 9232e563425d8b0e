Partial Public Class fMain
    Inherits System.Windows.Forms.Form
    Private groupBox2 As System.Windows.Forms.GroupBox
    Private label7 As System.Windows.Forms.Label
    Private WithEvents bLoadMessages As System.Windows.Forms.Button
    Private tcSrcSelector As System.Windows.Forms.TabControl
    Private tpLocalFolder As System.Windows.Forms.TabPage
    Private tpImapFolder As System.Windows.Forms.TabPage
    Private label6 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private tpPop3Mailbox As System.Windows.Forms.TabPage
    Private label1 As System.Windows.Forms.Label
    Private groupBox3 As System.Windows.Forms.GroupBox
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private nudMaxMsgCount As System.Windows.Forms.NumericUpDown
    Private WithEvents tbLocalFolder As System.Windows.Forms.TextBox
    Private cbUseImapSsl As System.Windows.Forms.CheckBox
    Private WithEvents bListImapFolders As System.Windows.Forms.Button
    Private tbImapPassword As System.Windows.Forms.TextBox
    Private tbImapLogin As System.Windows.Forms.TextBox
    Private tbImapFolderName As System.Windows.Forms.TextBox
    Private tbImapServerName As System.Windows.Forms.TextBox
    Private tbLicenseKey As System.Windows.Forms.TextBox
    Private WithEvents tbDatabaseFolder As System.Windows.Forms.TextBox
    Private WithEvents bSaveDatabase As System.Windows.Forms.Button
    Private WithEvents bLoadDatabase As System.Windows.Forms.Button
    Private WithEvents bHelp As System.Windows.Forms.Button
    Private label8 As System.Windows.Forms.Label
    Private label9 As System.Windows.Forms.Label
    Private label10 As System.Windows.Forms.Label
    Private cbUsePop3Ssl As System.Windows.Forms.CheckBox
    Private tbPop3Login As System.Windows.Forms.TextBox
    Private tbPop3ServerName As System.Windows.Forms.TextBox
    Private tbPop3Password As System.Windows.Forms.TextBox
    Private WithEvents bMarkSelectedAsNotSpam As System.Windows.Forms.Button
    Private WithEvents bMarkSelectedAsSpam As System.Windows.Forms.Button
    Private WithEvents bMarkAllAsSpam As System.Windows.Forms.Button
    Private WithEvents bMarkAllAsNotSpam As System.Windows.Forms.Button
    Private lvMessages As System.Windows.Forms.ListView
    Private chNumber As System.Windows.Forms.ColumnHeader
    Private chScore As System.Windows.Forms.ColumnHeader
    Private chOutcome As System.Windows.Forms.ColumnHeader
    Private chYouSay As System.Windows.Forms.ColumnHeader
    Private chFrom As System.Windows.Forms.ColumnHeader
    Private chTo As System.Windows.Forms.ColumnHeader
    Private chSubject As System.Windows.Forms.ColumnHeader
    Private fbdDatabaseFolder As System.Windows.Forms.FolderBrowserDialog
    Private fbdLocalFolder As System.Windows.Forms.FolderBrowserDialog
    Private pbLoading As System.Windows.Forms.ProgressBar
    Private WithEvents bRefilter As System.Windows.Forms.Button
    Private label2 As System.Windows.Forms.Label
    Private lStatus As System.Windows.Forms.Label
    Private WithEvents bSelectDatabaseFolder As System.Windows.Forms.Button
    Private WithEvents bSelectLocalFolder As System.Windows.Forms.Button
    Private label4 As System.Windows.Forms.Label
    Private lDatabaseStatus As System.Windows.Forms.Label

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
        Me.fbdDatabaseFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.lStatus = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.bRefilter = New System.Windows.Forms.Button()
        Me.pbLoading = New System.Windows.Forms.ProgressBar()
        Me.label7 = New System.Windows.Forms.Label()
        Me.nudMaxMsgCount = New System.Windows.Forms.NumericUpDown()
        Me.bLoadMessages = New System.Windows.Forms.Button()
        Me.tcSrcSelector = New System.Windows.Forms.TabControl()
        Me.tpLocalFolder = New System.Windows.Forms.TabPage()
        Me.tbLocalFolder = New System.Windows.Forms.TextBox()
        Me.bSelectLocalFolder = New System.Windows.Forms.Button()
        Me.tpImapFolder = New System.Windows.Forms.TabPage()
        Me.cbUseImapSsl = New System.Windows.Forms.CheckBox()
        Me.bListImapFolders = New System.Windows.Forms.Button()
        Me.tbImapPassword = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.tbImapLogin = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.tbImapFolderName = New System.Windows.Forms.TextBox()
        Me.tbImapServerName = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.tpPop3Mailbox = New System.Windows.Forms.TabPage()
        Me.tbPop3Password = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.cbUsePop3Ssl = New System.Windows.Forms.CheckBox()
        Me.tbPop3Login = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.tbPop3ServerName = New System.Windows.Forms.TextBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.tbLicenseKey = New System.Windows.Forms.TextBox()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.bMarkSelectedAsNotSpam = New System.Windows.Forms.Button()
        Me.bMarkSelectedAsSpam = New System.Windows.Forms.Button()
        Me.bMarkAllAsSpam = New System.Windows.Forms.Button()
        Me.bMarkAllAsNotSpam = New System.Windows.Forms.Button()
        Me.lvMessages = New System.Windows.Forms.ListView()
        Me.chNumber = New System.Windows.Forms.ColumnHeader()
        Me.chScore = New System.Windows.Forms.ColumnHeader()
        Me.chOutcome = New System.Windows.Forms.ColumnHeader()
        Me.chYouSay = New System.Windows.Forms.ColumnHeader()
        Me.chFrom = New System.Windows.Forms.ColumnHeader()
        Me.chTo = New System.Windows.Forms.ColumnHeader()
        Me.chSubject = New System.Windows.Forms.ColumnHeader()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.lDatabaseStatus = New System.Windows.Forms.Label()
        Me.tbDatabaseFolder = New System.Windows.Forms.TextBox()
        Me.bSelectDatabaseFolder = New System.Windows.Forms.Button()
        Me.bSaveDatabase = New System.Windows.Forms.Button()
        Me.bLoadDatabase = New System.Windows.Forms.Button()
        Me.bHelp = New System.Windows.Forms.Button()
        Me.fbdLocalFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.groupBox2.SuspendLayout()
        CType(Me.nudMaxMsgCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcSrcSelector.SuspendLayout()
        Me.tpLocalFolder.SuspendLayout()
        Me.tpImapFolder.SuspendLayout()
        Me.tpPop3Mailbox.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.lStatus)
        Me.groupBox2.Controls.Add(Me.label2)
        Me.groupBox2.Controls.Add(Me.bRefilter)
        Me.groupBox2.Controls.Add(Me.pbLoading)
        Me.groupBox2.Controls.Add(Me.label7)
        Me.groupBox2.Controls.Add(Me.nudMaxMsgCount)
        Me.groupBox2.Controls.Add(Me.bLoadMessages)
        Me.groupBox2.Controls.Add(Me.tcSrcSelector)
        Me.groupBox2.Location = New System.Drawing.Point(4, 92)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(624, 136)
        Me.groupBox2.TabIndex = 3
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Load spam and non-spam e-mails from a local folder, IMAP folder or POP3 mailbox"
        '
        'lStatus
        '
        Me.lStatus.Location = New System.Drawing.Point(432, 96)
        Me.lStatus.Name = "lStatus"
        Me.lStatus.Size = New System.Drawing.Size(184, 16)
        Me.lStatus.TabIndex = 22
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(360, 96)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(80, 16)
        Me.label2.TabIndex = 21
        Me.label2.Text = "Current status:"
        '
        'bRefilter
        '
        Me.bRefilter.Location = New System.Drawing.Point(520, 56)
        Me.bRefilter.Name = "bRefilter"
        Me.bRefilter.Size = New System.Drawing.Size(96, 24)
        Me.bRefilter.TabIndex = 20
        Me.bRefilter.Text = "Just Re-filter"
        '
        'pbLoading
        '
        Me.pbLoading.Location = New System.Drawing.Point(360, 120)
        Me.pbLoading.Name = "pbLoading"
        Me.pbLoading.Size = New System.Drawing.Size(256, 8)
        Me.pbLoading.TabIndex = 19
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(400, 32)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(152, 24)
        Me.label7.TabIndex = 18
        Me.label7.Text = "How many messages to load"
        Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudMaxMsgCount
        '
        Me.nudMaxMsgCount.Location = New System.Drawing.Point(560, 32)
        Me.nudMaxMsgCount.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudMaxMsgCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxMsgCount.Name = "nudMaxMsgCount"
        Me.nudMaxMsgCount.Size = New System.Drawing.Size(56, 20)
        Me.nudMaxMsgCount.TabIndex = 1
        Me.nudMaxMsgCount.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'bLoadMessages
        '
        Me.bLoadMessages.Location = New System.Drawing.Point(416, 56)
        Me.bLoadMessages.Name = "bLoadMessages"
        Me.bLoadMessages.Size = New System.Drawing.Size(96, 24)
        Me.bLoadMessages.TabIndex = 2
        Me.bLoadMessages.Text = "Load Messages"
        '
        'tcSrcSelector
        '
        Me.tcSrcSelector.Controls.Add(Me.tpLocalFolder)
        Me.tcSrcSelector.Controls.Add(Me.tpImapFolder)
        Me.tcSrcSelector.Controls.Add(Me.tpPop3Mailbox)
        Me.tcSrcSelector.Location = New System.Drawing.Point(4, 16)
        Me.tcSrcSelector.Name = "tcSrcSelector"
        Me.tcSrcSelector.SelectedIndex = 0
        Me.tcSrcSelector.Size = New System.Drawing.Size(348, 112)
        Me.tcSrcSelector.TabIndex = 0
        '
        'tpLocalFolder
        '
        Me.tpLocalFolder.Controls.Add(Me.tbLocalFolder)
        Me.tpLocalFolder.Controls.Add(Me.bSelectLocalFolder)
        Me.tpLocalFolder.Location = New System.Drawing.Point(4, 22)
        Me.tpLocalFolder.Name = "tpLocalFolder"
        Me.tpLocalFolder.Size = New System.Drawing.Size(340, 86)
        Me.tpLocalFolder.TabIndex = 0
        Me.tpLocalFolder.Text = "Local Folder"
        '
        'tbLocalFolder
        '
        Me.tbLocalFolder.Location = New System.Drawing.Point(8, 8)
        Me.tbLocalFolder.Name = "tbLocalFolder"
        Me.tbLocalFolder.Size = New System.Drawing.Size(256, 20)
        Me.tbLocalFolder.TabIndex = 0
        Me.tbLocalFolder.Text = ""
        '
        'bSelectLocalFolder
        '
        Me.bSelectLocalFolder.Location = New System.Drawing.Point(272, 8)
        Me.bSelectLocalFolder.Name = "bSelectLocalFolder"
        Me.bSelectLocalFolder.Size = New System.Drawing.Size(56, 24)
        Me.bSelectLocalFolder.TabIndex = 1
        Me.bSelectLocalFolder.Text = "Browse"
        '
        'tpImapFolder
        '
        Me.tpImapFolder.Controls.Add(Me.cbUseImapSsl)
        Me.tpImapFolder.Controls.Add(Me.bListImapFolders)
        Me.tpImapFolder.Controls.Add(Me.tbImapPassword)
        Me.tpImapFolder.Controls.Add(Me.label6)
        Me.tpImapFolder.Controls.Add(Me.tbImapLogin)
        Me.tpImapFolder.Controls.Add(Me.label5)
        Me.tpImapFolder.Controls.Add(Me.tbImapFolderName)
        Me.tpImapFolder.Controls.Add(Me.tbImapServerName)
        Me.tpImapFolder.Controls.Add(Me.label3)
        Me.tpImapFolder.Location = New System.Drawing.Point(4, 22)
        Me.tpImapFolder.Name = "tpImapFolder"
        Me.tpImapFolder.Size = New System.Drawing.Size(340, 86)
        Me.tpImapFolder.TabIndex = 1
        Me.tpImapFolder.Text = "IMAP Folder"
        Me.tpImapFolder.Visible = False
        '
        'cbUseImapSsl
        '
        Me.cbUseImapSsl.Location = New System.Drawing.Point(200, 8)
        Me.cbUseImapSsl.Name = "cbUseImapSsl"
        Me.cbUseImapSsl.Size = New System.Drawing.Size(136, 20)
        Me.cbUseImapSsl.TabIndex = 3
        Me.cbUseImapSsl.Text = "Use SSL and port 993"
        '
        'bListImapFolders
        '
        Me.bListImapFolders.Location = New System.Drawing.Point(200, 56)
        Me.bListImapFolders.Name = "bListImapFolders"
        Me.bListImapFolders.Size = New System.Drawing.Size(128, 24)
        Me.bListImapFolders.TabIndex = 5
        Me.bListImapFolders.Text = "Select Folder from List"
        '
        'tbImapPassword
        '
        Me.tbImapPassword.Location = New System.Drawing.Point(64, 56)
        Me.tbImapPassword.Name = "tbImapPassword"
        Me.tbImapPassword.PasswordChar = "*"c
        Me.tbImapPassword.Size = New System.Drawing.Size(124, 20)
        Me.tbImapPassword.TabIndex = 2
        Me.tbImapPassword.Text = ""
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(4, 56)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(56, 24)
        Me.label6.TabIndex = 10
        Me.label6.Text = "Password"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImapLogin
        '
        Me.tbImapLogin.Location = New System.Drawing.Point(64, 32)
        Me.tbImapLogin.Name = "tbImapLogin"
        Me.tbImapLogin.Size = New System.Drawing.Size(124, 20)
        Me.tbImapLogin.TabIndex = 1
        Me.tbImapLogin.Text = ""
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(20, 32)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(40, 24)
        Me.label5.TabIndex = 8
        Me.label5.Text = "Login"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImapFolderName
        '
        Me.tbImapFolderName.Location = New System.Drawing.Point(200, 32)
        Me.tbImapFolderName.Name = "tbImapFolderName"
        Me.tbImapFolderName.Size = New System.Drawing.Size(128, 20)
        Me.tbImapFolderName.TabIndex = 4
        Me.tbImapFolderName.Text = "Inbox"
        '
        'tbImapServerName
        '
        Me.tbImapServerName.Location = New System.Drawing.Point(64, 8)
        Me.tbImapServerName.Name = "tbImapServerName"
        Me.tbImapServerName.Size = New System.Drawing.Size(124, 20)
        Me.tbImapServerName.TabIndex = 0
        Me.tbImapServerName.Text = ""
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(20, 8)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(40, 24)
        Me.label3.TabIndex = 0
        Me.label3.Text = "Server"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpPop3Mailbox
        '
        Me.tpPop3Mailbox.Controls.Add(Me.tbPop3Password)
        Me.tpPop3Mailbox.Controls.Add(Me.label10)
        Me.tpPop3Mailbox.Controls.Add(Me.cbUsePop3Ssl)
        Me.tpPop3Mailbox.Controls.Add(Me.tbPop3Login)
        Me.tpPop3Mailbox.Controls.Add(Me.label8)
        Me.tpPop3Mailbox.Controls.Add(Me.tbPop3ServerName)
        Me.tpPop3Mailbox.Controls.Add(Me.label9)
        Me.tpPop3Mailbox.Location = New System.Drawing.Point(4, 22)
        Me.tpPop3Mailbox.Name = "tpPop3Mailbox"
        Me.tpPop3Mailbox.Size = New System.Drawing.Size(340, 86)
        Me.tpPop3Mailbox.TabIndex = 2
        Me.tpPop3Mailbox.Text = "POP3 Mailbox"
        Me.tpPop3Mailbox.Visible = False
        '
        'tbPop3Password
        '
        Me.tbPop3Password.Location = New System.Drawing.Point(64, 56)
        Me.tbPop3Password.Name = "tbPop3Password"
        Me.tbPop3Password.PasswordChar = "*"c
        Me.tbPop3Password.Size = New System.Drawing.Size(124, 20)
        Me.tbPop3Password.TabIndex = 2
        Me.tbPop3Password.Text = ""
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(4, 56)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(56, 24)
        Me.label10.TabIndex = 19
        Me.label10.Text = "Password"
        Me.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbUsePop3Ssl
        '
        Me.cbUsePop3Ssl.Location = New System.Drawing.Point(200, 8)
        Me.cbUsePop3Ssl.Name = "cbUsePop3Ssl"
        Me.cbUsePop3Ssl.Size = New System.Drawing.Size(136, 20)
        Me.cbUsePop3Ssl.TabIndex = 3
        Me.cbUsePop3Ssl.Text = "Use SSL and port 995"
        '
        'tbPop3Login
        '
        Me.tbPop3Login.Location = New System.Drawing.Point(64, 32)
        Me.tbPop3Login.Name = "tbPop3Login"
        Me.tbPop3Login.Size = New System.Drawing.Size(124, 20)
        Me.tbPop3Login.TabIndex = 1
        Me.tbPop3Login.Text = ""
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(20, 32)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(40, 24)
        Me.label8.TabIndex = 16
        Me.label8.Text = "Login"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbPop3ServerName
        '
        Me.tbPop3ServerName.Location = New System.Drawing.Point(64, 8)
        Me.tbPop3ServerName.Name = "tbPop3ServerName"
        Me.tbPop3ServerName.Size = New System.Drawing.Size(124, 20)
        Me.tbPop3ServerName.TabIndex = 0
        Me.tbPop3ServerName.Text = ""
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(20, 8)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(40, 24)
        Me.label9.TabIndex = 14
        Me.label9.Text = "Server"
        Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(136, 24)
        Me.label1.TabIndex = 22
        Me.label1.Text = "MailBee.NET License Key"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbLicenseKey
        '
        Me.tbLicenseKey.Location = New System.Drawing.Point(144, 8)
        Me.tbLicenseKey.Name = "tbLicenseKey"
        Me.tbLicenseKey.Size = New System.Drawing.Size(240, 20)
        Me.tbLicenseKey.TabIndex = 0
        Me.tbLicenseKey.Text = ""
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Controls.Add(Me.bMarkSelectedAsNotSpam)
        Me.groupBox3.Controls.Add(Me.bMarkSelectedAsSpam)
        Me.groupBox3.Controls.Add(Me.bMarkAllAsSpam)
        Me.groupBox3.Controls.Add(Me.bMarkAllAsNotSpam)
        Me.groupBox3.Controls.Add(Me.lvMessages)
        Me.groupBox3.Location = New System.Drawing.Point(4, 236)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(624, 216)
        Me.groupBox3.TabIndex = 4
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "To train the filter, mark the e-mails as spam or not spam"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(504, 16)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(112, 24)
        Me.label4.TabIndex = 5
        Me.label4.Text = "You say:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bMarkSelectedAsNotSpam
        '
        Me.bMarkSelectedAsNotSpam.Location = New System.Drawing.Point(504, 152)
        Me.bMarkSelectedAsNotSpam.Name = "bMarkSelectedAsNotSpam"
        Me.bMarkSelectedAsNotSpam.Size = New System.Drawing.Size(112, 24)
        Me.bMarkSelectedAsNotSpam.TabIndex = 4
        Me.bMarkSelectedAsNotSpam.Text = "Selected Not Spam"
        '
        'bMarkSelectedAsSpam
        '
        Me.bMarkSelectedAsSpam.Location = New System.Drawing.Point(504, 80)
        Me.bMarkSelectedAsSpam.Name = "bMarkSelectedAsSpam"
        Me.bMarkSelectedAsSpam.Size = New System.Drawing.Size(112, 24)
        Me.bMarkSelectedAsSpam.TabIndex = 2
        Me.bMarkSelectedAsSpam.Text = "Selected Spam"
        '
        'bMarkAllAsSpam
        '
        Me.bMarkAllAsSpam.Location = New System.Drawing.Point(504, 48)
        Me.bMarkAllAsSpam.Name = "bMarkAllAsSpam"
        Me.bMarkAllAsSpam.Size = New System.Drawing.Size(112, 24)
        Me.bMarkAllAsSpam.TabIndex = 1
        Me.bMarkAllAsSpam.Text = "All Spam"
        '
        'bMarkAllAsNotSpam
        '
        Me.bMarkAllAsNotSpam.Location = New System.Drawing.Point(504, 120)
        Me.bMarkAllAsNotSpam.Name = "bMarkAllAsNotSpam"
        Me.bMarkAllAsNotSpam.Size = New System.Drawing.Size(112, 24)
        Me.bMarkAllAsNotSpam.TabIndex = 3
        Me.bMarkAllAsNotSpam.Text = "All Not Spam"
        '
        'lvMessages
        '
        Me.lvMessages.AutoArrange = False
        Me.lvMessages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chNumber, Me.chScore, Me.chOutcome, Me.chYouSay, Me.chFrom, Me.chTo, Me.chSubject})
        Me.lvMessages.FullRowSelect = True
        Me.lvMessages.GridLines = True
        Me.lvMessages.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvMessages.HideSelection = False
        Me.lvMessages.Location = New System.Drawing.Point(8, 16)
        Me.lvMessages.Name = "lvMessages"
        Me.lvMessages.Size = New System.Drawing.Size(488, 192)
        Me.lvMessages.TabIndex = 0
        Me.lvMessages.View = System.Windows.Forms.View.Details
        '
        'chNumber
        '
        Me.chNumber.Text = "#"
        Me.chNumber.Width = 30
        '
        'chScore
        '
        Me.chScore.Text = "Score"
        Me.chScore.Width = 40
        '
        'chOutcome
        '
        Me.chOutcome.Text = "Outcome"
        '
        'chYouSay
        '
        Me.chYouSay.Text = "You Say"
        '
        'chFrom
        '
        Me.chFrom.Text = "From"
        Me.chFrom.Width = 80
        '
        'chTo
        '
        Me.chTo.Text = "To"
        Me.chTo.Width = 80
        '
        'chSubject
        '
        Me.chSubject.Text = "Subject"
        Me.chSubject.Width = 110
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.lDatabaseStatus)
        Me.groupBox1.Controls.Add(Me.tbDatabaseFolder)
        Me.groupBox1.Controls.Add(Me.bSelectDatabaseFolder)
        Me.groupBox1.Controls.Add(Me.bSaveDatabase)
        Me.groupBox1.Controls.Add(Me.bLoadDatabase)
        Me.groupBox1.Location = New System.Drawing.Point(4, 32)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(624, 52)
        Me.groupBox1.TabIndex = 2
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Select the folder for a spam filter database "
        '
        'lDatabaseStatus
        '
        Me.lDatabaseStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lDatabaseStatus.Location = New System.Drawing.Point(296, 20)
        Me.lDatabaseStatus.Name = "lDatabaseStatus"
        Me.lDatabaseStatus.Size = New System.Drawing.Size(112, 24)
        Me.lDatabaseStatus.TabIndex = 4
        Me.lDatabaseStatus.Text = "No database loaded"
        Me.lDatabaseStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDatabaseFolder
        '
        Me.tbDatabaseFolder.Location = New System.Drawing.Point(8, 20)
        Me.tbDatabaseFolder.Name = "tbDatabaseFolder"
        Me.tbDatabaseFolder.Size = New System.Drawing.Size(216, 20)
        Me.tbDatabaseFolder.TabIndex = 0
        Me.tbDatabaseFolder.Text = ""
        '
        'bSelectDatabaseFolder
        '
        Me.bSelectDatabaseFolder.Location = New System.Drawing.Point(232, 20)
        Me.bSelectDatabaseFolder.Name = "bSelectDatabaseFolder"
        Me.bSelectDatabaseFolder.Size = New System.Drawing.Size(56, 24)
        Me.bSelectDatabaseFolder.TabIndex = 1
        Me.bSelectDatabaseFolder.Text = "Browse"
        '
        'bSaveDatabase
        '
        Me.bSaveDatabase.Location = New System.Drawing.Point(520, 20)
        Me.bSaveDatabase.Name = "bSaveDatabase"
        Me.bSaveDatabase.Size = New System.Drawing.Size(96, 24)
        Me.bSaveDatabase.TabIndex = 3
        Me.bSaveDatabase.Text = "Save Database"
        '
        'bLoadDatabase
        '
        Me.bLoadDatabase.Location = New System.Drawing.Point(416, 20)
        Me.bLoadDatabase.Name = "bLoadDatabase"
        Me.bLoadDatabase.Size = New System.Drawing.Size(96, 24)
        Me.bLoadDatabase.TabIndex = 2
        Me.bLoadDatabase.Text = "Load Database"
        '
        'bHelp
        '
        Me.bHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.bHelp.Location = New System.Drawing.Point(524, 8)
        Me.bHelp.Name = "bHelp"
        Me.bHelp.Size = New System.Drawing.Size(96, 24)
        Me.bHelp.TabIndex = 1
        Me.bHelp.Text = "? - How to Use"
        '
        'fMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.bHelp)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.tbLicenseKey)
        Me.Controls.Add(Me.groupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fMain"
        Me.Text = "MailBee.NET AntiSpam + IMAP + POP3 + SSL Demo VB.NET"
        Me.groupBox2.ResumeLayout(False)
        CType(Me.nudMaxMsgCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcSrcSelector.ResumeLayout(False)
        Me.tpLocalFolder.ResumeLayout(False)
        Me.tpImapFolder.ResumeLayout(False)
        Me.tpPop3Mailbox.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
