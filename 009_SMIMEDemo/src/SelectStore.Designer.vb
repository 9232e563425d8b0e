Partial Class SelectStore
	Inherits System.Windows.Forms.Form

	Private WithEvents buttonOk As System.Windows.Forms.Button
	Private WithEvents buttonCancel As System.Windows.Forms.Button
	Private WithEvents openCertFileDialog As System.Windows.Forms.OpenFileDialog
	Private WithEvents groupBoxStoreLocation As System.Windows.Forms.GroupBox
	Private WithEvents comboBoxStoreName As System.Windows.Forms.ComboBox
	Private WithEvents radioButtonFindInStore As System.Windows.Forms.RadioButton
	Private WithEvents buttonOpenFileDialog As System.Windows.Forms.Button
	Private WithEvents labelCertStoreName As System.Windows.Forms.Label
	Private WithEvents labelOpenFile As System.Windows.Forms.Label
	Private WithEvents textBoxCertFile As System.Windows.Forms.TextBox
	Private WithEvents radioButtonSelectFromFile As System.Windows.Forms.RadioButton
	Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Private WithEvents listViewSearchResult As System.Windows.Forms.ListView
	Private WithEvents columnHeaderIssuedTo As System.Windows.Forms.ColumnHeader
	Private WithEvents columnHeaderIssuedBy As System.Windows.Forms.ColumnHeader
	Private WithEvents columnHeaderEmail As System.Windows.Forms.ColumnHeader
	Private WithEvents columnHeaderPrivateKey As System.Windows.Forms.ColumnHeader
	Private components As System.ComponentModel.Container = Nothing

	Protected Overloads Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.buttonOk = New System.Windows.Forms.Button()
		Me.buttonCancel = New System.Windows.Forms.Button()
		Me.openCertFileDialog = New System.Windows.Forms.OpenFileDialog()
		Me.groupBoxStoreLocation = New System.Windows.Forms.GroupBox()
		Me.comboBoxStoreName = New System.Windows.Forms.ComboBox()
		Me.radioButtonFindInStore = New System.Windows.Forms.RadioButton()
		Me.buttonOpenFileDialog = New System.Windows.Forms.Button()
		Me.labelCertStoreName = New System.Windows.Forms.Label()
		Me.labelOpenFile = New System.Windows.Forms.Label()
		Me.textBoxCertFile = New System.Windows.Forms.TextBox()
		Me.radioButtonSelectFromFile = New System.Windows.Forms.RadioButton()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.listViewSearchResult = New System.Windows.Forms.ListView()
		Me.columnHeaderIssuedTo = New System.Windows.Forms.ColumnHeader()
		Me.columnHeaderIssuedBy = New System.Windows.Forms.ColumnHeader()
		Me.columnHeaderEmail = New System.Windows.Forms.ColumnHeader()
		Me.columnHeaderPrivateKey = New System.Windows.Forms.ColumnHeader()
		Me.groupBoxStoreLocation.SuspendLayout()
		Me.groupBox1.SuspendLayout()
		Me.SuspendLayout()
		' 
		' buttonOk
		' 
		Me.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.buttonOk.Location = New System.Drawing.Point(336, 312)
		Me.buttonOk.Name = "buttonOk"
		Me.buttonOk.Size = New System.Drawing.Size(75, 23)
		Me.buttonOk.TabIndex = 2
		Me.buttonOk.Text = "OK"
		' 
		' buttonCancel
		' 
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.Location = New System.Drawing.Point(416, 312)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
		Me.buttonCancel.TabIndex = 3
		Me.buttonCancel.Text = "Cancel"
		' 
		' openCertFileDialog
		' 
		Me.openCertFileDialog.Filter = "Personal Information Exchange (*.pfx)|*.pfx"
		Me.openCertFileDialog.Title = "Select Certificate"
		' 
		' groupBoxStoreLocation
		' 
		Me.groupBoxStoreLocation.Controls.Add(Me.comboBoxStoreName)
		Me.groupBoxStoreLocation.Controls.Add(Me.radioButtonFindInStore)
		Me.groupBoxStoreLocation.Controls.Add(Me.buttonOpenFileDialog)
		Me.groupBoxStoreLocation.Controls.Add(Me.labelCertStoreName)
		Me.groupBoxStoreLocation.Controls.Add(Me.labelOpenFile)
		Me.groupBoxStoreLocation.Controls.Add(Me.textBoxCertFile)
		Me.groupBoxStoreLocation.Controls.Add(Me.radioButtonSelectFromFile)
		Me.groupBoxStoreLocation.Location = New System.Drawing.Point(4, 8)
		Me.groupBoxStoreLocation.Name = "groupBoxStoreLocation"
		Me.groupBoxStoreLocation.Size = New System.Drawing.Size(488, 144)
		Me.groupBoxStoreLocation.TabIndex = 0
		Me.groupBoxStoreLocation.TabStop = False
		Me.groupBoxStoreLocation.Text = "Store location"
		' 
		' comboBoxStoreName
		' 
		Me.comboBoxStoreName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBoxStoreName.Items.AddRange(New Object() {"Personal", "Other People", "Intermediate Certification Authorities", "Trusted Root Certification Authorities"})
		Me.comboBoxStoreName.Location = New System.Drawing.Point(136, 112)
		Me.comboBoxStoreName.Name = "comboBoxStoreName"
		Me.comboBoxStoreName.Size = New System.Drawing.Size(268, 21)
		Me.comboBoxStoreName.TabIndex = 2
		' 
		' radioButtonFindInStore
		' 
		Me.radioButtonFindInStore.Location = New System.Drawing.Point(8, 72)
		Me.radioButtonFindInStore.Name = "radioButtonFindInStore"
		Me.radioButtonFindInStore.Size = New System.Drawing.Size(424, 32)
		Me.radioButtonFindInStore.TabIndex = 24
		Me.radioButtonFindInStore.Text = "Select system store (Windows Registry). Make sure the selected store contains the" & " required certificate with private key"
		' 
		' buttonOpenFileDialog
		' 
		Me.buttonOpenFileDialog.Location = New System.Drawing.Point(416, 40)
		Me.buttonOpenFileDialog.Name = "buttonOpenFileDialog"
		Me.buttonOpenFileDialog.Size = New System.Drawing.Size(24, 20)
		Me.buttonOpenFileDialog.TabIndex = 1
		Me.buttonOpenFileDialog.Text = "..."
		' 
		' labelCertStoreName
		' 
		Me.labelCertStoreName.Location = New System.Drawing.Point(8, 112)
		Me.labelCertStoreName.Name = "labelCertStoreName"
		Me.labelCertStoreName.Size = New System.Drawing.Size(128, 20)
		Me.labelCertStoreName.TabIndex = 21
		Me.labelCertStoreName.Text = "Certificate Store Name:"
		Me.labelCertStoreName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' labelOpenFile
		' 
		Me.labelOpenFile.Location = New System.Drawing.Point(8, 40)
		Me.labelOpenFile.Name = "labelOpenFile"
		Me.labelOpenFile.Size = New System.Drawing.Size(116, 20)
		Me.labelOpenFile.TabIndex = 20
		Me.labelOpenFile.Text = "Open File:"
		Me.labelOpenFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		' 
		' textBoxCertFile
		' 
		Me.textBoxCertFile.BackColor = System.Drawing.SystemColors.InactiveCaptionText
		Me.textBoxCertFile.Location = New System.Drawing.Point(136, 40)
		Me.textBoxCertFile.Name = "textBoxCertFile"
		Me.textBoxCertFile.ReadOnly = True
		Me.textBoxCertFile.Size = New System.Drawing.Size(268, 20)
		Me.textBoxCertFile.TabIndex = 0
		Me.textBoxCertFile.TabStop = False
		' 
		' radioButtonSelectFromFile
		' 
		Me.radioButtonSelectFromFile.Location = New System.Drawing.Point(8, 16)
		Me.radioButtonSelectFromFile.Name = "radioButtonSelectFromFile"
		Me.radioButtonSelectFromFile.Size = New System.Drawing.Size(400, 24)
		Me.radioButtonSelectFromFile.TabIndex = 19
		Me.radioButtonSelectFromFile.Text = "Select file store"
		' 
		' groupBox1
		' 
		Me.groupBox1.Controls.Add(Me.listViewSearchResult)
		Me.groupBox1.Location = New System.Drawing.Point(4, 168)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(488, 136)
		Me.groupBox1.TabIndex = 1
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "Certificates found"
		' 
		' listViewSearchResult
		' 
		Me.listViewSearchResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeaderIssuedTo, Me.columnHeaderIssuedBy, Me.columnHeaderEmail, Me.columnHeaderPrivateKey})
		Me.listViewSearchResult.FullRowSelect = True
		Me.listViewSearchResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.listViewSearchResult.HideSelection = False
		Me.listViewSearchResult.Location = New System.Drawing.Point(8, 16)
		Me.listViewSearchResult.MultiSelect = False
		Me.listViewSearchResult.Name = "listViewSearchResult"
		Me.listViewSearchResult.Size = New System.Drawing.Size(472, 112)
		Me.listViewSearchResult.TabIndex = 23
		Me.listViewSearchResult.UseCompatibleStateImageBehavior = False
		Me.listViewSearchResult.View = System.Windows.Forms.View.Details
		' 
		' columnHeaderIssuedTo
		' 
		Me.columnHeaderIssuedTo.Text = "Issued To"
		Me.columnHeaderIssuedTo.Width = 100
		' 
		' columnHeaderIssuedBy
		' 
		Me.columnHeaderIssuedBy.Text = "Issued By"
		Me.columnHeaderIssuedBy.Width = 150
		' 
		' columnHeaderEmail
		' 
		Me.columnHeaderEmail.Text = "Email Address"
		Me.columnHeaderEmail.Width = 100
		' 
		' columnHeaderPrivateKey
		' 
		Me.columnHeaderPrivateKey.Text = "Has Private Key"
		Me.columnHeaderPrivateKey.Width = 100
		' 
		' SelectStore
		' 
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(494, 343)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.groupBoxStoreLocation)
		Me.Controls.Add(Me.buttonOk)
		Me.Controls.Add(Me.buttonCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SelectStore"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select a store where to search the certificate for decryption"
		Me.groupBoxStoreLocation.ResumeLayout(False)
		Me.groupBoxStoreLocation.PerformLayout()
		Me.groupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
End Class
