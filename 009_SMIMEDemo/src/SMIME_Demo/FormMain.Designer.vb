Namespace SMIME_Demo

Partial Class FormMain
	Inherits System.Windows.Forms.Form

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents buttonSend As System.Windows.Forms.Button
	Friend WithEvents label4 As System.Windows.Forms.Label
	Friend WithEvents textBoxSMTPServer As System.Windows.Forms.TextBox
	Friend WithEvents textBoxSMTPUserName As System.Windows.Forms.TextBox
	Friend WithEvents label5 As System.Windows.Forms.Label
	Friend WithEvents textBoxSMTPPassword As System.Windows.Forms.TextBox
	Friend WithEvents label6 As System.Windows.Forms.Label
	Friend WithEvents label7 As System.Windows.Forms.Label
	Friend WithEvents textBoxSMTPFrom As System.Windows.Forms.TextBox
	Friend WithEvents label8 As System.Windows.Forms.Label
	Friend WithEvents textBoxSMTPTo As System.Windows.Forms.TextBox
	Friend WithEvents label9 As System.Windows.Forms.Label
	Friend WithEvents textBoxSMTPSubject As System.Windows.Forms.TextBox
	Friend WithEvents checkBoxUseSMTPAuth As System.Windows.Forms.CheckBox
	Friend WithEvents textBoxSMTPBody As System.Windows.Forms.TextBox
	Friend WithEvents label11 As System.Windows.Forms.Label
	Friend WithEvents label2 As System.Windows.Forms.Label
	Friend WithEvents textBoxLicenseKey As System.Windows.Forms.TextBox
	Friend WithEvents label1 As System.Windows.Forms.Label
	Friend WithEvents groupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents textBoxPOP3UserName As System.Windows.Forms.TextBox
	Friend WithEvents textBoxPOP3Server As System.Windows.Forms.TextBox
	Friend WithEvents label12 As System.Windows.Forms.Label
	Friend WithEvents buttonGetLastEmail As System.Windows.Forms.Button
	Friend WithEvents label13 As System.Windows.Forms.Label
	Friend WithEvents textBoxPOP3Body As System.Windows.Forms.TextBox
	Friend WithEvents textBoxPOP3Subject As System.Windows.Forms.TextBox
	Friend WithEvents label15 As System.Windows.Forms.Label
	Friend WithEvents textBoxPOP3To As System.Windows.Forms.TextBox
	Friend WithEvents label16 As System.Windows.Forms.Label
	Friend WithEvents textBoxPOP3From As System.Windows.Forms.TextBox
	Friend WithEvents label17 As System.Windows.Forms.Label
	Friend WithEvents label18 As System.Windows.Forms.Label
	Friend WithEvents textBoxPOP3Password As System.Windows.Forms.TextBox
	Friend WithEvents label19 As System.Windows.Forms.Label
	Friend WithEvents checkBoxSign As System.Windows.Forms.CheckBox
	Friend WithEvents checkBoxEncrypt As System.Windows.Forms.CheckBox
	Friend WithEvents label3 As System.Windows.Forms.Label
	Friend WithEvents labelEncrypted As System.Windows.Forms.Label
	Friend WithEvents labelSignature As System.Windows.Forms.Label
	Friend WithEvents label20 As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.groupBox1 = New System.Windows.Forms.GroupBox
		Me.checkBoxSign = New System.Windows.Forms.CheckBox
		Me.buttonSend = New System.Windows.Forms.Button
		Me.label4 = New System.Windows.Forms.Label
		Me.textBoxSMTPServer = New System.Windows.Forms.TextBox
		Me.textBoxSMTPUserName = New System.Windows.Forms.TextBox
		Me.label5 = New System.Windows.Forms.Label
		Me.textBoxSMTPPassword = New System.Windows.Forms.TextBox
		Me.label6 = New System.Windows.Forms.Label
		Me.label7 = New System.Windows.Forms.Label
		Me.textBoxSMTPFrom = New System.Windows.Forms.TextBox
		Me.label8 = New System.Windows.Forms.Label
		Me.textBoxSMTPTo = New System.Windows.Forms.TextBox
		Me.label9 = New System.Windows.Forms.Label
		Me.textBoxSMTPSubject = New System.Windows.Forms.TextBox
		Me.checkBoxUseSMTPAuth = New System.Windows.Forms.CheckBox
		Me.textBoxSMTPBody = New System.Windows.Forms.TextBox
		Me.label11 = New System.Windows.Forms.Label
		Me.checkBoxEncrypt = New System.Windows.Forms.CheckBox
		Me.label2 = New System.Windows.Forms.Label
		Me.textBoxLicenseKey = New System.Windows.Forms.TextBox
		Me.label1 = New System.Windows.Forms.Label
		Me.groupBox2 = New System.Windows.Forms.GroupBox
		Me.labelSignature = New System.Windows.Forms.Label
		Me.label20 = New System.Windows.Forms.Label
		Me.label3 = New System.Windows.Forms.Label
		Me.labelEncrypted = New System.Windows.Forms.Label
		Me.textBoxPOP3UserName = New System.Windows.Forms.TextBox
		Me.textBoxPOP3Server = New System.Windows.Forms.TextBox
		Me.label12 = New System.Windows.Forms.Label
		Me.buttonGetLastEmail = New System.Windows.Forms.Button
		Me.label13 = New System.Windows.Forms.Label
		Me.textBoxPOP3Body = New System.Windows.Forms.TextBox
		Me.textBoxPOP3Subject = New System.Windows.Forms.TextBox
		Me.label15 = New System.Windows.Forms.Label
		Me.textBoxPOP3To = New System.Windows.Forms.TextBox
		Me.label16 = New System.Windows.Forms.Label
		Me.textBoxPOP3From = New System.Windows.Forms.TextBox
		Me.label17 = New System.Windows.Forms.Label
		Me.label18 = New System.Windows.Forms.Label
		Me.textBoxPOP3Password = New System.Windows.Forms.TextBox
		Me.label19 = New System.Windows.Forms.Label
		Me.groupBox1.SuspendLayout()
		Me.groupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'groupBox1
		'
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
		Me.groupBox1.Location = New System.Drawing.Point(8, 94)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(272, 296)
		Me.groupBox1.TabIndex = 17
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "SMTP With S/MIME"
		'
		'checkBoxSign
		'
		Me.checkBoxSign.Location = New System.Drawing.Point(16, 272)
		Me.checkBoxSign.Name = "checkBoxSign"
		Me.checkBoxSign.Size = New System.Drawing.Size(56, 16)
		Me.checkBoxSign.TabIndex = 8
		Me.checkBoxSign.Text = "Sign"
		'
		'buttonSend
		'
		Me.buttonSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.buttonSend.Location = New System.Drawing.Point(189, 268)
		Me.buttonSend.Name = "buttonSend"
		Me.buttonSend.TabIndex = 10
		Me.buttonSend.Text = "Send"
		'
		'label4
		'
		Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label4.Location = New System.Drawing.Point(8, 16)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(72, 20)
		Me.label4.TabIndex = 1
		Me.label4.Text = "SMTP Server"
		Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxSMTPServer
		'
		Me.textBoxSMTPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPServer.Location = New System.Drawing.Point(80, 16)
		Me.textBoxSMTPServer.Name = "textBoxSMTPServer"
		Me.textBoxSMTPServer.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPServer.TabIndex = 0
		Me.textBoxSMTPServer.Text = ""
		'
		'textBoxSMTPUserName
		'
		Me.textBoxSMTPUserName.Enabled = False
		Me.textBoxSMTPUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPUserName.Location = New System.Drawing.Point(80, 88)
		Me.textBoxSMTPUserName.Name = "textBoxSMTPUserName"
		Me.textBoxSMTPUserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPUserName.TabIndex = 2
		Me.textBoxSMTPUserName.Text = ""
		'
		'label5
		'
		Me.label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label5.Location = New System.Drawing.Point(8, 88)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(72, 20)
		Me.label5.TabIndex = 1
		Me.label5.Text = "User Name"
		Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxSMTPPassword
		'
		Me.textBoxSMTPPassword.Enabled = False
		Me.textBoxSMTPPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPPassword.Location = New System.Drawing.Point(80, 112)
		Me.textBoxSMTPPassword.Name = "textBoxSMTPPassword"
		Me.textBoxSMTPPassword.PasswordChar = "*"c
		Me.textBoxSMTPPassword.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPPassword.TabIndex = 3
		Me.textBoxSMTPPassword.Text = ""
		'
		'label6
		'
		Me.label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label6.Location = New System.Drawing.Point(8, 112)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(72, 20)
		Me.label6.TabIndex = 1
		Me.label6.Text = "Password"
		Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'label7
		'
		Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label7.Location = New System.Drawing.Point(8, 136)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(72, 20)
		Me.label7.TabIndex = 1
		Me.label7.Text = "From:"
		Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxSMTPFrom
		'
		Me.textBoxSMTPFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPFrom.Location = New System.Drawing.Point(80, 136)
		Me.textBoxSMTPFrom.Name = "textBoxSMTPFrom"
		Me.textBoxSMTPFrom.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPFrom.TabIndex = 4
		Me.textBoxSMTPFrom.Text = ""
		'
		'label8
		'
		Me.label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label8.Location = New System.Drawing.Point(8, 160)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(72, 20)
		Me.label8.TabIndex = 1
		Me.label8.Text = "To:"
		Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxSMTPTo
		'
		Me.textBoxSMTPTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPTo.Location = New System.Drawing.Point(80, 160)
		Me.textBoxSMTPTo.Name = "textBoxSMTPTo"
		Me.textBoxSMTPTo.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPTo.TabIndex = 5
		Me.textBoxSMTPTo.Text = ""
		'
		'label9
		'
		Me.label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label9.Location = New System.Drawing.Point(8, 184)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(72, 20)
		Me.label9.TabIndex = 1
		Me.label9.Text = "Subject:"
		Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxSMTPSubject
		'
		Me.textBoxSMTPSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPSubject.Location = New System.Drawing.Point(80, 184)
		Me.textBoxSMTPSubject.Name = "textBoxSMTPSubject"
		Me.textBoxSMTPSubject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxSMTPSubject.TabIndex = 6
		Me.textBoxSMTPSubject.Text = ""
		'
		'checkBoxUseSMTPAuth
		'
		Me.checkBoxUseSMTPAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.checkBoxUseSMTPAuth.Location = New System.Drawing.Point(8, 48)
		Me.checkBoxUseSMTPAuth.Name = "checkBoxUseSMTPAuth"
		Me.checkBoxUseSMTPAuth.Size = New System.Drawing.Size(256, 20)
		Me.checkBoxUseSMTPAuth.TabIndex = 1
		Me.checkBoxUseSMTPAuth.Text = "Authenticate on SMTP Server"
		'
		'textBoxSMTPBody
		'
		Me.textBoxSMTPBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxSMTPBody.Location = New System.Drawing.Point(80, 208)
		Me.textBoxSMTPBody.Multiline = True
		Me.textBoxSMTPBody.Name = "textBoxSMTPBody"
		Me.textBoxSMTPBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxSMTPBody.Size = New System.Drawing.Size(184, 56)
		Me.textBoxSMTPBody.TabIndex = 7
		Me.textBoxSMTPBody.Text = ""
		'
		'label11
		'
		Me.label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label11.Location = New System.Drawing.Point(8, 208)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(72, 20)
		Me.label11.TabIndex = 1
		Me.label11.Text = "Body:"
		Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'checkBoxEncrypt
		'
		Me.checkBoxEncrypt.Location = New System.Drawing.Point(88, 272)
		Me.checkBoxEncrypt.Name = "checkBoxEncrypt"
		Me.checkBoxEncrypt.Size = New System.Drawing.Size(72, 16)
		Me.checkBoxEncrypt.TabIndex = 9
		Me.checkBoxEncrypt.Text = "Encrypt"
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(8, 38)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(112, 20)
		Me.label2.TabIndex = 15
		Me.label2.Text = "MailBee License Key"
		Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxLicenseKey
		'
		Me.textBoxLicenseKey.Location = New System.Drawing.Point(120, 38)
		Me.textBoxLicenseKey.Name = "textBoxLicenseKey"
		Me.textBoxLicenseKey.Size = New System.Drawing.Size(440, 20)
		Me.textBoxLicenseKey.TabIndex = 0
		Me.textBoxLicenseKey.Text = ""
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(76, 6)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(416, 24)
		Me.label1.TabIndex = 14
		Me.label1.Text = "This demo can be used to send and receive e-mails using S/MIME."
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'groupBox2
		'
		Me.groupBox2.Controls.Add(Me.labelSignature)
		Me.groupBox2.Controls.Add(Me.label20)
		Me.groupBox2.Controls.Add(Me.label3)
		Me.groupBox2.Controls.Add(Me.labelEncrypted)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3UserName)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3Server)
		Me.groupBox2.Controls.Add(Me.label12)
		Me.groupBox2.Controls.Add(Me.buttonGetLastEmail)
		Me.groupBox2.Controls.Add(Me.label13)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3Body)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3Subject)
		Me.groupBox2.Controls.Add(Me.label15)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3To)
		Me.groupBox2.Controls.Add(Me.label16)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3From)
		Me.groupBox2.Controls.Add(Me.label17)
		Me.groupBox2.Controls.Add(Me.label18)
		Me.groupBox2.Controls.Add(Me.textBoxPOP3Password)
		Me.groupBox2.Controls.Add(Me.label19)
		Me.groupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.groupBox2.Location = New System.Drawing.Point(288, 94)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(272, 296)
		Me.groupBox2.TabIndex = 16
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "POP3 With S/MIME"
		'
		'labelSignature
		'
		Me.labelSignature.Location = New System.Drawing.Point(200, 272)
		Me.labelSignature.Name = "labelSignature"
		Me.labelSignature.Size = New System.Drawing.Size(40, 16)
		Me.labelSignature.TabIndex = 14
		Me.labelSignature.Text = "None"
		'
		'label20
		'
		Me.label20.Location = New System.Drawing.Point(136, 272)
		Me.label20.Name = "label20"
		Me.label20.Size = New System.Drawing.Size(64, 16)
		Me.label20.TabIndex = 13
		Me.label20.Text = "Signature:"
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(16, 272)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(64, 16)
		Me.label3.TabIndex = 12
		Me.label3.Text = "Encrypted:"
		'
		'labelEncrypted
		'
		Me.labelEncrypted.Location = New System.Drawing.Point(88, 272)
		Me.labelEncrypted.Name = "labelEncrypted"
		Me.labelEncrypted.Size = New System.Drawing.Size(24, 16)
		Me.labelEncrypted.TabIndex = 11
		Me.labelEncrypted.Text = "No"
		'
		'textBoxPOP3UserName
		'
		Me.textBoxPOP3UserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3UserName.Location = New System.Drawing.Point(80, 64)
		Me.textBoxPOP3UserName.Name = "textBoxPOP3UserName"
		Me.textBoxPOP3UserName.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3UserName.TabIndex = 1
		Me.textBoxPOP3UserName.Text = ""
		'
		'textBoxPOP3Server
		'
		Me.textBoxPOP3Server.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3Server.Location = New System.Drawing.Point(80, 16)
		Me.textBoxPOP3Server.Name = "textBoxPOP3Server"
		Me.textBoxPOP3Server.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3Server.TabIndex = 0
		Me.textBoxPOP3Server.Text = ""
		'
		'label12
		'
		Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label12.Location = New System.Drawing.Point(8, 16)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(72, 20)
		Me.label12.TabIndex = 1
		Me.label12.Text = "POP3 Server"
		Me.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'buttonGetLastEmail
		'
		Me.buttonGetLastEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.buttonGetLastEmail.Location = New System.Drawing.Point(168, 110)
		Me.buttonGetLastEmail.Name = "buttonGetLastEmail"
		Me.buttonGetLastEmail.Size = New System.Drawing.Size(96, 23)
		Me.buttonGetLastEmail.TabIndex = 3
		Me.buttonGetLastEmail.Text = "Get Last E-mail"
		'
		'label13
		'
		Me.label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label13.Location = New System.Drawing.Point(8, 208)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(72, 20)
		Me.label13.TabIndex = 1
		Me.label13.Text = "Body:"
		Me.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxPOP3Body
		'
		Me.textBoxPOP3Body.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3Body.Location = New System.Drawing.Point(80, 208)
		Me.textBoxPOP3Body.Multiline = True
		Me.textBoxPOP3Body.Name = "textBoxPOP3Body"
		Me.textBoxPOP3Body.ReadOnly = True
		Me.textBoxPOP3Body.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.textBoxPOP3Body.Size = New System.Drawing.Size(184, 56)
		Me.textBoxPOP3Body.TabIndex = 9
		Me.textBoxPOP3Body.TabStop = False
		Me.textBoxPOP3Body.Text = ""
		'
		'textBoxPOP3Subject
		'
		Me.textBoxPOP3Subject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3Subject.Location = New System.Drawing.Point(80, 184)
		Me.textBoxPOP3Subject.Name = "textBoxPOP3Subject"
		Me.textBoxPOP3Subject.ReadOnly = True
		Me.textBoxPOP3Subject.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3Subject.TabIndex = 8
		Me.textBoxPOP3Subject.TabStop = False
		Me.textBoxPOP3Subject.Text = ""
		'
		'label15
		'
		Me.label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label15.Location = New System.Drawing.Point(8, 184)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(72, 20)
		Me.label15.TabIndex = 1
		Me.label15.Text = "Subject:"
		Me.label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxPOP3To
		'
		Me.textBoxPOP3To.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3To.Location = New System.Drawing.Point(80, 160)
		Me.textBoxPOP3To.Name = "textBoxPOP3To"
		Me.textBoxPOP3To.ReadOnly = True
		Me.textBoxPOP3To.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3To.TabIndex = 7
		Me.textBoxPOP3To.TabStop = False
		Me.textBoxPOP3To.Text = ""
		'
		'label16
		'
		Me.label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label16.Location = New System.Drawing.Point(8, 160)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(72, 20)
		Me.label16.TabIndex = 1
		Me.label16.Text = "To:"
		Me.label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxPOP3From
		'
		Me.textBoxPOP3From.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3From.Location = New System.Drawing.Point(80, 136)
		Me.textBoxPOP3From.Name = "textBoxPOP3From"
		Me.textBoxPOP3From.ReadOnly = True
		Me.textBoxPOP3From.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3From.TabIndex = 6
		Me.textBoxPOP3From.TabStop = False
		Me.textBoxPOP3From.Text = ""
		'
		'label17
		'
		Me.label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label17.Location = New System.Drawing.Point(8, 136)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(72, 20)
		Me.label17.TabIndex = 1
		Me.label17.Text = "From:"
		Me.label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'label18
		'
		Me.label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label18.Location = New System.Drawing.Point(8, 88)
		Me.label18.Name = "label18"
		Me.label18.Size = New System.Drawing.Size(72, 20)
		Me.label18.TabIndex = 1
		Me.label18.Text = "Password"
		Me.label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'textBoxPOP3Password
		'
		Me.textBoxPOP3Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.textBoxPOP3Password.Location = New System.Drawing.Point(80, 88)
		Me.textBoxPOP3Password.Name = "textBoxPOP3Password"
		Me.textBoxPOP3Password.PasswordChar = "*"c
		Me.textBoxPOP3Password.Size = New System.Drawing.Size(184, 20)
		Me.textBoxPOP3Password.TabIndex = 2
		Me.textBoxPOP3Password.Text = ""
		'
		'label19
		'
		Me.label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.label19.Location = New System.Drawing.Point(8, 64)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(72, 20)
		Me.label19.TabIndex = 1
		Me.label19.Text = "User Name"
		Me.label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'FormMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(568, 397)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.textBoxLicenseKey)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.groupBox2)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "FormMain"
		Me.Text = "S/MIME Demo"
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
