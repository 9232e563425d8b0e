Partial Public Class FormMain
	Inherits System.Windows.Forms.Form

	Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Private WithEvents checkBoxSign As System.Windows.Forms.CheckBox
	Private WithEvents buttonSend As System.Windows.Forms.Button
	Private WithEvents label4 As System.Windows.Forms.Label
	Private WithEvents textBoxSMTPServer As System.Windows.Forms.TextBox
	Private WithEvents textBoxSMTPUserName As System.Windows.Forms.TextBox
	Private WithEvents label5 As System.Windows.Forms.Label
	Private WithEvents textBoxSMTPPassword As System.Windows.Forms.TextBox
	Private WithEvents label6 As System.Windows.Forms.Label
	Private WithEvents label7 As System.Windows.Forms.Label
	Private WithEvents textBoxSMTPFrom As System.Windows.Forms.TextBox
	Private WithEvents label8 As System.Windows.Forms.Label
	Private WithEvents textBoxSMTPTo As System.Windows.Forms.TextBox
	Private WithEvents label9 As System.Windows.Forms.Label
	Private WithEvents textBoxSMTPSubject As System.Windows.Forms.TextBox
	Private WithEvents checkBoxUseSMTPAuth As System.Windows.Forms.CheckBox
	Private WithEvents textBoxSMTPBody As System.Windows.Forms.TextBox
	Private WithEvents label11 As System.Windows.Forms.Label
	Private WithEvents checkBoxEncrypt As System.Windows.Forms.CheckBox
	Private WithEvents label2 As System.Windows.Forms.Label
	Private WithEvents textBoxLicenseKey As System.Windows.Forms.TextBox
	Private WithEvents label1 As System.Windows.Forms.Label
	Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
	Private WithEvents label3 As System.Windows.Forms.Label
	Private WithEvents label12 As System.Windows.Forms.Label
	Private WithEvents buttonGetLastEmail As System.Windows.Forms.Button
	Private WithEvents label13 As System.Windows.Forms.Label
	Private WithEvents label15 As System.Windows.Forms.Label
	Private WithEvents label16 As System.Windows.Forms.Label
	Private WithEvents label17 As System.Windows.Forms.Label
	Private WithEvents label18 As System.Windows.Forms.Label
	Private WithEvents label19 As System.Windows.Forms.Label
	Private WithEvents labelEncrypted As System.Windows.Forms.Label
	Private WithEvents labelSignature As System.Windows.Forms.Label
	Private WithEvents label20 As System.Windows.Forms.Label
	Private WithEvents buttonDecryptUsing As System.Windows.Forms.Button
	Private WithEvents radioButtonImap As System.Windows.Forms.RadioButton
	Private WithEvents radioButtonPop3 As System.Windows.Forms.RadioButton
	Private WithEvents textBoxIncomingMailUserName As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailServer As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailBody As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailSubject As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailTo As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailFrom As System.Windows.Forms.TextBox
	Private WithEvents textBoxIncomingMailPassword As System.Windows.Forms.TextBox
	Private WithEvents checkBoxManualCertSelect As System.Windows.Forms.CheckBox

	' Required designer variable.
	Private components As System.ComponentModel.Container = Nothing

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.checkBoxManualCertSelect = New System.Windows.Forms.CheckBox()
		Me.checkBoxSign = New System.Windows.Forms.CheckBox()
		Me.buttonSend = New System.Windows.Forms.Button()
		Me.label4 = New System.Windows.Forms.Label()
		Me.textBoxSMTPServer = New System.Windows.Forms.TextBox()
		Me.textBoxSMTPUserName = New System.Windows.Forms.TextBox()
		Me.label5 = New System.Windows.Forms.Label()
		Me.textBoxSMTPPassword = New System.Windows.Forms.TextBox()
		Me.label6 = New System.Windows.Forms.Label()
		Me.label7 = New System.Windows.Forms.Label()
		Me.textBoxSMTPFrom = New System.Windows.Forms.TextBox()
		Me.label8 = New System.Windows.Forms.Label()
		Me.textBoxSMTPTo = New System.Windows.Forms.TextBox()
		Me.label9 = New System.Windows.Forms.Label()
		Me.textBoxSMTPSubject = New System.Windows.Forms.TextBox()
		Me.checkBoxUseSMTPAuth = New System.Windows.Forms.CheckBox()
		Me.textBoxSMTPBody = New System.Windows.Forms.TextBox()
		Me.label11 = New System.Windows.Forms.Label()
		Me.checkBoxEncrypt = New System.Windows.Forms.CheckBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.textBoxLicenseKey = New System.Windows.Forms.TextBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.radioButtonImap = New System.Windows.Forms.RadioButton()
		Me.radioButtonPop3 = New System.Windows.Forms.RadioButton()
		Me.buttonDecryptUsing = New System.Windows.Forms.Button()
		Me.label3 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailUserName = New System.Windows.Forms.TextBox()
		Me.textBoxIncomingMailServer = New System.Windows.Forms.TextBox()
		Me.label12 = New System.Windows.Forms.Label()
		Me.buttonGetLastEmail = New System.Windows.Forms.Button()
		Me.label13 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailBody = New System.Windows.Forms.TextBox()
		Me.textBoxIncomingMailSubject = New System.Windows.Forms.TextBox()
		Me.label15 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailTo = New System.Windows.Forms.TextBox()
		Me.label16 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailFrom = New System.Windows.Forms.TextBox()
		Me.label17 = New System.Windows.Forms.Label()
		Me.label18 = New System.Windows.Forms.Label()
		Me.textBoxIncomingMailPassword = New System.Windows.Forms.TextBox()
		Me.label19 = New System.Windows.Forms.Label()
		Me.labelEncrypted = New System.Windows.Forms.Label()
		Me.labelSignature = New System.Windows.Forms.Label()
		Me.label20 = New System.Windows.Forms.Label()
		Me.groupBox1.SuspendLayout()
		Me.groupBox2.SuspendLayout()
		Me.SuspendLayout()
		' 
		' groupBox1
		' 
		Me.groupBox1.Controls.Add(Me.checkBoxManualCertSelect)
		Me.groupBox1.Controls.Add(Me.checkBoxSign)
		Me.groupBox1.Controls.Add(Me.buttonSend)
		Me.groupBox1.Controls.Add(Me.label4)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPServer)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPUserName)
		Me.groupBox1.Controls.Add(Me.label5)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPPassword)
		Me.groupBox1.Controls.Add(Me.label6)
		Me.groupBox1.Controls.Add(Me.label7)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPFrom)
		Me.groupBox1.Controls.Add(Me.label8)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPTo)
		Me.groupBox1.Controls.Add(Me.label9)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPSubject)
		Me.groupBox1.Controls.Add(Me.checkBoxUseSMTPAuth)
		Me.groupBox1.Controls.Add(Me.textBoxSMTPBody)
		Me.groupBox1.Controls.Add(Me.label11)
		Me.groupBox1.Controls.Add(Me.checkBoxEncrypt)
		Me.groupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.groupBox1.Location = New System.Drawing.Point(8, 72)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(272, 320)
		Me.groupBox1.TabIndex = 1
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "SMTP With S/MIME"
		' 
		' checkBoxManualCertSelect
		' 
		Me.checkBoxManualCertSelect.Location = New System.Drawing.Point(8, 288)
		Me.checkBoxManualCertSelect.Name = "checkBoxManualCertSelect"
		Me.checkBoxManualCertSelect.Size = New System.Drawing.Size(168, 24)
		Me.checkBoxManualCertSelect.TabIndex = 11
		Me.checkBoxManualCertSelect.Text = "Select certificates manually"
		' 
		' checkBoxSign
		' 
		Me.checkBoxSign.Location = New System.Drawing.Point(8, 264)
		Me.checkBoxSign.Name = "checkBoxSign"
		Me.checkBoxSign.Size = New System.Drawing.Size(48, 24)
		Me.checkBoxSign.TabIndex = 8
		Me.checkBoxSign.Text = "Sign"
		' 
		' buttonSend
		' 
		Me.buttonSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.buttonSend.Location = New System.Drawing.Point(189, 288)
		Me.buttonSend.Name = "buttonSend"
		Me.buttonSend.Size = New System.Drawing.Size(75, 23)
		Me.buttonSend.TabIndex = 10
		Me.buttonSend.Text = "Send"
		' 
		' label4
		' 
		Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label4.Location = New System.Drawing.Point(8, 16)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(72, 20)
		Me.label4.TabIndex = 1
		Me.label4.Text = "SMTP Server"
		Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSMTPServer
		' 
		Me.textBoxSMTPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPServer.Location = New System.Drawing.Point(80, 16)
		Me.textBoxSMTPServer.Name = "textBoxSMTPServer"
		Me.textBoxSMTPServer.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPServer.TabIndex = 0
		' 
		' textBoxSMTPUserName
		' 
		Me.textBoxSMTPUserName.Enabled = False
		Me.textBoxSMTPUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPUserName.Location = New System.Drawing.Point(80, 72)
		Me.textBoxSMTPUserName.Name = "textBoxSMTPUserName"
		Me.textBoxSMTPUserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPUserName.TabIndex = 2
		' 
		' label5
		' 
		Me.label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label5.Location = New System.Drawing.Point(8, 72)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(72, 20)
		Me.label5.TabIndex = 1
		Me.label5.Text = "User Name"
		Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSMTPPassword
		' 
		Me.textBoxSMTPPassword.Enabled = False
		Me.textBoxSMTPPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPPassword.Location = New System.Drawing.Point(80, 96)
		Me.textBoxSMTPPassword.Name = "textBoxSMTPPassword"
		Me.textBoxSMTPPassword.PasswordChar = "*"c
		Me.textBoxSMTPPassword.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPPassword.TabIndex = 3
		' 
		' label6
		' 
		Me.label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label6.Location = New System.Drawing.Point(8, 96)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(72, 20)
		Me.label6.TabIndex = 1
		Me.label6.Text = "Password"
		Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' label7
		' 
		Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label7.Location = New System.Drawing.Point(8, 128)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(72, 20)
		Me.label7.TabIndex = 1
		Me.label7.Text = "From:"
		Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSMTPFrom
		' 
		Me.textBoxSMTPFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPFrom.Location = New System.Drawing.Point(80, 128)
		Me.textBoxSMTPFrom.Name = "textBoxSMTPFrom"
		Me.textBoxSMTPFrom.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPFrom.TabIndex = 4
		' 
		' label8
		' 
		Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label8.Location = New System.Drawing.Point(8, 160)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(72, 20)
		Me.label8.TabIndex = 1
		Me.label8.Text = "To:"
		Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSMTPTo
		' 
		Me.textBoxSMTPTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPTo.Location = New System.Drawing.Point(80, 160)
		Me.textBoxSMTPTo.Name = "textBoxSMTPTo"
		Me.textBoxSMTPTo.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPTo.TabIndex = 5
		' 
		' label9
		' 
		Me.label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label9.Location = New System.Drawing.Point(8, 192)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(72, 20)
		Me.label9.TabIndex = 1
		Me.label9.Text = "Subject:"
		Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxSMTPSubject
		' 
		Me.textBoxSMTPSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPSubject.Location = New System.Drawing.Point(80, 192)
		Me.textBoxSMTPSubject.Name = "textBoxSMTPSubject"
		Me.textBoxSMTPSubject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPSubject.TabIndex = 6
		' 
		' checkBoxUseSMTPAuth
		' 
		Me.checkBoxUseSMTPAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.checkBoxUseSMTPAuth.Location = New System.Drawing.Point(8, 48)
		Me.checkBoxUseSMTPAuth.Name = "checkBoxUseSMTPAuth"
		Me.checkBoxUseSMTPAuth.Size = New System.Drawing.Size(256, 20)
		Me.checkBoxUseSMTPAuth.TabIndex = 1
		Me.checkBoxUseSMTPAuth.Text = "Authenticate on SMTP Server"
		' 
		' textBoxSMTPBody
		' 
		Me.textBoxSMTPBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPBody.Location = New System.Drawing.Point(80, 224)
		Me.textBoxSMTPBody.Multiline = True
		Me.textBoxSMTPBody.Name = "textBoxSMTPBody"
		Me.textBoxSMTPBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxSMTPBody.Size = New System.Drawing.Size(184, 32)
		Me.textBoxSMTPBody.TabIndex = 7
		' 
		' label11
		' 
		Me.label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label11.Location = New System.Drawing.Point(8, 232)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(72, 20)
		Me.label11.TabIndex = 1
		Me.label11.Text = "Body:"
		Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' checkBoxEncrypt
		' 
		Me.checkBoxEncrypt.Location = New System.Drawing.Point(80, 264)
		Me.checkBoxEncrypt.Name = "checkBoxEncrypt"
		Me.checkBoxEncrypt.Size = New System.Drawing.Size(80, 24)
		Me.checkBoxEncrypt.TabIndex = 9
		Me.checkBoxEncrypt.Text = "Encrypt"
		' 
		' label2
		' 
		Me.label2.Location = New System.Drawing.Point(8, 38)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(112, 20)
		Me.label2.TabIndex = 15
		Me.label2.Text = "MailBee License Key"
		Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxLicenseKey
		' 
		Me.textBoxLicenseKey.Location = New System.Drawing.Point(120, 38)
		Me.textBoxLicenseKey.Name = "textBoxLicenseKey"
		Me.textBoxLicenseKey.Size = New System.Drawing.Size(440, 20)
		Me.textBoxLicenseKey.TabIndex = 0
		' 
		' label1
		' 
		Me.label1.Location = New System.Drawing.Point(16, 6)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(544, 24)
		Me.label1.TabIndex = 14
		Me.label1.Text = "This demo can be used to send and receive e-mails encrypted or signed with S/MIME."
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		' 
		' groupBox2
		' 
		Me.groupBox2.Controls.Add(Me.radioButtonImap)
		Me.groupBox2.Controls.Add(Me.radioButtonPop3)
		Me.groupBox2.Controls.Add(Me.buttonDecryptUsing)
		Me.groupBox2.Controls.Add(Me.label3)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailUserName)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailServer)
		Me.groupBox2.Controls.Add(Me.label12)
		Me.groupBox2.Controls.Add(Me.buttonGetLastEmail)
		Me.groupBox2.Controls.Add(Me.label13)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailBody)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailSubject)
		Me.groupBox2.Controls.Add(Me.label15)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailTo)
		Me.groupBox2.Controls.Add(Me.label16)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailFrom)
		Me.groupBox2.Controls.Add(Me.label17)
		Me.groupBox2.Controls.Add(Me.label18)
		Me.groupBox2.Controls.Add(Me.textBoxIncomingMailPassword)
		Me.groupBox2.Controls.Add(Me.label19)
		Me.groupBox2.Controls.Add(Me.labelEncrypted)
		Me.groupBox2.Controls.Add(Me.labelSignature)
		Me.groupBox2.Controls.Add(Me.label20)
		Me.groupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.groupBox2.Location = New System.Drawing.Point(288, 72)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(272, 320)
		Me.groupBox2.TabIndex = 2
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "POP3/IMAP With S/MIME"
		' 
		' radioButtonImap
		' 
		Me.radioButtonImap.Location = New System.Drawing.Point(216, 264)
		Me.radioButtonImap.Name = "radioButtonImap"
		Me.radioButtonImap.Size = New System.Drawing.Size(48, 16)
		Me.radioButtonImap.TabIndex = 10
		Me.radioButtonImap.Text = "Imap"
		' 
		' radioButtonPop3
		' 
		Me.radioButtonPop3.Checked = True
		Me.radioButtonPop3.Location = New System.Drawing.Point(152, 264)
		Me.radioButtonPop3.Name = "radioButtonPop3"
		Me.radioButtonPop3.Size = New System.Drawing.Size(56, 16)
		Me.radioButtonPop3.TabIndex = 9
		Me.radioButtonPop3.TabStop = True
		Me.radioButtonPop3.Text = "Pop3"
		' 
		' buttonDecryptUsing
		' 
		Me.buttonDecryptUsing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.buttonDecryptUsing.Location = New System.Drawing.Point(8, 96)
		Me.buttonDecryptUsing.Name = "buttonDecryptUsing"
		Me.buttonDecryptUsing.Size = New System.Drawing.Size(112, 23)
		Me.buttonDecryptUsing.TabIndex = 3
		Me.buttonDecryptUsing.Text = "Decrypt using..."
		' 
		' label3
		' 
		Me.label3.Location = New System.Drawing.Point(8, 264)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(64, 24)
		Me.label3.TabIndex = 10
		Me.label3.Text = "Encrypted:"
		Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailUserName
		' 
		Me.textBoxIncomingMailUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailUserName.Location = New System.Drawing.Point(80, 48)
		Me.textBoxIncomingMailUserName.Name = "textBoxIncomingMailUserName"
		Me.textBoxIncomingMailUserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailUserName.TabIndex = 1
		' 
		' textBoxIncomingMailServer
		' 
		Me.textBoxIncomingMailServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailServer.Location = New System.Drawing.Point(80, 16)
		Me.textBoxIncomingMailServer.Name = "textBoxIncomingMailServer"
		Me.textBoxIncomingMailServer.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailServer.TabIndex = 0
		' 
		' label12
		' 
		Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label12.Location = New System.Drawing.Point(8, 16)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(72, 20)
		Me.label12.TabIndex = 1
		Me.label12.Text = "Mail Server"
		Me.label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' buttonGetLastEmail
		' 
		Me.buttonGetLastEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.buttonGetLastEmail.Location = New System.Drawing.Point(168, 96)
		Me.buttonGetLastEmail.Name = "buttonGetLastEmail"
		Me.buttonGetLastEmail.Size = New System.Drawing.Size(96, 23)
		Me.buttonGetLastEmail.TabIndex = 4
		Me.buttonGetLastEmail.Text = "Get Last E-mail"
		' 
		' label13
		' 
		Me.label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label13.Location = New System.Drawing.Point(8, 232)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(72, 20)
		Me.label13.TabIndex = 1
		Me.label13.Text = "Body:"
		Me.label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailBody
		' 
		Me.textBoxIncomingMailBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailBody.Location = New System.Drawing.Point(80, 224)
		Me.textBoxIncomingMailBody.Multiline = True
		Me.textBoxIncomingMailBody.Name = "textBoxIncomingMailBody"
		Me.textBoxIncomingMailBody.ReadOnly = True
		Me.textBoxIncomingMailBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxIncomingMailBody.Size = New System.Drawing.Size(184, 32)
		Me.textBoxIncomingMailBody.TabIndex = 8
		Me.textBoxIncomingMailBody.TabStop = False
		' 
		' textBoxIncomingMailSubject
		' 
		Me.textBoxIncomingMailSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailSubject.Location = New System.Drawing.Point(80, 192)
		Me.textBoxIncomingMailSubject.Name = "textBoxIncomingMailSubject"
		Me.textBoxIncomingMailSubject.ReadOnly = True
		Me.textBoxIncomingMailSubject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailSubject.TabIndex = 7
		Me.textBoxIncomingMailSubject.TabStop = False
		' 
		' label15
		' 
		Me.label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label15.Location = New System.Drawing.Point(8, 192)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(72, 20)
		Me.label15.TabIndex = 1
		Me.label15.Text = "Subject:"
		Me.label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailTo
		' 
		Me.textBoxIncomingMailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailTo.Location = New System.Drawing.Point(80, 160)
		Me.textBoxIncomingMailTo.Name = "textBoxIncomingMailTo"
		Me.textBoxIncomingMailTo.ReadOnly = True
		Me.textBoxIncomingMailTo.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailTo.TabIndex = 6
		Me.textBoxIncomingMailTo.TabStop = False
		' 
		' label16
		' 
		Me.label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label16.Location = New System.Drawing.Point(8, 160)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(72, 20)
		Me.label16.TabIndex = 1
		Me.label16.Text = "To:"
		Me.label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailFrom
		' 
		Me.textBoxIncomingMailFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailFrom.Location = New System.Drawing.Point(80, 128)
		Me.textBoxIncomingMailFrom.Name = "textBoxIncomingMailFrom"
		Me.textBoxIncomingMailFrom.ReadOnly = True
		Me.textBoxIncomingMailFrom.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailFrom.TabIndex = 5
		Me.textBoxIncomingMailFrom.TabStop = False
		' 
		' label17
		' 
		Me.label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label17.Location = New System.Drawing.Point(8, 128)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(72, 20)
		Me.label17.TabIndex = 1
		Me.label17.Text = "From:"
		Me.label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' label18
		' 
		Me.label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label18.Location = New System.Drawing.Point(8, 72)
		Me.label18.Name = "label18"
		Me.label18.Size = New System.Drawing.Size(72, 20)
		Me.label18.TabIndex = 1
		Me.label18.Text = "Password"
		Me.label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxIncomingMailPassword
		' 
		Me.textBoxIncomingMailPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxIncomingMailPassword.Location = New System.Drawing.Point(80, 72)
		Me.textBoxIncomingMailPassword.Name = "textBoxIncomingMailPassword"
		Me.textBoxIncomingMailPassword.PasswordChar = "*"c
		Me.textBoxIncomingMailPassword.Size = New System.Drawing.Size(184, 20)
		Me.textBoxIncomingMailPassword.TabIndex = 2
		' 
		' label19
		' 
		Me.label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label19.Location = New System.Drawing.Point(8, 48)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(72, 20)
		Me.label19.TabIndex = 1
		Me.label19.Text = "User Name"
		Me.label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' labelEncrypted
		' 
		Me.labelEncrypted.Location = New System.Drawing.Point(72, 264)
		Me.labelEncrypted.Name = "labelEncrypted"
		Me.labelEncrypted.Size = New System.Drawing.Size(48, 24)
		Me.labelEncrypted.TabIndex = 10
		Me.labelEncrypted.Text = "No"
		Me.labelEncrypted.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' labelSignature
		' 
		Me.labelSignature.Location = New System.Drawing.Point(72, 288)
		Me.labelSignature.Name = "labelSignature"
		Me.labelSignature.Size = New System.Drawing.Size(192, 24)
		Me.labelSignature.TabIndex = 10
		Me.labelSignature.Text = "None"
		Me.labelSignature.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' label20
		' 
		Me.label20.Location = New System.Drawing.Point(8, 288)
		Me.label20.Name = "label20"
		Me.label20.Size = New System.Drawing.Size(64, 24)
		Me.label20.TabIndex = 10
		Me.label20.Text = "Signature:"
		Me.label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' FormMain
		' 
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(568, 399)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.textBoxLicenseKey)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.groupBox2)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormMain"
		Me.Text = "S/MIME Demo"
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		Me.groupBox2.ResumeLayout(False)
		Me.groupBox2.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
End Class
