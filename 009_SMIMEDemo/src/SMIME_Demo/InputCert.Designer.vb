Namespace SMIME_Demo
Partial Public Class InputCert
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	Friend WithEvents label1 As System.Windows.Forms.Label
	Friend WithEvents textBoxStoreName As System.Windows.Forms.TextBox
	Friend WithEvents label2 As System.Windows.Forms.Label
	Friend WithEvents label3 As System.Windows.Forms.Label
	Friend WithEvents buttonOk As System.Windows.Forms.Button
	Friend WithEvents comboBoxStoreType As System.Windows.Forms.ComboBox
	Friend WithEvents label4 As System.Windows.Forms.Label
	Friend WithEvents textBoxIssuedTo As System.Windows.Forms.TextBox
	Friend WithEvents textBoxIssuedBy As System.Windows.Forms.TextBox
	Friend WithEvents textBoxFriendlyName As System.Windows.Forms.TextBox
	Friend WithEvents label5 As System.Windows.Forms.Label
	Friend WithEvents label6 As System.Windows.Forms.Label
	Friend WithEvents textBoxPasw As System.Windows.Forms.TextBox
	Friend WithEvents buttonCancel As System.Windows.Forms.Button

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region " Windows Form Designer generated code "

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.comboBoxStoreType = New System.Windows.Forms.ComboBox
		Me.buttonOk = New System.Windows.Forms.Button
		Me.textBoxStoreName = New System.Windows.Forms.TextBox
		Me.label1 = New System.Windows.Forms.Label
		Me.label2 = New System.Windows.Forms.Label
		Me.label3 = New System.Windows.Forms.Label
		Me.textBoxIssuedTo = New System.Windows.Forms.TextBox
		Me.textBoxIssuedBy = New System.Windows.Forms.TextBox
		Me.label4 = New System.Windows.Forms.Label
		Me.textBoxFriendlyName = New System.Windows.Forms.TextBox
		Me.label5 = New System.Windows.Forms.Label
		Me.label6 = New System.Windows.Forms.Label
		Me.textBoxPasw = New System.Windows.Forms.TextBox
		Me.buttonCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'comboBoxStoreType
		'
		Me.comboBoxStoreType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBoxStoreType.Items.AddRange(New Object() {"Registry", "File", "PFX File"})
		Me.comboBoxStoreType.Location = New System.Drawing.Point(139, 38)
		Me.comboBoxStoreType.Name = "comboBoxStoreType"
		Me.comboBoxStoreType.Size = New System.Drawing.Size(121, 21)
		Me.comboBoxStoreType.TabIndex = 1
		'
		'buttonOk
		'
		Me.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.buttonOk.Location = New System.Drawing.Point(38, 186)
		Me.buttonOk.Name = "buttonOk"
		Me.buttonOk.TabIndex = 6
		Me.buttonOk.Text = "OK"
		'
		'textBoxStoreName
		'
		Me.textBoxStoreName.Location = New System.Drawing.Point(139, 10)
		Me.textBoxStoreName.Name = "textBoxStoreName"
		Me.textBoxStoreName.Size = New System.Drawing.Size(121, 20)
		Me.textBoxStoreName.TabIndex = 0
		Me.textBoxStoreName.Text = "MY"
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(11, 10)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(128, 20)
		Me.label1.TabIndex = 7
		Me.label1.Text = "Certificate Store Name:"
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(11, 38)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(128, 20)
		Me.label2.TabIndex = 4
		Me.label2.Text = "Certificate Store Type:"
		Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(11, 66)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(128, 20)
		Me.label3.TabIndex = 5
		Me.label3.Text = "Issued To:"
		Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'textBoxIssuedTo
		'
		Me.textBoxIssuedTo.Location = New System.Drawing.Point(139, 66)
		Me.textBoxIssuedTo.Name = "textBoxIssuedTo"
		Me.textBoxIssuedTo.Size = New System.Drawing.Size(121, 20)
		Me.textBoxIssuedTo.TabIndex = 2
		Me.textBoxIssuedTo.Text = ""
		'
		'textBoxIssuedBy
		'
		Me.textBoxIssuedBy.Location = New System.Drawing.Point(139, 94)
		Me.textBoxIssuedBy.Name = "textBoxIssuedBy"
		Me.textBoxIssuedBy.Size = New System.Drawing.Size(121, 20)
		Me.textBoxIssuedBy.TabIndex = 3
		Me.textBoxIssuedBy.Text = ""
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(11, 94)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(128, 20)
		Me.label4.TabIndex = 6
		Me.label4.Text = "Issued By:"
		Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'textBoxFriendlyName
		'
		Me.textBoxFriendlyName.Location = New System.Drawing.Point(139, 122)
		Me.textBoxFriendlyName.Name = "textBoxFriendlyName"
		Me.textBoxFriendlyName.Size = New System.Drawing.Size(121, 20)
		Me.textBoxFriendlyName.TabIndex = 4
		Me.textBoxFriendlyName.Text = ""
		'
		'label5
		'
		Me.label5.Location = New System.Drawing.Point(11, 122)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(128, 20)
		Me.label5.TabIndex = 9
		Me.label5.Text = "Friendly Name:"
		Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label6
		'
		Me.label6.Location = New System.Drawing.Point(11, 150)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(128, 20)
		Me.label6.TabIndex = 8
		Me.label6.Text = "Password:"
		Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'textBoxPasw
		'
		Me.textBoxPasw.Location = New System.Drawing.Point(139, 150)
		Me.textBoxPasw.Name = "textBoxPasw"
		Me.textBoxPasw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.textBoxPasw.Size = New System.Drawing.Size(121, 20)
		Me.textBoxPasw.TabIndex = 5
		Me.textBoxPasw.Text = ""
		'
		'buttonCancel
		'
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.Location = New System.Drawing.Point(142, 186)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.TabIndex = 7
		Me.buttonCancel.Text = "Cancel"
		'
		'InputCert
		'
		Me.AcceptButton = Me.buttonOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.buttonCancel
		Me.ClientSize = New System.Drawing.Size(270, 219)
		Me.Controls.Add(Me.comboBoxStoreType)
		Me.Controls.Add(Me.buttonOk)
		Me.Controls.Add(Me.textBoxStoreName)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.textBoxIssuedTo)
		Me.Controls.Add(Me.textBoxIssuedBy)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.textBoxFriendlyName)
		Me.Controls.Add(Me.label5)
		Me.Controls.Add(Me.label6)
		Me.Controls.Add(Me.textBoxPasw)
		Me.Controls.Add(Me.buttonCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "InputCert"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "InputCert"
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
End Namespace
