Partial Class FormMain
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
    	Me.buttonSelectFromFile = New System.Windows.Forms.Button()
    	Me.openFileDialogHtml = New System.Windows.Forms.OpenFileDialog()
    	Me.radioButtonFromFile = New System.Windows.Forms.RadioButton()
    	Me.groupBoxHtml = New System.Windows.Forms.GroupBox()
    	Me.textBoxHtmlSource = New System.Windows.Forms.TextBox()
    	Me.radioButtonFromHtmlSource = New System.Windows.Forms.RadioButton()
    	Me.textBoxHtmlUrl = New System.Windows.Forms.TextBox()
    	Me.radioButtonFromUrl = New System.Windows.Forms.RadioButton()
    	Me.textBoxHtmlFilePath = New System.Windows.Forms.TextBox()
    	Me.groupBoxPdf = New System.Windows.Forms.GroupBox()
    	Me.buttonSelectToFile = New System.Windows.Forms.Button()
    	Me.textBoxPdfFilePath = New System.Windows.Forms.TextBox()
    	Me.labelPdf = New System.Windows.Forms.Label()
    	Me.saveFileDialogPdf = New System.Windows.Forms.SaveFileDialog()
    	Me.buttonConvert = New System.Windows.Forms.Button()
    	Me.labelLicenseKey = New System.Windows.Forms.Label()
    	Me.textBoxLicenseKey = New System.Windows.Forms.TextBox()
    	Me.groupBoxHtml.SuspendLayout()
    	Me.groupBoxPdf.SuspendLayout()
    	Me.SuspendLayout()
    	'
    	'buttonSelectFromFile
    	'
    	Me.buttonSelectFromFile.Location = New System.Drawing.Point(606, 28)
    	Me.buttonSelectFromFile.Name = "buttonSelectFromFile"
    	Me.buttonSelectFromFile.Size = New System.Drawing.Size(75, 23)
    	Me.buttonSelectFromFile.TabIndex = 0
    	Me.buttonSelectFromFile.Text = "Open File"
    	Me.buttonSelectFromFile.UseVisualStyleBackColor = True
    	'
    	'radioButtonFromFile
    	'
    	Me.radioButtonFromFile.AutoSize = True
    	Me.radioButtonFromFile.Checked = True
    	Me.radioButtonFromFile.Location = New System.Drawing.Point(16, 31)
    	Me.radioButtonFromFile.Name = "radioButtonFromFile"
    	Me.radioButtonFromFile.Size = New System.Drawing.Size(67, 17)
    	Me.radioButtonFromFile.TabIndex = 1
    	Me.radioButtonFromFile.TabStop = True
    	Me.radioButtonFromFile.Text = "From File"
    	Me.radioButtonFromFile.UseVisualStyleBackColor = True
    	'
    	'groupBoxHtml
    	'
    	Me.groupBoxHtml.Controls.Add(Me.textBoxHtmlSource)
    	Me.groupBoxHtml.Controls.Add(Me.radioButtonFromHtmlSource)
    	Me.groupBoxHtml.Controls.Add(Me.textBoxHtmlUrl)
    	Me.groupBoxHtml.Controls.Add(Me.radioButtonFromUrl)
    	Me.groupBoxHtml.Controls.Add(Me.textBoxHtmlFilePath)
    	Me.groupBoxHtml.Controls.Add(Me.buttonSelectFromFile)
    	Me.groupBoxHtml.Controls.Add(Me.radioButtonFromFile)
    	Me.groupBoxHtml.Location = New System.Drawing.Point(12, 53)
    	Me.groupBoxHtml.Name = "groupBoxHtml"
    	Me.groupBoxHtml.Size = New System.Drawing.Size(695, 311)
    	Me.groupBoxHtml.TabIndex = 2
    	Me.groupBoxHtml.TabStop = False
    	Me.groupBoxHtml.Text = "Select HTML Source"
    	'
    	'textBoxHtmlSource
    	'
    	Me.textBoxHtmlSource.Location = New System.Drawing.Point(140, 129)
    	Me.textBoxHtmlSource.Multiline = True
    	Me.textBoxHtmlSource.Name = "textBoxHtmlSource"
    	Me.textBoxHtmlSource.Size = New System.Drawing.Size(541, 162)
    	Me.textBoxHtmlSource.TabIndex = 6
    	'
    	'radioButtonFromHtmlSource
    	'
    	Me.radioButtonFromHtmlSource.AutoSize = True
    	Me.radioButtonFromHtmlSource.Location = New System.Drawing.Point(16, 130)
    	Me.radioButtonFromHtmlSource.Name = "radioButtonFromHtmlSource"
    	Me.radioButtonFromHtmlSource.Size = New System.Drawing.Size(118, 17)
    	Me.radioButtonFromHtmlSource.TabIndex = 5
    	Me.radioButtonFromHtmlSource.TabStop = True
    	Me.radioButtonFromHtmlSource.Text = "From HTML Source"
    	Me.radioButtonFromHtmlSource.UseVisualStyleBackColor = True
    	'
    	'textBoxHtmlUrl
    	'
    	Me.textBoxHtmlUrl.Location = New System.Drawing.Point(140, 76)
    	Me.textBoxHtmlUrl.Name = "textBoxHtmlUrl"
    	Me.textBoxHtmlUrl.Size = New System.Drawing.Size(541, 20)
    	Me.textBoxHtmlUrl.TabIndex = 4
    	Me.textBoxHtmlUrl.Text = "http://"
    	'
    	'radioButtonFromUrl
    	'
    	Me.radioButtonFromUrl.AutoSize = True
    	Me.radioButtonFromUrl.Location = New System.Drawing.Point(16, 79)
    	Me.radioButtonFromUrl.Name = "radioButtonFromUrl"
    	Me.radioButtonFromUrl.Size = New System.Drawing.Size(73, 17)
    	Me.radioButtonFromUrl.TabIndex = 3
    	Me.radioButtonFromUrl.TabStop = True
    	Me.radioButtonFromUrl.Text = "From URL"
    	Me.radioButtonFromUrl.UseVisualStyleBackColor = True
    	'
    	'textBoxHtmlFilePath
    	'
    	Me.textBoxHtmlFilePath.Location = New System.Drawing.Point(140, 28)
    	Me.textBoxHtmlFilePath.Name = "textBoxHtmlFilePath"
    	Me.textBoxHtmlFilePath.Size = New System.Drawing.Size(460, 20)
    	Me.textBoxHtmlFilePath.TabIndex = 2
    	'
    	'groupBoxPdf
    	'
    	Me.groupBoxPdf.Controls.Add(Me.buttonSelectToFile)
    	Me.groupBoxPdf.Controls.Add(Me.textBoxPdfFilePath)
    	Me.groupBoxPdf.Controls.Add(Me.labelPdf)
    	Me.groupBoxPdf.Location = New System.Drawing.Point(12, 370)
    	Me.groupBoxPdf.Name = "groupBoxPdf"
    	Me.groupBoxPdf.Size = New System.Drawing.Size(695, 70)
    	Me.groupBoxPdf.TabIndex = 3
    	Me.groupBoxPdf.TabStop = False
    	Me.groupBoxPdf.Text = "Select PDF Output"
    	'
    	'buttonSelectToFile
    	'
    	Me.buttonSelectToFile.Location = New System.Drawing.Point(606, 23)
    	Me.buttonSelectToFile.Name = "buttonSelectToFile"
    	Me.buttonSelectToFile.Size = New System.Drawing.Size(75, 23)
    	Me.buttonSelectToFile.TabIndex = 5
    	Me.buttonSelectToFile.Text = "Select File"
    	Me.buttonSelectToFile.UseVisualStyleBackColor = True
    	'
    	'textBoxPdfFilePath
    	'
    	Me.textBoxPdfFilePath.Location = New System.Drawing.Point(140, 25)
    	Me.textBoxPdfFilePath.Name = "textBoxPdfFilePath"
    	Me.textBoxPdfFilePath.Size = New System.Drawing.Size(460, 20)
    	Me.textBoxPdfFilePath.TabIndex = 4
    	'
    	'labelPdf
    	'
    	Me.labelPdf.AutoSize = True
    	Me.labelPdf.Location = New System.Drawing.Point(13, 32)
    	Me.labelPdf.Name = "labelPdf"
    	Me.labelPdf.Size = New System.Drawing.Size(39, 13)
    	Me.labelPdf.TabIndex = 0
    	Me.labelPdf.Text = "To File"
    	'
    	'buttonConvert
    	'
    	Me.buttonConvert.Enabled = False
    	Me.buttonConvert.Location = New System.Drawing.Point(256, 457)
    	Me.buttonConvert.Name = "buttonConvert"
    	Me.buttonConvert.Size = New System.Drawing.Size(221, 39)
    	Me.buttonConvert.TabIndex = 6
    	Me.buttonConvert.Text = "Convert HTML To PDF"
    	Me.buttonConvert.UseVisualStyleBackColor = True
    	'
    	'labelLicenseKey
    	'
    	Me.labelLicenseKey.AutoSize = True
    	Me.labelLicenseKey.Location = New System.Drawing.Point(12, 21)
    	Me.labelLicenseKey.Name = "labelLicenseKey"
    	Me.labelLicenseKey.Size = New System.Drawing.Size(134, 13)
    	Me.labelLicenseKey.TabIndex = 7
    	Me.labelLicenseKey.Text = "MailBee.NET License Key:"
    	'
    	'textBoxLicenseKey
    	'
    	Me.textBoxLicenseKey.Location = New System.Drawing.Point(152, 18)
    	Me.textBoxLicenseKey.Name = "textBoxLicenseKey"
    	Me.textBoxLicenseKey.Size = New System.Drawing.Size(541, 20)
    	Me.textBoxLicenseKey.TabIndex = 8
    	'
    	'FormMain
    	'
    	Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
    	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    	Me.ClientSize = New System.Drawing.Size(723, 510)
    	Me.Controls.Add(Me.textBoxLicenseKey)
    	Me.Controls.Add(Me.labelLicenseKey)
    	Me.Controls.Add(Me.buttonConvert)
    	Me.Controls.Add(Me.groupBoxPdf)
    	Me.Controls.Add(Me.groupBoxHtml)
    	Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    	Me.MaximizeBox = False
    	Me.MinimizeBox = False
    	Me.Name = "FormMain"
    	Me.Text = "Convert HTML to PDF"
    	Me.groupBoxHtml.ResumeLayout(False)
    	Me.groupBoxHtml.PerformLayout()
    	Me.groupBoxPdf.ResumeLayout(False)
    	Me.groupBoxPdf.PerformLayout()
    	Me.ResumeLayout(False)
    	Me.PerformLayout()
    End Sub

    Private WithEvents buttonSelectFromFile As Button
    Private WithEvents openFileDialogHtml As OpenFileDialog
    Private WithEvents radioButtonFromFile As RadioButton
    Private WithEvents groupBoxHtml As GroupBox
    Private WithEvents textBoxHtmlFilePath As TextBox
    Private WithEvents radioButtonFromUrl As RadioButton
    Private WithEvents radioButtonFromHtmlSource As RadioButton
    Private WithEvents textBoxHtmlUrl As TextBox
    Private WithEvents textBoxHtmlSource As TextBox
    Private WithEvents groupBoxPdf As GroupBox
    Private WithEvents labelPdf As Label
    Private WithEvents textBoxPdfFilePath As TextBox
    Private WithEvents saveFileDialogPdf As SaveFileDialog
    Private WithEvents buttonConvert As Button
    Private WithEvents buttonSelectToFile As Button
    Private WithEvents labelLicenseKey As Label
    Private WithEvents textBoxLicenseKey As TextBox
End Class
