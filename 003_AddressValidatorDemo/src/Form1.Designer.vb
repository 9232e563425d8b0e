<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
		Me.chFrozenTill = New System.Windows.Forms.ColumnHeader()
		Me.label7 = New System.Windows.Forms.Label()
		Me.tpLog = New System.Windows.Forms.TabPage()
		Me.txtLog = New System.Windows.Forms.TextBox()
		Me.radioSql = New System.Windows.Forms.RadioButton()
		Me.txtSqlConnection = New System.Windows.Forms.TextBox()
		Me.txtReport = New System.Windows.Forms.TextBox()
		Me.radioFile = New System.Windows.Forms.RadioButton()
		Me.label6 = New System.Windows.Forms.Label()
		Me.tpReport = New System.Windows.Forms.TabPage()
		Me.txtFileName = New System.Windows.Forms.TextBox()
		Me.chkEnableLog = New System.Windows.Forms.CheckBox()
		Me.chLastUpdatedAt = New System.Windows.Forms.ColumnHeader()
		Me.chkEnableReport = New System.Windows.Forms.CheckBox()
		Me.btnResetToGood = New System.Windows.Forms.Button()
		Me.timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.progressBar1 = New System.Windows.Forms.ProgressBar()
		Me.tabControl1 = New System.Windows.Forms.TabControl()
		Me.tpHelp = New System.Windows.Forms.TabPage()
		Me.textBox1 = New System.Windows.Forms.TextBox()
		Me.tpData = New System.Windows.Forms.TabPage()
		Me.lvData = New System.Windows.Forms.ListView()
		Me.chEmail = New System.Windows.Forms.ColumnHeader()
		Me.chStatus = New System.Windows.Forms.ColumnHeader()
		Me.txtSqlDatabase = New System.Windows.Forms.TextBox()
		Me.label5 = New System.Windows.Forms.Label()
		Me.txtWhitelist = New System.Windows.Forms.TextBox()
		Me.txtBlacklist = New System.Windows.Forms.TextBox()
		Me.label4 = New System.Windows.Forms.Label()
		Me.label3 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.txtMaxThreadCount = New System.Windows.Forms.TextBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.txtLicenseKey = New System.Windows.Forms.TextBox()
		Me.btnAbort = New System.Windows.Forms.Button()
		Me.btnValidate = New System.Windows.Forms.Button()
		Me.tpLog.SuspendLayout()
		Me.tpReport.SuspendLayout()
		Me.tabControl1.SuspendLayout()
		Me.tpHelp.SuspendLayout()
		Me.tpData.SuspendLayout()
		Me.SuspendLayout()
		'
		'chFrozenTill
		'
		Me.chFrozenTill.Text = "Frozen till"
		Me.chFrozenTill.Width = 100
		'
		'label7
		'
		Me.label7.AutoSize = True
		Me.label7.Location = New System.Drawing.Point(522, 107)
		Me.label7.Margin = New System.Windows.Forms.Padding(0)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(53, 13)
		Me.label7.TabIndex = 46
		Me.label7.Text = "Database"
		'
		'tpLog
		'
		Me.tpLog.Controls.Add(Me.txtLog)
		Me.tpLog.Location = New System.Drawing.Point(4, 22)
		Me.tpLog.Name = "tpLog"
		Me.tpLog.Padding = New System.Windows.Forms.Padding(3)
		Me.tpLog.Size = New System.Drawing.Size(837, 300)
		Me.tpLog.TabIndex = 2
		Me.tpLog.Text = "Log"
		Me.tpLog.UseVisualStyleBackColor = True
		'
		'txtLog
		'
		Me.txtLog.Font = New System.Drawing.Font("Consolas", 8.25!)
		Me.txtLog.Location = New System.Drawing.Point(6, 7)
		Me.txtLog.Multiline = True
		Me.txtLog.Name = "txtLog"
		Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtLog.Size = New System.Drawing.Size(825, 286)
		Me.txtLog.TabIndex = 1
		'
		'radioSql
		'
		Me.radioSql.AutoSize = True
		Me.radioSql.Location = New System.Drawing.Point(308, 107)
		Me.radioSql.Name = "radioSql"
		Me.radioSql.Size = New System.Drawing.Size(80, 17)
		Me.radioSql.TabIndex = 45
		Me.radioSql.Text = "SQL Server"
		Me.radioSql.UseVisualStyleBackColor = True
		'
		'txtSqlConnection
		'
		Me.txtSqlConnection.Enabled = False
		Me.txtSqlConnection.Location = New System.Drawing.Point(391, 105)
		Me.txtSqlConnection.Name = "txtSqlConnection"
		Me.txtSqlConnection.Size = New System.Drawing.Size(128, 20)
		Me.txtSqlConnection.TabIndex = 44
		Me.txtSqlConnection.Text = "(local)\SQLEXPRESS"
		'
		'txtReport
		'
		Me.txtReport.Location = New System.Drawing.Point(6, 6)
		Me.txtReport.Multiline = True
		Me.txtReport.Name = "txtReport"
		Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtReport.Size = New System.Drawing.Size(825, 288)
		Me.txtReport.TabIndex = 0
		'
		'radioFile
		'
		Me.radioFile.AutoSize = True
		Me.radioFile.Checked = True
		Me.radioFile.Location = New System.Drawing.Point(102, 106)
		Me.radioFile.Name = "radioFile"
		Me.radioFile.Size = New System.Drawing.Size(65, 17)
		Me.radioFile.TabIndex = 43
		Me.radioFile.TabStop = True
		Me.radioFile.Text = "Text File"
		Me.radioFile.UseVisualStyleBackColor = True
		'
		'label6
		'
		Me.label6.AutoSize = True
		Me.label6.Location = New System.Drawing.Point(1, 109)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(73, 13)
		Me.label6.TabIndex = 42
		Me.label6.Text = " Data Storage"
		'
		'tpReport
		'
		Me.tpReport.Controls.Add(Me.txtReport)
		Me.tpReport.Location = New System.Drawing.Point(4, 22)
		Me.tpReport.Name = "tpReport"
		Me.tpReport.Padding = New System.Windows.Forms.Padding(3)
		Me.tpReport.Size = New System.Drawing.Size(837, 300)
		Me.tpReport.TabIndex = 1
		Me.tpReport.Text = "Report"
		Me.tpReport.UseVisualStyleBackColor = True
		'
		'txtFileName
		'
		Me.txtFileName.Location = New System.Drawing.Point(173, 105)
		Me.txtFileName.Name = "txtFileName"
		Me.txtFileName.Size = New System.Drawing.Size(113, 20)
		Me.txtFileName.TabIndex = 41
		Me.txtFileName.Text = "data.txt"
		'
		'chkEnableLog
		'
		Me.chkEnableLog.AutoSize = True
		Me.chkEnableLog.Location = New System.Drawing.Point(343, 31)
		Me.chkEnableLog.Name = "chkEnableLog"
		Me.chkEnableLog.Size = New System.Drawing.Size(359, 17)
		Me.chkEnableLog.TabIndex = 40
		Me.chkEnableLog.Text = "Enable On-Screen Log (report and log can be slow with many threads!)"
		Me.chkEnableLog.UseVisualStyleBackColor = True
		'
		'chLastUpdatedAt
		'
		Me.chLastUpdatedAt.Text = "Last updated at"
		Me.chLastUpdatedAt.Width = 100
		'
		'chkEnableReport
		'
		Me.chkEnableReport.AutoSize = True
		Me.chkEnableReport.Location = New System.Drawing.Point(233, 31)
		Me.chkEnableReport.Name = "chkEnableReport"
		Me.chkEnableReport.Size = New System.Drawing.Size(94, 17)
		Me.chkEnableReport.TabIndex = 39
		Me.chkEnableReport.Text = "Enable Report"
		Me.chkEnableReport.UseVisualStyleBackColor = True
		'
		'btnResetToGood
		'
		Me.btnResetToGood.Enabled = False
		Me.btnResetToGood.Location = New System.Drawing.Point(708, 87)
		Me.btnResetToGood.Name = "btnResetToGood"
		Me.btnResetToGood.Size = New System.Drawing.Size(142, 36)
		Me.btnResetToGood.TabIndex = 38
		Me.btnResetToGood.Text = "Set All Good"
		Me.btnResetToGood.UseVisualStyleBackColor = True
		'
		'timer1
		'
		Me.timer1.Interval = 500
		'
		'progressBar1
		'
		Me.progressBar1.Location = New System.Drawing.Point(4, 470)
		Me.progressBar1.Name = "progressBar1"
		Me.progressBar1.Size = New System.Drawing.Size(842, 11)
		Me.progressBar1.TabIndex = 37
		'
		'tabControl1
		'
		Me.tabControl1.Controls.Add(Me.tpHelp)
		Me.tabControl1.Controls.Add(Me.tpData)
		Me.tabControl1.Controls.Add(Me.tpReport)
		Me.tabControl1.Controls.Add(Me.tpLog)
		Me.tabControl1.Location = New System.Drawing.Point(5, 138)
		Me.tabControl1.Name = "tabControl1"
		Me.tabControl1.SelectedIndex = 0
		Me.tabControl1.Size = New System.Drawing.Size(845, 326)
		Me.tabControl1.TabIndex = 36
		'
		'tpHelp
		'
		Me.tpHelp.Controls.Add(Me.textBox1)
		Me.tpHelp.Location = New System.Drawing.Point(4, 22)
		Me.tpHelp.Name = "tpHelp"
		Me.tpHelp.Padding = New System.Windows.Forms.Padding(3)
		Me.tpHelp.Size = New System.Drawing.Size(837, 300)
		Me.tpHelp.TabIndex = 3
		Me.tpHelp.Text = "Help"
		Me.tpHelp.UseVisualStyleBackColor = True
		'
		'textBox1
		'
		Me.textBox1.Location = New System.Drawing.Point(6, 7)
		Me.textBox1.Multiline = True
		Me.textBox1.Name = "textBox1"
		Me.textBox1.ReadOnly = True
		Me.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.textBox1.Size = New System.Drawing.Size(825, 287)
		Me.textBox1.TabIndex = 1
		Me.textBox1.Text = resources.GetString("textBox1.Text")
		'
		'tpData
		'
		Me.tpData.Controls.Add(Me.lvData)
		Me.tpData.Location = New System.Drawing.Point(4, 22)
		Me.tpData.Name = "tpData"
		Me.tpData.Padding = New System.Windows.Forms.Padding(3)
		Me.tpData.Size = New System.Drawing.Size(837, 300)
		Me.tpData.TabIndex = 0
		Me.tpData.Text = "Data"
		Me.tpData.UseVisualStyleBackColor = True
		'
		'lvData
		'
		Me.lvData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chEmail, Me.chStatus, Me.chLastUpdatedAt, Me.chFrozenTill})
		Me.lvData.Location = New System.Drawing.Point(6, 6)
		Me.lvData.Name = "lvData"
		Me.lvData.Size = New System.Drawing.Size(825, 288)
		Me.lvData.TabIndex = 3
		Me.lvData.UseCompatibleStateImageBehavior = False
		Me.lvData.View = System.Windows.Forms.View.Details
		'
		'chEmail
		'
		Me.chEmail.Text = "E-mail address"
		Me.chEmail.Width = 220
		'
		'chStatus
		'
		Me.chStatus.Text = "Status"
		Me.chStatus.Width = 200
		'
		'txtSqlDatabase
		'
		Me.txtSqlDatabase.Enabled = False
		Me.txtSqlDatabase.Location = New System.Drawing.Point(577, 105)
		Me.txtSqlDatabase.Name = "txtSqlDatabase"
		Me.txtSqlDatabase.Size = New System.Drawing.Size(125, 20)
		Me.txtSqlDatabase.TabIndex = 47
		Me.txtSqlDatabase.Text = "allavo"
		'
		'label5
		'
		Me.label5.AutoSize = True
		Me.label5.Location = New System.Drawing.Point(1, 83)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(50, 13)
		Me.label5.TabIndex = 35
		Me.label5.Text = " Whitelist"
		'
		'txtWhitelist
		'
		Me.txtWhitelist.Location = New System.Drawing.Point(102, 80)
		Me.txtWhitelist.Name = "txtWhitelist"
		Me.txtWhitelist.Size = New System.Drawing.Size(600, 20)
		Me.txtWhitelist.TabIndex = 34
		Me.txtWhitelist.Text = "*@trusted.domain,*@LAN-domain-without-dot-in-name,trusted-user@company.com"
		'
		'txtBlacklist
		'
		Me.txtBlacklist.Location = New System.Drawing.Point(102, 54)
		Me.txtBlacklist.Name = "txtBlacklist"
		Me.txtBlacklist.Size = New System.Drawing.Size(600, 20)
		Me.txtBlacklist.TabIndex = 32
		Me.txtBlacklist.Text = "ignore-me@domain.com,*@skip-whole-domain.com"
		'
		'label4
		'
		Me.label4.AutoSize = True
		Me.label4.Location = New System.Drawing.Point(1, 57)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(49, 13)
		Me.label4.TabIndex = 33
		Me.label4.Text = " Blacklist"
		'
		'label3
		'
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(139, 32)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(78, 13)
		Me.label3.TabIndex = 31
		Me.label3.Text = "-1 is ""up to 60"""
		'
		'label2
		'
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(1, 32)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(98, 13)
		Me.label2.TabIndex = 30
		Me.label2.Text = " Max Thread Count"
		'
		'txtMaxThreadCount
		'
		Me.txtMaxThreadCount.Location = New System.Drawing.Point(102, 29)
		Me.txtMaxThreadCount.Name = "txtMaxThreadCount"
		Me.txtMaxThreadCount.Size = New System.Drawing.Size(31, 20)
		Me.txtMaxThreadCount.TabIndex = 29
		Me.txtMaxThreadCount.Text = "-1"
		Me.txtMaxThreadCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'label1
		'
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(1, 6)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(68, 13)
		Me.label1.TabIndex = 28
		Me.label1.Text = " License Key"
		'
		'txtLicenseKey
		'
		Me.txtLicenseKey.Location = New System.Drawing.Point(102, 3)
		Me.txtLicenseKey.Name = "txtLicenseKey"
		Me.txtLicenseKey.Size = New System.Drawing.Size(600, 20)
		Me.txtLicenseKey.TabIndex = 27
		'
		'btnAbort
		'
		Me.btnAbort.Enabled = False
		Me.btnAbort.Location = New System.Drawing.Point(708, 45)
		Me.btnAbort.Name = "btnAbort"
		Me.btnAbort.Size = New System.Drawing.Size(142, 36)
		Me.btnAbort.TabIndex = 26
		Me.btnAbort.Text = "Abort"
		Me.btnAbort.UseVisualStyleBackColor = True
		'
		'btnValidate
		'
		Me.btnValidate.Location = New System.Drawing.Point(708, 3)
		Me.btnValidate.Name = "btnValidate"
		Me.btnValidate.Size = New System.Drawing.Size(142, 36)
		Me.btnValidate.TabIndex = 25
		Me.btnValidate.Text = "Load Data"
		Me.btnValidate.UseVisualStyleBackColor = True
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(850, 485)
		Me.Controls.Add(Me.label7)
		Me.Controls.Add(Me.radioSql)
		Me.Controls.Add(Me.txtSqlConnection)
		Me.Controls.Add(Me.radioFile)
		Me.Controls.Add(Me.label6)
		Me.Controls.Add(Me.txtFileName)
		Me.Controls.Add(Me.chkEnableLog)
		Me.Controls.Add(Me.chkEnableReport)
		Me.Controls.Add(Me.btnResetToGood)
		Me.Controls.Add(Me.progressBar1)
		Me.Controls.Add(Me.tabControl1)
		Me.Controls.Add(Me.txtSqlDatabase)
		Me.Controls.Add(Me.label5)
		Me.Controls.Add(Me.txtWhitelist)
		Me.Controls.Add(Me.txtBlacklist)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.txtMaxThreadCount)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.txtLicenseKey)
		Me.Controls.Add(Me.btnAbort)
		Me.Controls.Add(Me.btnValidate)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Form1"
		Me.Text = "MailBee.NET Address Validator VB Demo"
		Me.tpLog.ResumeLayout(False)
		Me.tpLog.PerformLayout()
		Me.tpReport.ResumeLayout(False)
		Me.tpReport.PerformLayout()
		Me.tabControl1.ResumeLayout(False)
		Me.tpHelp.ResumeLayout(False)
		Me.tpHelp.PerformLayout()
		Me.tpData.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
	Private WithEvents chFrozenTill As System.Windows.Forms.ColumnHeader
	Private WithEvents label7 As System.Windows.Forms.Label
	Private WithEvents tpLog As System.Windows.Forms.TabPage
	Private WithEvents txtLog As System.Windows.Forms.TextBox
	Private WithEvents radioSql As System.Windows.Forms.RadioButton
	Private WithEvents txtSqlConnection As System.Windows.Forms.TextBox
	Private WithEvents txtReport As System.Windows.Forms.TextBox
	Private WithEvents radioFile As System.Windows.Forms.RadioButton
	Private WithEvents label6 As System.Windows.Forms.Label
	Private WithEvents tpReport As System.Windows.Forms.TabPage
	Private WithEvents txtFileName As System.Windows.Forms.TextBox
	Private WithEvents chkEnableLog As System.Windows.Forms.CheckBox
	Private WithEvents chLastUpdatedAt As System.Windows.Forms.ColumnHeader
	Private WithEvents chkEnableReport As System.Windows.Forms.CheckBox
	Private WithEvents btnResetToGood As System.Windows.Forms.Button
	Private WithEvents timer1 As System.Windows.Forms.Timer
	Private WithEvents progressBar1 As System.Windows.Forms.ProgressBar
	Private WithEvents tabControl1 As System.Windows.Forms.TabControl
	Private WithEvents tpHelp As System.Windows.Forms.TabPage
	Private WithEvents textBox1 As System.Windows.Forms.TextBox
	Private WithEvents tpData As System.Windows.Forms.TabPage
	Private WithEvents lvData As System.Windows.Forms.ListView
	Private WithEvents chEmail As System.Windows.Forms.ColumnHeader
	Private WithEvents chStatus As System.Windows.Forms.ColumnHeader
	Private WithEvents txtSqlDatabase As System.Windows.Forms.TextBox
	Private WithEvents label5 As System.Windows.Forms.Label
	Private WithEvents txtWhitelist As System.Windows.Forms.TextBox
	Private WithEvents txtBlacklist As System.Windows.Forms.TextBox
	Private WithEvents label4 As System.Windows.Forms.Label
	Private WithEvents label3 As System.Windows.Forms.Label
	Private WithEvents label2 As System.Windows.Forms.Label
	Private WithEvents txtMaxThreadCount As System.Windows.Forms.TextBox
	Private WithEvents label1 As System.Windows.Forms.Label
	Private WithEvents txtLicenseKey As System.Windows.Forms.TextBox
	Private WithEvents btnAbort As System.Windows.Forms.Button
	Private WithEvents btnValidate As System.Windows.Forms.Button
End Class
