Partial Class fErrorReport
    Inherits System.Windows.Forms.Form
    Private bOK As System.Windows.Forms.Button
    Public tbReport As System.Windows.Forms.TextBox

    Private components As System.ComponentModel.Container = Nothing

    '
    ' Clean up any resources being used.
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.bOK = New System.Windows.Forms.Button
        Me.tbReport = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'bOK
        '
        Me.bOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOK.Location = New System.Drawing.Point(279, 336)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(80, 24)
        Me.bOK.TabIndex = 0
        Me.bOK.Text = "OK"
        '
        'tbReport
        '
        Me.tbReport.Location = New System.Drawing.Point(7, 8)
        Me.tbReport.Multiline = True
        Me.tbReport.Name = "tbReport"
        Me.tbReport.ReadOnly = True
        Me.tbReport.Size = New System.Drawing.Size(620, 320)
        Me.tbReport.TabIndex = 1
        Me.tbReport.Text = ""
        '
        'fErrorReport
        '
        Me.AcceptButton = Me.bOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 367)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.tbReport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fErrorReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Error occurred"
        Me.ResumeLayout(False)

    End Sub

End Class
