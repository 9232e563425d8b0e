Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.labelLicenseKey = New System.Windows.Forms.Label
        Me.textBoxLicenseKey = New System.Windows.Forms.TextBox
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.radioButtonShowSource = New System.Windows.Forms.RadioButton
        Me.radioButtonSaveFile = New System.Windows.Forms.RadioButton
        Me.label1 = New System.Windows.Forms.Label
        Me.buttonConvertFromMsgToEml = New System.Windows.Forms.Button
        Me.buttonFromMsgFile = New System.Windows.Forms.Button
        Me.textBoxFromMsg = New System.Windows.Forms.TextBox
        Me.groupBox2 = New System.Windows.Forms.GroupBox
        Me.buttonConvertFromEmlToMsg = New System.Windows.Forms.Button
        Me.buttonFromEmlFile = New System.Windows.Forms.Button
        Me.textBoxFromEml = New System.Windows.Forms.TextBox
        Me.label3 = New System.Windows.Forms.Label
        Me.openFileDialogMsg = New System.Windows.Forms.OpenFileDialog
        Me.saveFileDialogEml = New System.Windows.Forms.SaveFileDialog
        Me.openFileDialogEml = New System.Windows.Forms.OpenFileDialog
        Me.saveFileDialogMsg = New System.Windows.Forms.SaveFileDialog
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelLicenseKey
        '
        Me.labelLicenseKey.AutoSize = True
        Me.labelLicenseKey.Location = New System.Drawing.Point(12, 18)
        Me.labelLicenseKey.Name = "labelLicenseKey"
        Me.labelLicenseKey.Size = New System.Drawing.Size(134, 13)
        Me.labelLicenseKey.TabIndex = 0
        Me.labelLicenseKey.Text = "MailBee.NET License Key:"
        '
        'textBoxLicenseKey
        '
        Me.textBoxLicenseKey.Location = New System.Drawing.Point(161, 15)
        Me.textBoxLicenseKey.Name = "textBoxLicenseKey"
        Me.textBoxLicenseKey.Size = New System.Drawing.Size(393, 20)
        Me.textBoxLicenseKey.TabIndex = 1
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.radioButtonShowSource)
        Me.groupBox1.Controls.Add(Me.radioButtonSaveFile)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.buttonConvertFromMsgToEml)
        Me.groupBox1.Controls.Add(Me.buttonFromMsgFile)
        Me.groupBox1.Controls.Add(Me.textBoxFromMsg)
        Me.groupBox1.Location = New System.Drawing.Point(15, 53)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(539, 167)
        Me.groupBox1.TabIndex = 2
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Convert Outlook .MSG to .EML"
        '
        'radioButtonShowSource
        '
        Me.radioButtonShowSource.AutoSize = True
        Me.radioButtonShowSource.Location = New System.Drawing.Point(292, 74)
        Me.radioButtonShowSource.Name = "radioButtonShowSource"
        Me.radioButtonShowSource.Size = New System.Drawing.Size(89, 17)
        Me.radioButtonShowSource.TabIndex = 7
        Me.radioButtonShowSource.Text = "Show Source"
        Me.radioButtonShowSource.UseVisualStyleBackColor = True
        '
        'radioButtonSaveFile
        '
        Me.radioButtonSaveFile.AutoSize = True
        Me.radioButtonSaveFile.Checked = True
        Me.radioButtonSaveFile.Location = New System.Drawing.Point(161, 74)
        Me.radioButtonSaveFile.Name = "radioButtonSaveFile"
        Me.radioButtonSaveFile.Size = New System.Drawing.Size(85, 17)
        Me.radioButtonSaveFile.TabIndex = 6
        Me.radioButtonSaveFile.TabStop = True
        Me.radioButtonSaveFile.Text = "Save To File"
        Me.radioButtonSaveFile.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(7, 38)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(60, 13)
        Me.label1.TabIndex = 5
        Me.label1.Text = "From .MSG"
        '
        'buttonConvertFromMsgToEml
        '
        Me.buttonConvertFromMsgToEml.Enabled = False
        Me.buttonConvertFromMsgToEml.Location = New System.Drawing.Point(204, 111)
        Me.buttonConvertFromMsgToEml.Name = "buttonConvertFromMsgToEml"
        Me.buttonConvertFromMsgToEml.Size = New System.Drawing.Size(139, 39)
        Me.buttonConvertFromMsgToEml.TabIndex = 4
        Me.buttonConvertFromMsgToEml.Text = "Convert .MSG to .EML"
        Me.buttonConvertFromMsgToEml.UseVisualStyleBackColor = True
        '
        'buttonFromMsgFile
        '
        Me.buttonFromMsgFile.Location = New System.Drawing.Point(447, 33)
        Me.buttonFromMsgFile.Name = "buttonFromMsgFile"
        Me.buttonFromMsgFile.Size = New System.Drawing.Size(75, 23)
        Me.buttonFromMsgFile.TabIndex = 1
        Me.buttonFromMsgFile.Text = "Open File"
        Me.buttonFromMsgFile.UseVisualStyleBackColor = True
        '
        'textBoxFromMsg
        '
        Me.textBoxFromMsg.Location = New System.Drawing.Point(78, 33)
        Me.textBoxFromMsg.Name = "textBoxFromMsg"
        Me.textBoxFromMsg.Size = New System.Drawing.Size(354, 20)
        Me.textBoxFromMsg.TabIndex = 0
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.buttonConvertFromEmlToMsg)
        Me.groupBox2.Controls.Add(Me.buttonFromEmlFile)
        Me.groupBox2.Controls.Add(Me.textBoxFromEml)
        Me.groupBox2.Controls.Add(Me.label3)
        Me.groupBox2.Location = New System.Drawing.Point(15, 226)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(539, 134)
        Me.groupBox2.TabIndex = 3
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Convert .EML to Outlook .MSG"
        '
        'buttonConvertFromEmlToMsg
        '
        Me.buttonConvertFromEmlToMsg.Enabled = False
        Me.buttonConvertFromEmlToMsg.Location = New System.Drawing.Point(204, 78)
        Me.buttonConvertFromEmlToMsg.Name = "buttonConvertFromEmlToMsg"
        Me.buttonConvertFromEmlToMsg.Size = New System.Drawing.Size(139, 39)
        Me.buttonConvertFromEmlToMsg.TabIndex = 6
        Me.buttonConvertFromEmlToMsg.Text = "Convert .EML to .MSG"
        Me.buttonConvertFromEmlToMsg.UseVisualStyleBackColor = True
        '
        'buttonFromEmlFile
        '
        Me.buttonFromEmlFile.Location = New System.Drawing.Point(447, 36)
        Me.buttonFromEmlFile.Name = "buttonFromEmlFile"
        Me.buttonFromEmlFile.Size = New System.Drawing.Size(75, 23)
        Me.buttonFromEmlFile.TabIndex = 4
        Me.buttonFromEmlFile.Text = "Open File"
        Me.buttonFromEmlFile.UseVisualStyleBackColor = True
        '
        'textBoxFromEml
        '
        Me.textBoxFromEml.Location = New System.Drawing.Point(78, 36)
        Me.textBoxFromEml.Name = "textBoxFromEml"
        Me.textBoxFromEml.Size = New System.Drawing.Size(354, 20)
        Me.textBoxFromEml.TabIndex = 2
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(7, 39)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(58, 13)
        Me.label3.TabIndex = 0
        Me.label3.Text = "From .EML"
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 372)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.textBoxLicenseKey)
        Me.Controls.Add(Me.labelLicenseKey)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMain"
        Me.Text = "Convert Between Outlook .MSG And .EML"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents labelLicenseKey As System.Windows.Forms.Label
    Private WithEvents textBoxLicenseKey As System.Windows.Forms.TextBox
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents buttonFromMsgFile As System.Windows.Forms.Button
    Private WithEvents textBoxFromMsg As System.Windows.Forms.TextBox
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents buttonConvertFromMsgToEml As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents buttonConvertFromEmlToMsg As System.Windows.Forms.Button
    Private WithEvents buttonFromEmlFile As System.Windows.Forms.Button
    Private WithEvents textBoxFromEml As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents openFileDialogMsg As System.Windows.Forms.OpenFileDialog
    Private WithEvents saveFileDialogEml As System.Windows.Forms.SaveFileDialog
    Private WithEvents openFileDialogEml As System.Windows.Forms.OpenFileDialog
    Private WithEvents saveFileDialogMsg As System.Windows.Forms.SaveFileDialog
    Private WithEvents radioButtonShowSource As System.Windows.Forms.RadioButton
    Private WithEvents radioButtonSaveFile As System.Windows.Forms.RadioButton

End Class
