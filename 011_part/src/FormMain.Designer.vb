Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ' Code for Windows Forms Designer
    Friend WithEvents textBoxKey As System.Windows.Forms.TextBox
    Friend WithEvents textBoxFrom As System.Windows.Forms.TextBox
    Friend WithEvents textBoxTo As System.Windows.Forms.TextBox
    Friend WithEvents textBoxCc As System.Windows.Forms.TextBox
    Friend WithEvents textBoxBcc As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSubject As System.Windows.Forms.TextBox
    Friend WithEvents checkBoxHtml As System.Windows.Forms.CheckBox
    Friend WithEvents buttonLoadBody As System.Windows.Forms.Button
    Friend WithEvents textBoxBody As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpServer As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpUserName As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents comboBoxAuthMethod As System.Windows.Forms.ComboBox
    Friend WithEvents buttonSendMail As System.Windows.Forms.Button
    Friend WithEvents buttonAddAttach As System.Windows.Forms.Button
    Friend WithEvents buttonClearAttachmentsList As System.Windows.Forms.Button
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents labelStatus As System.Windows.Forms.Label
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents listBoxAttachs As System.Windows.Forms.ListBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textBoxKey = New System.Windows.Forms.TextBox
        Me.textBoxFrom = New System.Windows.Forms.TextBox
        Me.textBoxTo = New System.Windows.Forms.TextBox
        Me.textBoxCc = New System.Windows.Forms.TextBox
        Me.textBoxBcc = New System.Windows.Forms.TextBox
        Me.textBoxSubject = New System.Windows.Forms.TextBox
        Me.checkBoxHtml = New System.Windows.Forms.CheckBox
        Me.buttonLoadBody = New System.Windows.Forms.Button
        Me.textBoxBody = New System.Windows.Forms.TextBox
        Me.textBoxSmtpServer = New System.Windows.Forms.TextBox
        Me.textBoxSmtpUserName = New System.Windows.Forms.TextBox
        Me.textBoxSmtpPassword = New System.Windows.Forms.TextBox
        Me.comboBoxAuthMethod = New System.Windows.Forms.ComboBox
        Me.buttonSendMail = New System.Windows.Forms.Button
        Me.buttonAddAttach = New System.Windows.Forms.Button
        Me.buttonClearAttachmentsList = New System.Windows.Forms.Button
        Me.label8 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label9 = New System.Windows.Forms.Label
        Me.label10 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.label5 = New System.Windows.Forms.Label
        Me.label6 = New System.Windows.Forms.Label
        Me.label7 = New System.Windows.Forms.Label
        Me.label11 = New System.Windows.Forms.Label
        Me.labelStatus = New System.Windows.Forms.Label
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.listBoxAttachs = New System.Windows.Forms.ListBox
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'textBoxKey
        '
        Me.textBoxKey.Location = New System.Drawing.Point(133, 7)
        Me.textBoxKey.Name = "textBoxKey"
        Me.textBoxKey.Size = New System.Drawing.Size(432, 20)
        Me.textBoxKey.TabIndex = 0
        Me.textBoxKey.Text = ""
        '
        'textBoxFrom
        '
        Me.textBoxFrom.Location = New System.Drawing.Point(133, 31)
        Me.textBoxFrom.Name = "textBoxFrom"
        Me.textBoxFrom.Size = New System.Drawing.Size(184, 20)
        Me.textBoxFrom.TabIndex = 1
        Me.textBoxFrom.Text = ""
        '
        'textBoxTo
        '
        Me.textBoxTo.Location = New System.Drawing.Point(133, 55)
        Me.textBoxTo.Name = "textBoxTo"
        Me.textBoxTo.Size = New System.Drawing.Size(184, 20)
        Me.textBoxTo.TabIndex = 2
        Me.textBoxTo.Text = ""
        '
        'textBoxCc
        '
        Me.textBoxCc.Location = New System.Drawing.Point(133, 79)
        Me.textBoxCc.Name = "textBoxCc"
        Me.textBoxCc.Size = New System.Drawing.Size(184, 20)
        Me.textBoxCc.TabIndex = 3
        Me.textBoxCc.Text = ""
        '
        'textBoxBcc
        '
        Me.textBoxBcc.Location = New System.Drawing.Point(133, 103)
        Me.textBoxBcc.Name = "textBoxBcc"
        Me.textBoxBcc.Size = New System.Drawing.Size(184, 20)
        Me.textBoxBcc.TabIndex = 4
        Me.textBoxBcc.Text = ""
        '
        'textBoxSubject
        '
        Me.textBoxSubject.Location = New System.Drawing.Point(133, 127)
        Me.textBoxSubject.Name = "textBoxSubject"
        Me.textBoxSubject.Size = New System.Drawing.Size(184, 20)
        Me.textBoxSubject.TabIndex = 5
        Me.textBoxSubject.Text = ""
        '
        'checkBoxHtml
        '
        Me.checkBoxHtml.Location = New System.Drawing.Point(133, 155)
        Me.checkBoxHtml.Name = "checkBoxHtml"
        Me.checkBoxHtml.Size = New System.Drawing.Size(128, 16)
        Me.checkBoxHtml.TabIndex = 6
        Me.checkBoxHtml.Text = "Mark Body As HTML"
        '
        'buttonLoadBody
        '
        Me.buttonLoadBody.Location = New System.Drawing.Point(261, 151)
        Me.buttonLoadBody.Name = "buttonLoadBody"
        Me.buttonLoadBody.Size = New System.Drawing.Size(96, 23)
        Me.buttonLoadBody.TabIndex = 7
        Me.buttonLoadBody.Text = "Load Body..."
        '
        'textBoxBody
        '
        Me.textBoxBody.Location = New System.Drawing.Point(5, 179)
        Me.textBoxBody.Multiline = True
        Me.textBoxBody.Name = "textBoxBody"
        Me.textBoxBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textBoxBody.Size = New System.Drawing.Size(352, 168)
        Me.textBoxBody.TabIndex = 8
        Me.textBoxBody.Text = ""
        '
        'textBoxSmtpServer
        '
        Me.textBoxSmtpServer.Location = New System.Drawing.Point(453, 31)
        Me.textBoxSmtpServer.Name = "textBoxSmtpServer"
        Me.textBoxSmtpServer.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpServer.TabIndex = 9
        Me.textBoxSmtpServer.Text = ""
        '
        'textBoxSmtpUserName
        '
        Me.textBoxSmtpUserName.Location = New System.Drawing.Point(453, 55)
        Me.textBoxSmtpUserName.Name = "textBoxSmtpUserName"
        Me.textBoxSmtpUserName.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpUserName.TabIndex = 10
        Me.textBoxSmtpUserName.Text = ""
        '
        'textBoxSmtpPassword
        '
        Me.textBoxSmtpPassword.Location = New System.Drawing.Point(453, 79)
        Me.textBoxSmtpPassword.Name = "textBoxSmtpPassword"
        Me.textBoxSmtpPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textBoxSmtpPassword.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpPassword.TabIndex = 11
        Me.textBoxSmtpPassword.Text = ""
        '
        'comboBoxAuthMethod
        '
        Me.comboBoxAuthMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxAuthMethod.Items.AddRange(New Object() {"None", "Regular (LOGIN)", "PLAIN", "CRAM-MD5", "Auto (most secure offered)"})
        Me.comboBoxAuthMethod.Location = New System.Drawing.Point(453, 103)
        Me.comboBoxAuthMethod.Name = "comboBoxAuthMethod"
        Me.comboBoxAuthMethod.Size = New System.Drawing.Size(112, 21)
        Me.comboBoxAuthMethod.TabIndex = 12
        '
        'buttonSendMail
        '
        Me.buttonSendMail.Location = New System.Drawing.Point(465, 127)
        Me.buttonSendMail.Name = "buttonSendMail"
        Me.buttonSendMail.Size = New System.Drawing.Size(100, 23)
        Me.buttonSendMail.TabIndex = 13
        Me.buttonSendMail.Text = "Send Mail"
        '
        'buttonAddAttach
        '
        Me.buttonAddAttach.Location = New System.Drawing.Point(373, 324)
        Me.buttonAddAttach.Name = "buttonAddAttach"
        Me.buttonAddAttach.Size = New System.Drawing.Size(88, 23)
        Me.buttonAddAttach.TabIndex = 14
        Me.buttonAddAttach.Text = "Attach a File"
        '
        'buttonClearAttachmentsList
        '
        Me.buttonClearAttachmentsList.Location = New System.Drawing.Point(469, 324)
        Me.buttonClearAttachmentsList.Name = "buttonClearAttachmentsList"
        Me.buttonClearAttachmentsList.Size = New System.Drawing.Size(88, 23)
        Me.buttonClearAttachmentsList.TabIndex = 15
        Me.buttonClearAttachmentsList.Text = "Remove All"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(5, 7)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(120, 16)
        Me.label8.TabIndex = 16
        Me.label8.Text = "MailBee License Key:"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(5, 31)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(120, 16)
        Me.label1.TabIndex = 17
        Me.label1.Text = "From E-Mail Address:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(5, 55)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(120, 16)
        Me.label2.TabIndex = 18
        Me.label2.Text = "To E-Mail Address:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(5, 79)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(120, 16)
        Me.label9.TabIndex = 19
        Me.label9.Text = "Cc:"
        Me.label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(5, 103)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(120, 16)
        Me.label10.TabIndex = 20
        Me.label10.Text = "Bcc:"
        Me.label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(5, 127)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(48, 16)
        Me.label3.TabIndex = 21
        Me.label3.Text = "Subject:"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(5, 155)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(48, 16)
        Me.label4.TabIndex = 22
        Me.label4.Text = "Body:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(333, 31)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(112, 20)
        Me.label5.TabIndex = 23
        Me.label5.Text = "Mail Server (optional)"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(333, 55)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(112, 20)
        Me.label6.TabIndex = 24
        Me.label6.Text = "User Name (optional)"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(333, 79)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(112, 20)
        Me.label7.TabIndex = 25
        Me.label7.Text = "Password (optional)"
        Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(333, 103)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(112, 20)
        Me.label11.TabIndex = 26
        Me.label11.Text = "Authentication"
        Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelStatus
        '
        Me.labelStatus.Location = New System.Drawing.Point(5, 355)
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.Size = New System.Drawing.Size(560, 16)
        Me.labelStatus.TabIndex = 27
        Me.labelStatus.Text = "Ready"
        Me.labelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.listBoxAttachs)
        Me.groupBox1.Location = New System.Drawing.Point(365, 155)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(200, 164)
        Me.groupBox1.TabIndex = 28
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Attachments"
        '
        'listBoxAttachs
        '
        Me.listBoxAttachs.HorizontalScrollbar = True
        Me.listBoxAttachs.Location = New System.Drawing.Point(8, 16)
        Me.listBoxAttachs.Name = "listBoxAttachs"
        Me.listBoxAttachs.Size = New System.Drawing.Size(184, 134)
        Me.listBoxAttachs.TabIndex = 0
        Me.listBoxAttachs.TabStop = False
        '
        'FormMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(570, 375)
        Me.Controls.Add(Me.textBoxKey)
        Me.Controls.Add(Me.textBoxFrom)
        Me.Controls.Add(Me.textBoxTo)
        Me.Controls.Add(Me.textBoxCc)
        Me.Controls.Add(Me.textBoxBcc)
        Me.Controls.Add(Me.textBoxSubject)
        Me.Controls.Add(Me.checkBoxHtml)
        Me.Controls.Add(Me.buttonLoadBody)
        Me.Controls.Add(Me.textBoxBody)
        Me.Controls.Add(Me.textBoxSmtpServer)
        Me.Controls.Add(Me.textBoxSmtpUserName)
        Me.Controls.Add(Me.textBoxSmtpPassword)
        Me.Controls.Add(Me.comboBoxAuthMethod)
        Me.Controls.Add(Me.buttonSendMail)
        Me.Controls.Add(Me.buttonAddAttach)
        Me.Controls.Add(Me.buttonClearAttachmentsList)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.labelStatus)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MailBee.NET SMTP Demo 2 VB.NET"
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
