Partial Class FormMain
	Inherits System.Windows.Forms.Form

	'/// <summary>
	'/// Clean up any resources being used.
	'/// </summary>
	Protected Overloads Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Windows Form Designer generated code"

	Private WithEvents label1 As Label
	Private WithEvents textBoxLicenseKey As TextBox
	Private WithEvents label2 As Label
	Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
	Private WithEvents label4 As Label
	Private WithEvents label5 As Label
	Private WithEvents label6 As Label
	Private WithEvents label7 As Label
	Private WithEvents label8 As Label
	Private WithEvents label9 As Label
	Private WithEvents label10 As Label
	Private WithEvents label11 As Label
	Private WithEvents buttonSend As Button
	Private WithEvents label12 As Label
	Private WithEvents buttonGetLastEmail As Button
	Private WithEvents label13 As Label
	Private WithEvents label14 As Label
	Private WithEvents label15 As Label
	Private WithEvents label16 As Label
	Private WithEvents label17 As Label
	Private WithEvents label18 As Label
	Private WithEvents label19 As Label
	Private WithEvents openFileDialogCert As OpenFileDialog
	Private WithEvents checkBoxTLSOverSmtp As CheckBox
	Private WithEvents textBoxSmtpServer As TextBox
	Private WithEvents textBoxSmtpUserName As TextBox
	Private WithEvents textBoxSmtpPassword As TextBox
	Private WithEvents textBoxSmtpFrom As TextBox
	Private WithEvents textBoxSmtpTo As TextBox
	Private WithEvents textBoxSmtpSubject As TextBox
	Private WithEvents textBoxSmtpPort As TextBox
	Private WithEvents checkBoxUseSmtpAuth As CheckBox
	Private WithEvents textBoxSmtpBody As TextBox
	Private WithEvents radioButtonPop3 As RadioButton
	Private WithEvents radioButtonImap As RadioButton
	Private WithEvents checkBoxTLSOverPop3Imap As CheckBox
	Private WithEvents textBoxIncomingMailUserName As TextBox
	Private WithEvents textBoxIncomingMailServer As TextBox
	Private WithEvents textBoxIncomingMailBody As TextBox
	Private WithEvents textBoxIncomingMailPort As TextBox
	Private WithEvents textBoxIncomingMailSubject As TextBox
	Private WithEvents textBoxIncomingMailTo As TextBox
	Private WithEvents textBoxIncomingMailFrom As TextBox
	Private WithEvents textBoxIncomingMailPassword As TextBox
	Private WithEvents checkBoxUsePowerup As System.Windows.Forms.CheckBox
	'/// <summary>
	'/// Required designer variable.
	'/// </summary>
	Private components As System.ComponentModel.Container = Nothing

	'/// <summary>
	'/// Required method for Designer support - do not modify 
	'/// the contents of this method with the code editor.
	'/// </summary>
	Private Sub InitializeComponent()
		Me.label1 = New System.Windows.Forms.Label()
		Me.textBoxLicenseKey = New System.Windows.Forms.TextBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.buttonSend = New System.Windows.Forms.Button()
		Me.checkBoxTLSOverSmtp = New System.Windows.Forms.CheckBox()
		Me.label4 = New System.Windows.Forms.Label()
		Me.textBoxSmtpServer = New System.Windows.Forms.TextBox()
		Me.textBoxSmtpUserName = New System.Windows.Forms.TextBox()
		Me.label5 = New System.Windows.Forms.Label()
		Me.textBoxSmtpPassword = New System.Windows.Forms.TextBox()
		Me.label6 = New System.Windows.Forms.Label()
		Me.label7 = New System.Windows.Forms.Label()
		Me.textBoxSmtpFrom = New System.Windows.Forms.TextBox()
		Me.label8 = New System.Windows.Forms.Label()
		Me.textBoxSmtpTo = New System.Windows.Forms.TextBox()
		Me.label9 = New System.Windows.Forms.Label()
		Me.textBoxSmtpSubject = New System.Windows.Forms.TextBox()
		Me.textBoxSmtpPort = New System.Windows.Forms.TextBox()
		Me.label10 = New System.Windows.Forms.Label()
		Me.checkBoxUseSmtpAuth = New System.Windows.Forms.CheckBox()
		Me.textBoxSmtpBody = New System.Windows.Forms.TextBox()
		Me.label11 = New System.Windows.Forms.Label()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.radioButtonImap = New System.Windows.Forms.RadioButton()
		Me.radioButtonPop3 = New System.Windows.Forms.RadioButton()
		Me.textBoxIncomingMailUserName = New System.Windows.Forms.TextBox()
		Me.textBoxIncomingMailServer = New System.Windows.Forms.TextBox()
		Me.label12 = New System.Windows.Forms.Label()
		Me.checkBoxTLSOverPop3Imap = New System.Windows.Forms.CheckBox()
		Me.buttonGetLastEmail = New System.Windows.Forms.Button()
		Me.label13 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailBody = New System.Windows.Forms.TextBox()
		Me.label14 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailPort = New System.Windows.Forms.TextBox()
		Me.textBoxIncomingMailSubject = New System.Windows.Forms.TextBox()
		Me.label15 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailTo = New System.Windows.Forms.TextBox()
		Me.label16 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailFrom = New System.Windows.Forms.TextBox()
		Me.label17 = New System.Windows.Forms.Label()
		Me.label18 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailPassword = New System.Windows.Forms.TextBox()
		Me.label19 = New System.Windows.Forms.Label()
		Me.openFileDialogCert = New System.Windows.Forms.OpenFileDialog()
		Me.checkBoxUsePowerup = New System.Windows.Forms.CheckBox()
		Me.groupBox1.SuspendLayout()
		Me.groupBox2.SuspendLayout()
		Me.SuspendLayout()
		' 
		' label1
		' 
		Me.label1.Location = New System.Drawing.Point(48, 8)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(472, 24)
		Me.label1.TabIndex = 0
		Me.label1.Text = "This demo can be used to send and receive e-mails using secure TLS/SSL connectio" & "ns."
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		' 
		' textBoxLicenseKey
		' 
		Me.textBoxLicenseKey.Location = New System.Drawing.Point(120, 40)
		Me.textBoxLicenseKey.Name = "textBoxLicenseKey"
		Me.textBoxLicenseKey.Size = New System.Drawing.Size(440, 20)
		Me.textBoxLicenseKey.TabIndex = 1
		' 
		' label2
		' 
		Me.label2.Location = New System.Drawing.Point(8, 40)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(112, 20)
		Me.label2.TabIndex = 2
		Me.label2.Text = "MailBee License Key"
		Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' groupBox1
		' 
		Me.groupBox1.Controls.Add(Me.buttonSend)
		Me.groupBox1.Controls.Add(Me.checkBoxTLSOverSmtp)
		Me.groupBox1.Controls.Add(Me.label4)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpServer)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpUserName)
		Me.groupBox1.Controls.Add(Me.label5)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpPassword)
		Me.groupBox1.Controls.Add(Me.label6)
		Me.groupBox1.Controls.Add(Me.label7)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpFrom)
		Me.groupBox1.Controls.Add(Me.label8)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpTo)
		Me.groupBox1.Controls.Add(Me.label9)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpSubject)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpPort)
		Me.groupBox1.Controls.Add(Me.label10)
		Me.groupBox1.Controls.Add(Me.checkBoxUseSmtpAuth)
		Me.groupBox1.Controls.Add(Me.textBoxSmtpBody)
		Me.groupBox1.Controls.Add(Me.label11)
		Me.groupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.groupBox1.Location = New System.Drawing.Point(8, 104)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(272, 296)
		Me.groupBox1.TabIndex = 4
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "Smtp With TLS/SSL"
		' 
		' buttonSend
		' 
		Me.buttonSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.buttonSend.Location = New System.Drawing.Point(189, 268)
		Me.buttonSend.Name = "buttonSend"
		Me.buttonSend.Size = New System.Drawing.Size(75, 23)
		Me.buttonSend.TabIndex = 9
		Me.buttonSend.Text = "Send"
		' 
		' checkBoxTLSOverSmtp
		' 
		Me.checkBoxTLSOverSmtp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.checkBoxTLSOverSmtp.Location = New System.Drawing.Point(124, 40)
		Me.checkBoxTLSOverSmtp.Name = "checkBoxTLSOverSmtp"
		Me.checkBoxTLSOverSmtp.Size = New System.Drawing.Size(144, 20)
		Me.checkBoxTLSOverSmtp.TabIndex = 2
		Me.checkBoxTLSOverSmtp.Text = "TLS Over Regular Port"
		' 
		' label4
		' 
		Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label4.Location = New System.Drawing.Point(8, 16)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(72, 20)
		Me.label4.TabIndex = 1
		Me.label4.Text = "Smtp Server"
		Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSmtpServer
		' 
		Me.textBoxSmtpServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpServer.Location = New System.Drawing.Point(80, 16)
		Me.textBoxSmtpServer.Name = "textBoxSmtpServer"
		Me.textBoxSmtpServer.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpServer.TabIndex = 0
		' 
		' textBoxSmtpUserName
		' 
		Me.textBoxSmtpUserName.Enabled = False
		Me.textBoxSmtpUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpUserName.Location = New System.Drawing.Point(80, 88)
		Me.textBoxSmtpUserName.Name = "textBoxSmtpUserName"
		Me.textBoxSmtpUserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpUserName.TabIndex = 3
		' 
		' label5
		' 
		Me.label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label5.Location = New System.Drawing.Point(8, 88)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(64, 20)
		Me.label5.TabIndex = 1
		Me.label5.Text = "User Name"
		Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSmtpPassword
		' 
		Me.textBoxSmtpPassword.Enabled = False
		Me.textBoxSmtpPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpPassword.Location = New System.Drawing.Point(80, 112)
		Me.textBoxSmtpPassword.Name = "textBoxSmtpPassword"
		Me.textBoxSmtpPassword.PasswordChar = "*"c
		Me.textBoxSmtpPassword.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpPassword.TabIndex = 4
		' 
		' label6
		' 
		Me.label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label6.Location = New System.Drawing.Point(8, 112)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(64, 20)
		Me.label6.TabIndex = 1
		Me.label6.Text = "Password"
		Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' label7
		' 
		Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label7.Location = New System.Drawing.Point(8, 136)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(64, 20)
		Me.label7.TabIndex = 1
		Me.label7.Text = "From:"
		Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSmtpFrom
		' 
		Me.textBoxSmtpFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpFrom.Location = New System.Drawing.Point(80, 136)
		Me.textBoxSmtpFrom.Name = "textBoxSmtpFrom"
		Me.textBoxSmtpFrom.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpFrom.TabIndex = 5
		' 
		' label8
		' 
		Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label8.Location = New System.Drawing.Point(8, 160)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(64, 20)
		Me.label8.TabIndex = 1
		Me.label8.Text = "To:"
		Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSmtpTo
		' 
		Me.textBoxSmtpTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpTo.Location = New System.Drawing.Point(80, 160)
		Me.textBoxSmtpTo.Name = "textBoxSmtpTo"
		Me.textBoxSmtpTo.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpTo.TabIndex = 6
		' 
		' label9
		' 
		Me.label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label9.Location = New System.Drawing.Point(8, 184)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(64, 20)
		Me.label9.TabIndex = 1
		Me.label9.Text = "Subject:"
		Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSmtpSubject
		' 
		Me.textBoxSmtpSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpSubject.Location = New System.Drawing.Point(80, 184)
		Me.textBoxSmtpSubject.Name = "textBoxSmtpSubject"
		Me.textBoxSmtpSubject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSmtpSubject.TabIndex = 7
		' 
		' textBoxSmtpPort
		' 
		Me.textBoxSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpPort.Location = New System.Drawing.Point(80, 40)
		Me.textBoxSmtpPort.MaxLength = 4
		Me.textBoxSmtpPort.Name = "textBoxSmtpPort"
		Me.textBoxSmtpPort.Size = New System.Drawing.Size(40, 20)
		Me.textBoxSmtpPort.TabIndex = 1
		Me.textBoxSmtpPort.Text = "465"
		' 
		' label10
		' 
		Me.label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label10.Location = New System.Drawing.Point(8, 40)
		Me.label10.Name = "label10"
		Me.label10.Size = New System.Drawing.Size(64, 20)
		Me.label10.TabIndex = 1
		Me.label10.Text = "Smtp Port"
		Me.label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' checkBoxUseSmtpAuth
		' 
		Me.checkBoxUseSmtpAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.checkBoxUseSmtpAuth.Location = New System.Drawing.Point(8, 64)
		Me.checkBoxUseSmtpAuth.Name = "checkBoxUseSmtpAuth"
		Me.checkBoxUseSmtpAuth.Size = New System.Drawing.Size(256, 20)
		Me.checkBoxUseSmtpAuth.TabIndex = 3
		Me.checkBoxUseSmtpAuth.Text = "Authenticate on Smtp Server"
		' 
		' textBoxSmtpBody
		' 
		Me.textBoxSmtpBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxSmtpBody.Location = New System.Drawing.Point(80, 208)
		Me.textBoxSmtpBody.Multiline = True
		Me.textBoxSmtpBody.Name = "textBoxSmtpBody"
		Me.textBoxSmtpBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxSmtpBody.Size = New System.Drawing.Size(184, 56)
		Me.textBoxSmtpBody.TabIndex = 8
		' 
		' label11
		' 
		Me.label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label11.Location = New System.Drawing.Point(8, 208)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(64, 20)
		Me.label11.TabIndex = 1
		Me.label11.Text = "Body:"
		Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' groupBox2
		' 
		Me.groupBox2.Controls.Add(Me.radioButtonImap)
		Me.groupBox2.Controls.Add(Me.radioButtonPop3)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailUserName)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailServer)
		Me.groupBox2.Controls.Add(Me.label12)
		Me.groupBox2.Controls.Add(Me.checkBoxTLSOverPop3Imap)
		Me.groupBox2.Controls.Add(Me.buttonGetLastEmail)
		Me.groupBox2.Controls.Add(Me.label13)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailBody)
		Me.groupBox2.Controls.Add(Me.label14)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailPort)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailSubject)
		Me.groupBox2.Controls.Add(Me.label15)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailTo)
		Me.groupBox2.Controls.Add(Me.label16)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailFrom)
		Me.groupBox2.Controls.Add(Me.label17)
		Me.groupBox2.Controls.Add(Me.label18)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailPassword)
		Me.groupBox2.Controls.Add(Me.label19)
		Me.groupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.groupBox2.Location = New System.Drawing.Point(288, 104)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(272, 296)
		Me.groupBox2.TabIndex = 4
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "Pop3/Imap With TLS/SSL"
		' 
		' radioButtonImap
		' 
		Me.radioButtonImap.Location = New System.Drawing.Point(216, 272)
		Me.radioButtonImap.Name = "radioButtonImap"
		Me.radioButtonImap.Size = New System.Drawing.Size(48, 16)
		Me.radioButtonImap.TabIndex = 11
		Me.radioButtonImap.Text = "Imap"
		' 
		' radioButtonPop3
		' 
		Me.radioButtonPop3.Checked = True
		Me.radioButtonPop3.Location = New System.Drawing.Point(152, 272)
		Me.radioButtonPop3.Name = "radioButtonPop3"
		Me.radioButtonPop3.Size = New System.Drawing.Size(56, 16)
		Me.radioButtonPop3.TabIndex = 10
		Me.radioButtonPop3.TabStop = True
		Me.radioButtonPop3.Text = "Pop3"
		' 
		' textBoxIncomingMailUserName
		' 
		Me.textBoxIncomingMailUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailUserName.Location = New System.Drawing.Point(80, 64)
		Me.textBoxIncomingMailUserName.Name = "textBoxIncomingMailUserName"
		Me.textBoxIncomingMailUserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailUserName.TabIndex = 3
		' 
		' textBoxIncomingMailServer
		' 
		Me.textBoxIncomingMailServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailServer.Location = New System.Drawing.Point(80, 16)
		Me.textBoxIncomingMailServer.Name = "textBoxIncomingMailServer"
		Me.textBoxIncomingMailServer.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailServer.TabIndex = 0
		' 
		' label12
		' 
		Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label12.Location = New System.Drawing.Point(8, 16)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(64, 20)
		Me.label12.TabIndex = 1
		Me.label12.Text = "Mail Server"
		Me.label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' checkBoxTLSOverPop3Imap
		' 
		Me.checkBoxTLSOverPop3Imap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.checkBoxTLSOverPop3Imap.Location = New System.Drawing.Point(128, 40)
		Me.checkBoxTLSOverPop3Imap.Name = "checkBoxTLSOverPop3Imap"
		Me.checkBoxTLSOverPop3Imap.Size = New System.Drawing.Size(140, 20)
		Me.checkBoxTLSOverPop3Imap.TabIndex = 2
		Me.checkBoxTLSOverPop3Imap.Text = "TLS Over Regular Port"
		' 
		' buttonGetLastEmail
		' 
		Me.buttonGetLastEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.buttonGetLastEmail.Location = New System.Drawing.Point(168, 110)
		Me.buttonGetLastEmail.Name = "buttonGetLastEmail"
		Me.buttonGetLastEmail.Size = New System.Drawing.Size(96, 23)
		Me.buttonGetLastEmail.TabIndex = 5
		Me.buttonGetLastEmail.Text = "Get Last E-mail"
		' 
		' label13
		' 
		Me.label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label13.Location = New System.Drawing.Point(8, 208)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(64, 20)
		Me.label13.TabIndex = 1
		Me.label13.Text = "Body:"
		Me.label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailBody
		' 
		Me.textBoxIncomingMailBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailBody.Location = New System.Drawing.Point(80, 208)
		Me.textBoxIncomingMailBody.Multiline = True
		Me.textBoxIncomingMailBody.Name = "textBoxIncomingMailBody"
		Me.textBoxIncomingMailBody.ReadOnly = True
		Me.textBoxIncomingMailBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxIncomingMailBody.Size = New System.Drawing.Size(184, 56)
		Me.textBoxIncomingMailBody.TabIndex = 9
		Me.textBoxIncomingMailBody.TabStop = False
		' 
		' label14
		' 
		Me.label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label14.Location = New System.Drawing.Point(8, 40)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(64, 20)
		Me.label14.TabIndex = 1
		Me.label14.Text = "Mail Port"
		Me.label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailPort
		' 
		Me.textBoxIncomingMailPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailPort.Location = New System.Drawing.Point(80, 40)
		Me.textBoxIncomingMailPort.MaxLength = 4
		Me.textBoxIncomingMailPort.Name = "textBoxIncomingMailPort"
		Me.textBoxIncomingMailPort.Size = New System.Drawing.Size(40, 20)
		Me.textBoxIncomingMailPort.TabIndex = 1
		Me.textBoxIncomingMailPort.Text = "995"
		' 
		' textBoxIncomingMailSubject
		' 
		Me.textBoxIncomingMailSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailSubject.Location = New System.Drawing.Point(80, 184)
		Me.textBoxIncomingMailSubject.Name = "textBoxIncomingMailSubject"
		Me.textBoxIncomingMailSubject.ReadOnly = True
		Me.textBoxIncomingMailSubject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailSubject.TabIndex = 8
		Me.textBoxIncomingMailSubject.TabStop = False
		' 
		' label15
		' 
		Me.label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label15.Location = New System.Drawing.Point(8, 184)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(64, 20)
		Me.label15.TabIndex = 1
		Me.label15.Text = "Subject:"
		Me.label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailTo
		' 
		Me.textBoxIncomingMailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailTo.Location = New System.Drawing.Point(80, 160)
		Me.textBoxIncomingMailTo.Name = "textBoxIncomingMailTo"
		Me.textBoxIncomingMailTo.ReadOnly = True
		Me.textBoxIncomingMailTo.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailTo.TabIndex = 7
		Me.textBoxIncomingMailTo.TabStop = False
		' 
		' label16
		' 
		Me.label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label16.Location = New System.Drawing.Point(8, 160)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(64, 20)
		Me.label16.TabIndex = 1
		Me.label16.Text = "To:"
		Me.label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailFrom
		' 
		Me.textBoxIncomingMailFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailFrom.Location = New System.Drawing.Point(80, 136)
		Me.textBoxIncomingMailFrom.Name = "textBoxIncomingMailFrom"
		Me.textBoxIncomingMailFrom.ReadOnly = True
		Me.textBoxIncomingMailFrom.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailFrom.TabIndex = 6
		Me.textBoxIncomingMailFrom.TabStop = False
		' 
		' label17
		' 
		Me.label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label17.Location = New System.Drawing.Point(8, 136)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(64, 20)
		Me.label17.TabIndex = 1
		Me.label17.Text = "From:"
		Me.label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' label18
		' 
		Me.label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label18.Location = New System.Drawing.Point(8, 88)
		Me.label18.Name = "label18"
		Me.label18.Size = New System.Drawing.Size(64, 20)
		Me.label18.TabIndex = 1
		Me.label18.Text = "Password"
		Me.label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailPassword
		' 
		Me.textBoxIncomingMailPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.textBoxIncomingMailPassword.Location = New System.Drawing.Point(80, 88)
		Me.textBoxIncomingMailPassword.Name = "textBoxIncomingMailPassword"
		Me.textBoxIncomingMailPassword.PasswordChar = "*"c
		Me.textBoxIncomingMailPassword.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailPassword.TabIndex = 4
		' 
		' label19
		' 
		Me.label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(204))
		Me.label19.Location = New System.Drawing.Point(8, 64)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(64, 20)
		Me.label19.TabIndex = 1
		Me.label19.Text = "User Name"
		Me.label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' openFileDialogCert
		' 
		Me.openFileDialogCert.Filter = "PFX Certificates (*.pfx)|*.pfx|All files (*.*)|*.*"
		Me.openFileDialogCert.Title = "Open Client Certificate"
		' 
		' checkBoxUsePowerup
		' 
		Me.checkBoxUsePowerup.Location = New System.Drawing.Point(8, 72)
		Me.checkBoxUsePowerup.Name = "checkBoxUsePowerup"
		Me.checkBoxUsePowerup.Size = New System.Drawing.Size(552, 24)
		Me.checkBoxUsePowerup.TabIndex = 2
		Me.checkBoxUsePowerup.Text = "Display Server Certificate Details (your license key must include Security Powe" & "rup license)"
		' 
		' FormMain
		' 
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(568, 405)
		Me.Controls.Add(Me.checkBoxUsePowerup)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.textBoxLicenseKey)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.groupBox2)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormMain"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "MailBee.NET SSL Demo VB.NET"
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		Me.groupBox2.ResumeLayout(False)
		Me.groupBox2.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	#End Region

End Class
