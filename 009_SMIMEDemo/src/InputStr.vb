''' <summary>
''' Asks for a string: the PFX password for CertSearch and SelectStore. OK and Cancel set the
''' DialogResult, and Enter and Esc map to them.
''' </summary>
Public Class InputStr
	Inherits System.Windows.Forms.Form

	Private WithEvents textBoxInput As System.Windows.Forms.TextBox
	Private WithEvents buttonOk As System.Windows.Forms.Button
	Private WithEvents buttonCancel As System.Windows.Forms.Button
	Private components As System.ComponentModel.Container = Nothing

	''' <summary>
	''' Read after the dialog closes with OK; an empty string is passed on as the password.
	''' </summary>
	Public ReadOnly Property InputValue() As String
		Get
			Return Me.textBoxInput.Text
		End Get
	End Property

	Public Sub New()
		' Required for Windows Form Designer support
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso (Not components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.textBoxInput = New System.Windows.Forms.TextBox()
		Me.buttonOk = New System.Windows.Forms.Button()
		Me.buttonCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		' 
		' textBoxInput
		' 
		Me.textBoxInput.Location = New System.Drawing.Point(8, 26)
		Me.textBoxInput.Name = "textBoxInput"
		Me.textBoxInput.PasswordChar = "*"c
		Me.textBoxInput.Size = New System.Drawing.Size(216, 20)
		Me.textBoxInput.TabIndex = 0
		Me.textBoxInput.Text = ""
		' 
		' buttonOk
		' 
		Me.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.buttonOk.Location = New System.Drawing.Point(232, 9)
		Me.buttonOk.Name = "buttonOk"
		Me.buttonOk.TabIndex = 1
		Me.buttonOk.Text = "OK"
		' 
		' buttonCancel
		' 
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.Location = New System.Drawing.Point(232, 41)
		Me.buttonCancel.Name = "buttonCancel"
		Me.buttonCancel.TabIndex = 2
		Me.buttonCancel.Text = "Cancel"
		' 
		' InputStr
		' 
		Me.AcceptButton = Me.buttonOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.buttonCancel
		Me.ClientSize = New System.Drawing.Size(314, 72)
		Me.Controls.Add(Me.buttonCancel)
		Me.Controls.Add(Me.buttonOk)
		Me.Controls.Add(Me.textBoxInput)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "InputStr"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Input PFX Password"
		Me.ResumeLayout(False)
	End Sub
End Class
