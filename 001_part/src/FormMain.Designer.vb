Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ' Code for Windows Forms Designer
    Friend WithEvents textBoxKey As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpServer As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpUserName As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSmtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents textBoxFrom As System.Windows.Forms.TextBox
    Friend WithEvents textBoxTo As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSubject As System.Windows.Forms.TextBox
    Friend WithEvents textBoxBody As System.Windows.Forms.TextBox
    Friend WithEvents checkBoxHTML As System.Windows.Forms.CheckBox
    Friend WithEvents buttonAddAttach As System.Windows.Forms.Button
    Friend WithEvents buttonSendMail As System.Windows.Forms.Button
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents buttonClearAttachmentsList As System.Windows.Forms.Button
    Friend WithEvents checkBoxUseAuth As System.Windows.Forms.CheckBox
    Friend WithEvents label8 As System.Windows.Forms.Label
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
        Me.textBoxSmtpServer = New System.Windows.Forms.TextBox
        Me.textBoxSmtpUserName = New System.Windows.Forms.TextBox
        Me.textBoxSmtpPassword = New System.Windows.Forms.TextBox
        Me.textBoxFrom = New System.Windows.Forms.TextBox
        Me.textBoxTo = New System.Windows.Forms.TextBox
        Me.textBoxSubject = New System.Windows.Forms.TextBox
        Me.textBoxBody = New System.Windows.Forms.TextBox
        Me.checkBoxHTML = New System.Windows.Forms.CheckBox
        Me.buttonAddAttach = New System.Windows.Forms.Button
        Me.buttonSendMail = New System.Windows.Forms.Button
        Me.label5 = New System.Windows.Forms.Label
        Me.label6 = New System.Windows.Forms.Label
        Me.label7 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.buttonClearAttachmentsList = New System.Windows.Forms.Button
        Me.checkBoxUseAuth = New System.Windows.Forms.CheckBox
        Me.label8 = New System.Windows.Forms.Label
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
        Me.textBoxKey.TabIndex = 36
        Me.textBoxKey.Text = ""
        '
        'textBoxSmtpServer
        '
        Me.textBoxSmtpServer.Location = New System.Drawing.Point(453, 31)
        Me.textBoxSmtpServer.Name = "textBoxSmtpServer"
        Me.textBoxSmtpServer.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpServer.TabIndex = 50
        Me.textBoxSmtpServer.Text = ""
        '
        'textBoxSmtpUserName
        '
        Me.textBoxSmtpUserName.Enabled = False
        Me.textBoxSmtpUserName.Location = New System.Drawing.Point(453, 55)
        Me.textBoxSmtpUserName.Name = "textBoxSmtpUserName"
        Me.textBoxSmtpUserName.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpUserName.TabIndex = 51
        Me.textBoxSmtpUserName.Text = ""
        '
        'textBoxSmtpPassword
        '
        Me.textBoxSmtpPassword.Enabled = False
        Me.textBoxSmtpPassword.Location = New System.Drawing.Point(453, 79)
        Me.textBoxSmtpPassword.Name = "textBoxSmtpPassword"
        Me.textBoxSmtpPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textBoxSmtpPassword.Size = New System.Drawing.Size(112, 20)
        Me.textBoxSmtpPassword.TabIndex = 54
        Me.textBoxSmtpPassword.Text = ""
        '
        'textBoxFrom
        '
        Me.textBoxFrom.Location = New System.Drawing.Point(133, 31)
        Me.textBoxFrom.Name = "textBoxFrom"
        Me.textBoxFrom.Size = New System.Drawing.Size(184, 20)
        Me.textBoxFrom.TabIndex = 37
        Me.textBoxFrom.Text = ""
        '
        'textBoxTo
        '
        Me.textBoxTo.Location = New System.Drawing.Point(133, 55)
        Me.textBoxTo.Name = "textBoxTo"
        Me.textBoxTo.Size = New System.Drawing.Size(184, 20)
        Me.textBoxTo.TabIndex = 38
        Me.textBoxTo.Text = ""
        '
        'textBoxSubject
        '
        Me.textBoxSubject.Location = New System.Drawing.Point(133, 79)
        Me.textBoxSubject.Name = "textBoxSubject"
        Me.textBoxSubject.Size = New System.Drawing.Size(184, 20)
        Me.textBoxSubject.TabIndex = 40
        Me.textBoxSubject.Text = ""
        '
        'textBoxBody
        '
        Me.textBoxBody.Location = New System.Drawing.Point(5, 135)
        Me.textBoxBody.Multiline = True
        Me.textBoxBody.Name = "textBoxBody"
        Me.textBoxBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textBoxBody.Size = New System.Drawing.Size(352, 168)
        Me.textBoxBody.TabIndex = 46
        Me.textBoxBody.Text = ""
        '
        'checkBoxHTML
        '
        Me.checkBoxHTML.Location = New System.Drawing.Point(133, 107)
        Me.checkBoxHTML.Name = "checkBoxHTML"
        Me.checkBoxHTML.Size = New System.Drawing.Size(128, 16)
        Me.checkBoxHTML.TabIndex = 42
        Me.checkBoxHTML.Text = "Mark Body As HTML"
        '
        'buttonAddAttach
        '
        Me.buttonAddAttach.Location = New System.Drawing.Point(373, 279)
        Me.buttonAddAttach.Name = "buttonAddAttach"
        Me.buttonAddAttach.Size = New System.Drawing.Size(88, 20)
        Me.buttonAddAttach.TabIndex = 47
        Me.buttonAddAttach.Text = "Attach a File"
        '
        'buttonSendMail
        '
        Me.buttonSendMail.Location = New System.Drawing.Point(465, 103)
        Me.buttonSendMail.Name = "buttonSendMail"
        Me.buttonSendMail.Size = New System.Drawing.Size(100, 23)
        Me.buttonSendMail.TabIndex = 55
        Me.buttonSendMail.Text = "Send Mail"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(333, 31)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(112, 20)
        Me.label5.TabIndex = 52
        Me.label5.Text = "Mail Server (optional)"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(333, 55)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(112, 20)
        Me.label6.TabIndex = 53
        Me.label6.Text = "User Name (optional)"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(333, 79)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(112, 20)
        Me.label7.TabIndex = 56
        Me.label7.Text = "Password (optional)"
        Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(5, 31)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(120, 16)
        Me.label1.TabIndex = 45
        Me.label1.Text = "From E-Mail Address:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(5, 55)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(120, 16)
        Me.label2.TabIndex = 43
        Me.label2.Text = "To E-Mail Address:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(5, 79)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(48, 16)
        Me.label3.TabIndex = 39
        Me.label3.Text = "Subject:"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(5, 107)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(48, 16)
        Me.label4.TabIndex = 41
        Me.label4.Text = "Body:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'buttonClearAttachmentsList
        '
        Me.buttonClearAttachmentsList.Location = New System.Drawing.Point(469, 279)
        Me.buttonClearAttachmentsList.Name = "buttonClearAttachmentsList"
        Me.buttonClearAttachmentsList.Size = New System.Drawing.Size(88, 20)
        Me.buttonClearAttachmentsList.TabIndex = 48
        Me.buttonClearAttachmentsList.Text = "Remove All"
        '
        'checkBoxUseAuth
        '
        Me.checkBoxUseAuth.Location = New System.Drawing.Point(333, 107)
        Me.checkBoxUseAuth.Name = "checkBoxUseAuth"
        Me.checkBoxUseAuth.Size = New System.Drawing.Size(136, 16)
        Me.checkBoxUseAuth.TabIndex = 49
        Me.checkBoxUseAuth.Text = "With Authentication"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(5, 7)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(120, 16)
        Me.label8.TabIndex = 44
        Me.label8.Text = "MailBee License Key:"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.listBoxAttachs)
        Me.groupBox1.Location = New System.Drawing.Point(365, 127)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(200, 176)
        Me.groupBox1.TabIndex = 57
        Me.groupBox1.TabStop = False
        '
        'listBoxAttachs
        '
        Me.listBoxAttachs.Location = New System.Drawing.Point(8, 12)
        Me.listBoxAttachs.Name = "listBoxAttachs"
        Me.listBoxAttachs.Size = New System.Drawing.Size(184, 134)
        Me.listBoxAttachs.TabIndex = 0
        Me.listBoxAttachs.TabStop = False
        '
        'FormMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(570, 311)
        Me.Controls.Add(Me.textBoxKey)
        Me.Controls.Add(Me.textBoxSmtpServer)
        Me.Controls.Add(Me.textBoxSmtpUserName)
        Me.Controls.Add(Me.textBoxSmtpPassword)
        Me.Controls.Add(Me.textBoxFrom)
        Me.Controls.Add(Me.textBoxTo)
        Me.Controls.Add(Me.textBoxSubject)
        Me.Controls.Add(Me.textBoxBody)
        Me.Controls.Add(Me.checkBoxHTML)
        Me.Controls.Add(Me.buttonAddAttach)
        Me.Controls.Add(Me.buttonSendMail)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.buttonClearAttachmentsList)
        Me.Controls.Add(Me.checkBoxUseAuth)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MailBee.NET SMTP Demo 1 VB.NET"
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
