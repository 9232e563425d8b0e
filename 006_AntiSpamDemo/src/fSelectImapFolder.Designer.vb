Option Strict Off
Option Explicit On

Partial Class fSelectImapFolder
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.Container = Nothing
	Public lbImapFolderList As System.Windows.Forms.ListBox
	Private bOK As System.Windows.Forms.Button
	Private bCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbImapFolderList = New System.Windows.Forms.ListBox()
        Me.bOK = New System.Windows.Forms.Button()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbImapFolderList
        '
        Me.lbImapFolderList.Location = New System.Drawing.Point(0, 8)
        Me.lbImapFolderList.Name = "lbImapFolderList"
        Me.lbImapFolderList.Size = New System.Drawing.Size(288, 225)
        Me.lbImapFolderList.TabIndex = 0
        '
        'bOK
        '
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Location = New System.Drawing.Point(152, 240)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(64, 24)
        Me.bOK.TabIndex = 1
        Me.bOK.Text = "OK"
        '
        'bCancel
        '
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Location = New System.Drawing.Point(224, 240)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(64, 24)
        Me.bCancel.TabIndex = 2
        Me.bCancel.Text = "Cancel"
        '
        'fSelectImapFolder
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(288, 269)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.lbImapFolderList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSelectImapFolder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select IMAP Folder"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
