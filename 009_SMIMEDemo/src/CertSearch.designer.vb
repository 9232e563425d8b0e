Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class CertSearch
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Private WithEvents buttonOk As System.Windows.Forms.Button
    Private WithEvents buttonCancel As System.Windows.Forms.Button
    Private WithEvents openCertFileDialog As System.Windows.Forms.OpenFileDialog
    Private WithEvents groupBoxStoreLocation As System.Windows.Forms.GroupBox
    Private WithEvents comboBoxStoreName As System.Windows.Forms.ComboBox
    Private WithEvents radioButtonFindInStore As System.Windows.Forms.RadioButton
    Private WithEvents buttonOpenFileDialog As System.Windows.Forms.Button
    Private WithEvents buttonSearch As System.Windows.Forms.Button
    Private WithEvents labelCertStoreName As System.Windows.Forms.Label
    Private WithEvents textBoxSearch As System.Windows.Forms.TextBox
    Private WithEvents textBoxCertFile As System.Windows.Forms.TextBox
    Private WithEvents labelSearchCondition As System.Windows.Forms.Label
    Private WithEvents labelOpenFile As System.Windows.Forms.Label
    Private WithEvents radioButtonSelectFromFile As System.Windows.Forms.RadioButton
    Private WithEvents groupBoxCertsFound As System.Windows.Forms.GroupBox
    Private WithEvents listViewSearchResult As System.Windows.Forms.ListView
    Private WithEvents columnHeaderIssuedTo As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeaderIssuedBy As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeaderEmail As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeaderPrivateKey As System.Windows.Forms.ColumnHeader
    Private WithEvents checkBoxHideCertWithoutPrivateKey As System.Windows.Forms.CheckBox
    '
    'Required by the Windows Form Designer
    '
    Private components As System.ComponentModel.Container = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    Private Sub InitializeComponent()
        Me.buttonOk = New System.Windows.Forms.Button
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.openCertFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.groupBoxStoreLocation = New System.Windows.Forms.GroupBox
        Me.comboBoxStoreName = New System.Windows.Forms.ComboBox
        Me.radioButtonFindInStore = New System.Windows.Forms.RadioButton
        Me.buttonOpenFileDialog = New System.Windows.Forms.Button
        Me.buttonSearch = New System.Windows.Forms.Button
        Me.labelCertStoreName = New System.Windows.Forms.Label
        Me.textBoxSearch = New System.Windows.Forms.TextBox
        Me.textBoxCertFile = New System.Windows.Forms.TextBox
        Me.labelSearchCondition = New System.Windows.Forms.Label
        Me.labelOpenFile = New System.Windows.Forms.Label
        Me.radioButtonSelectFromFile = New System.Windows.Forms.RadioButton
        Me.groupBoxCertsFound = New System.Windows.Forms.GroupBox
        Me.checkBoxHideCertWithoutPrivateKey = New System.Windows.Forms.CheckBox
        Me.listViewSearchResult = New System.Windows.Forms.ListView
        Me.columnHeaderIssuedTo = New System.Windows.Forms.ColumnHeader
        Me.columnHeaderIssuedBy = New System.Windows.Forms.ColumnHeader
        Me.columnHeaderEmail = New System.Windows.Forms.ColumnHeader
        Me.columnHeaderPrivateKey = New System.Windows.Forms.ColumnHeader
        Me.groupBoxStoreLocation.SuspendLayout()
        Me.groupBoxCertsFound.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonOk
        '
        Me.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.buttonOk.Enabled = False
        Me.buttonOk.Location = New System.Drawing.Point(376, 328)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(75, 23)
        Me.buttonOk.TabIndex = 2
        Me.buttonOk.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(456, 328)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 3
        Me.buttonCancel.Text = "Cancel"
        '
        'openCertFileDialog
        '
        Me.openCertFileDialog.Filter = "Security Certificate (*.cer)|*.cer|PKCS #7 Certificates (*.*)|*.p7b|Personal Info" & _
            "rmation Exchange (*.pfx)|*.pfx"
        Me.openCertFileDialog.Title = "Select Certificate"
        '
        'groupBoxStoreLocation
        '
        Me.groupBoxStoreLocation.Controls.Add(Me.comboBoxStoreName)
        Me.groupBoxStoreLocation.Controls.Add(Me.radioButtonFindInStore)
        Me.groupBoxStoreLocation.Controls.Add(Me.buttonOpenFileDialog)
        Me.groupBoxStoreLocation.Controls.Add(Me.buttonSearch)
        Me.groupBoxStoreLocation.Controls.Add(Me.labelCertStoreName)
        Me.groupBoxStoreLocation.Controls.Add(Me.textBoxSearch)
        Me.groupBoxStoreLocation.Controls.Add(Me.textBoxCertFile)
        Me.groupBoxStoreLocation.Controls.Add(Me.labelSearchCondition)
        Me.groupBoxStoreLocation.Controls.Add(Me.labelOpenFile)
        Me.groupBoxStoreLocation.Controls.Add(Me.radioButtonSelectFromFile)
        Me.groupBoxStoreLocation.Location = New System.Drawing.Point(4, 8)
        Me.groupBoxStoreLocation.Name = "groupBoxStoreLocation"
        Me.groupBoxStoreLocation.Size = New System.Drawing.Size(528, 160)
        Me.groupBoxStoreLocation.TabIndex = 0
        Me.groupBoxStoreLocation.TabStop = False
        Me.groupBoxStoreLocation.Text = "Certificate store location"
        '
        'comboBoxStoreName
        '
        Me.comboBoxStoreName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxStoreName.Items.AddRange(New Object() {"Personal", "Other People", "Intermediate Certification Authorities", "Trusted Root Certification Authorities"})
        Me.comboBoxStoreName.Location = New System.Drawing.Point(136, 104)
        Me.comboBoxStoreName.Name = "comboBoxStoreName"
        Me.comboBoxStoreName.Size = New System.Drawing.Size(268, 21)
        Me.comboBoxStoreName.TabIndex = 6
        '
        'radioButtonFindInStore
        '
        Me.radioButtonFindInStore.Location = New System.Drawing.Point(8, 72)
        Me.radioButtonFindInStore.Name = "radioButtonFindInStore"
        Me.radioButtonFindInStore.Size = New System.Drawing.Size(272, 24)
        Me.radioButtonFindInStore.TabIndex = 4
        Me.radioButtonFindInStore.Text = "Find certificates in the system certificate store"
        '
        'buttonOpenFileDialog
        '
        Me.buttonOpenFileDialog.Location = New System.Drawing.Point(416, 40)
        Me.buttonOpenFileDialog.Name = "buttonOpenFileDialog"
        Me.buttonOpenFileDialog.Size = New System.Drawing.Size(24, 20)
        Me.buttonOpenFileDialog.TabIndex = 3
        Me.buttonOpenFileDialog.Text = "..."
        '
        'buttonSearch
        '
        Me.buttonSearch.Location = New System.Drawing.Point(416, 128)
        Me.buttonSearch.Name = "buttonSearch"
        Me.buttonSearch.Size = New System.Drawing.Size(75, 20)
        Me.buttonSearch.TabIndex = 9
        Me.buttonSearch.Text = "Search"
        '
        'labelCertStoreName
        '
        Me.labelCertStoreName.Location = New System.Drawing.Point(8, 104)
        Me.labelCertStoreName.Name = "labelCertStoreName"
        Me.labelCertStoreName.Size = New System.Drawing.Size(128, 20)
        Me.labelCertStoreName.TabIndex = 5
        Me.labelCertStoreName.Text = "Certificate Store Name:"
        Me.labelCertStoreName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'textBoxSearch
        '
        Me.textBoxSearch.Location = New System.Drawing.Point(136, 128)
        Me.textBoxSearch.Name = "textBoxSearch"
        Me.textBoxSearch.Size = New System.Drawing.Size(268, 20)
        Me.textBoxSearch.TabIndex = 8
        '
        'textBoxCertFile
        '
        Me.textBoxCertFile.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textBoxCertFile.Location = New System.Drawing.Point(136, 40)
        Me.textBoxCertFile.Name = "textBoxCertFile"
        Me.textBoxCertFile.ReadOnly = True
        Me.textBoxCertFile.Size = New System.Drawing.Size(268, 20)
        Me.textBoxCertFile.TabIndex = 2
        Me.textBoxCertFile.TabStop = False
        '
        'labelSearchCondition
        '
        Me.labelSearchCondition.Location = New System.Drawing.Point(8, 128)
        Me.labelSearchCondition.Name = "labelSearchCondition"
        Me.labelSearchCondition.Size = New System.Drawing.Size(128, 20)
        Me.labelSearchCondition.TabIndex = 7
        Me.labelSearchCondition.Text = "String to search:"
        Me.labelSearchCondition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelOpenFile
        '
        Me.labelOpenFile.Location = New System.Drawing.Point(8, 40)
        Me.labelOpenFile.Name = "labelOpenFile"
        Me.labelOpenFile.Size = New System.Drawing.Size(116, 20)
        Me.labelOpenFile.TabIndex = 1
        Me.labelOpenFile.Text = "Open File:"
        Me.labelOpenFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radioButtonSelectFromFile
        '
        Me.radioButtonSelectFromFile.Location = New System.Drawing.Point(8, 16)
        Me.radioButtonSelectFromFile.Name = "radioButtonSelectFromFile"
        Me.radioButtonSelectFromFile.Size = New System.Drawing.Size(288, 24)
        Me.radioButtonSelectFromFile.TabIndex = 0
        Me.radioButtonSelectFromFile.Text = "Select certificates from file"
        '
        'groupBoxCertsFound
        '
        Me.groupBoxCertsFound.Controls.Add(Me.checkBoxHideCertWithoutPrivateKey)
        Me.groupBoxCertsFound.Controls.Add(Me.listViewSearchResult)
        Me.groupBoxCertsFound.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.groupBoxCertsFound.Location = New System.Drawing.Point(4, 176)
        Me.groupBoxCertsFound.Name = "groupBoxCertsFound"
        Me.groupBoxCertsFound.Size = New System.Drawing.Size(528, 144)
        Me.groupBoxCertsFound.TabIndex = 1
        Me.groupBoxCertsFound.TabStop = False
        Me.groupBoxCertsFound.Text = "Certificates found"
        '
        'checkBoxHideCertWithoutPrivateKey
        '
        Me.checkBoxHideCertWithoutPrivateKey.Location = New System.Drawing.Point(8, 120)
        Me.checkBoxHideCertWithoutPrivateKey.Name = "checkBoxHideCertWithoutPrivateKey"
        Me.checkBoxHideCertWithoutPrivateKey.Size = New System.Drawing.Size(384, 16)
        Me.checkBoxHideCertWithoutPrivateKey.TabIndex = 19
        Me.checkBoxHideCertWithoutPrivateKey.Text = "Hide certificates without private key (private key is required for signing)"
        '
        'listViewSearchResult
        '
        Me.listViewSearchResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeaderIssuedTo, Me.columnHeaderIssuedBy, Me.columnHeaderEmail, Me.columnHeaderPrivateKey})
        Me.listViewSearchResult.FullRowSelect = True
        Me.listViewSearchResult.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listViewSearchResult.HideSelection = False
        Me.listViewSearchResult.Location = New System.Drawing.Point(8, 16)
        Me.listViewSearchResult.MultiSelect = False
        Me.listViewSearchResult.Name = "listViewSearchResult"
        Me.listViewSearchResult.Size = New System.Drawing.Size(512, 96)
        Me.listViewSearchResult.TabIndex = 9
        Me.listViewSearchResult.UseCompatibleStateImageBehavior = False
        Me.listViewSearchResult.View = System.Windows.Forms.View.Details
        '
        'columnHeaderIssuedTo
        '
        Me.columnHeaderIssuedTo.Text = "Issued To"
        Me.columnHeaderIssuedTo.Width = 100
        '
        'columnHeaderIssuedBy
        '
        Me.columnHeaderIssuedBy.Text = "Issued By"
        Me.columnHeaderIssuedBy.Width = 150
        '
        'columnHeaderEmail
        '
        Me.columnHeaderEmail.Text = "Email Address"
        Me.columnHeaderEmail.Width = 100
        '
        'columnHeaderPrivateKey
        '
        Me.columnHeaderPrivateKey.Text = "Has Private Key"
        Me.columnHeaderPrivateKey.Width = 100
        '
        'CertSearch
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.buttonCancel
        Me.ClientSize = New System.Drawing.Size(534, 359)
        Me.Controls.Add(Me.groupBoxCertsFound)
        Me.Controls.Add(Me.groupBoxStoreLocation)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.buttonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CertSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Select Certificate"
        Me.groupBoxStoreLocation.ResumeLayout(False)
        Me.groupBoxStoreLocation.PerformLayout()
        Me.groupBoxCertsFound.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
