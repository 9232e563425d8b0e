Partial Class FormViewMsg
    Inherits System.Windows.Forms.Form

    '覆寫釋出以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents textBoxBody As System.Windows.Forms.TextBox
    Friend WithEvents textBoxFrom As System.Windows.Forms.TextBox
    Friend WithEvents textBoxTo As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSubject As System.Windows.Forms.TextBox
    Friend WithEvents textBoxAttachments As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具來修改這個程序。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textBoxFrom = New System.Windows.Forms.TextBox
        Me.textBoxTo = New System.Windows.Forms.TextBox
        Me.textBoxSubject = New System.Windows.Forms.TextBox
        Me.textBoxAttachments = New System.Windows.Forms.TextBox
        Me.textBoxBody = New System.Windows.Forms.TextBox
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.label5 = New System.Windows.Forms.Label
        Me.buttonClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'textBoxFrom
        '
        Me.textBoxFrom.Location = New System.Drawing.Point(88, 8)
        Me.textBoxFrom.Name = "textBoxFrom"
        Me.textBoxFrom.ReadOnly = True
        Me.textBoxFrom.Size = New System.Drawing.Size(368, 20)
        Me.textBoxFrom.TabIndex = 0
        Me.textBoxFrom.TabStop = False
        Me.textBoxFrom.Text = ""
        '
        'textBoxTo
        '
        Me.textBoxTo.Location = New System.Drawing.Point(88, 32)
        Me.textBoxTo.Name = "textBoxTo"
        Me.textBoxTo.ReadOnly = True
        Me.textBoxTo.Size = New System.Drawing.Size(368, 20)
        Me.textBoxTo.TabIndex = 0
        Me.textBoxTo.TabStop = False
        Me.textBoxTo.Text = ""
        '
        'textBoxSubject
        '
        Me.textBoxSubject.Location = New System.Drawing.Point(88, 56)
        Me.textBoxSubject.Name = "textBoxSubject"
        Me.textBoxSubject.ReadOnly = True
        Me.textBoxSubject.Size = New System.Drawing.Size(368, 20)
        Me.textBoxSubject.TabIndex = 0
        Me.textBoxSubject.TabStop = False
        Me.textBoxSubject.Text = ""
        '
        'textBoxAttachments
        '
        Me.textBoxAttachments.Location = New System.Drawing.Point(88, 80)
        Me.textBoxAttachments.Name = "textBoxAttachments"
        Me.textBoxAttachments.ReadOnly = True
        Me.textBoxAttachments.Size = New System.Drawing.Size(368, 20)
        Me.textBoxAttachments.TabIndex = 0
        Me.textBoxAttachments.TabStop = False
        Me.textBoxAttachments.Text = ""
        '
        'textBoxBody
        '
        Me.textBoxBody.Location = New System.Drawing.Point(4, 128)
        Me.textBoxBody.Multiline = True
        Me.textBoxBody.Name = "textBoxBody"
        Me.textBoxBody.ReadOnly = True
        Me.textBoxBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textBoxBody.Size = New System.Drawing.Size(456, 168)
        Me.textBoxBody.TabIndex = 1
        Me.textBoxBody.TabStop = False
        Me.textBoxBody.Text = ""
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(72, 20)
        Me.label1.TabIndex = 2
        Me.label1.Text = "From:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(8, 32)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(72, 20)
        Me.label2.TabIndex = 2
        Me.label2.Text = "To:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(8, 56)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(72, 20)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Subject:"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(8, 80)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(72, 20)
        Me.label4.TabIndex = 2
        Me.label4.Text = "Attachments:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(8, 104)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(72, 20)
        Me.label5.TabIndex = 2
        Me.label5.Text = "Body:"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'buttonClose
        '
        Me.buttonClose.Location = New System.Drawing.Point(381, 102)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.TabIndex = 0
        Me.buttonClose.Text = "Close"
        '
        'FormViewMsg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 301)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.textBoxBody)
        Me.Controls.Add(Me.textBoxFrom)
        Me.Controls.Add(Me.textBoxTo)
        Me.Controls.Add(Me.textBoxSubject)
        Me.Controls.Add(Me.textBoxAttachments)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormViewMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Message"
        Me.ResumeLayout(False)

    End Sub

End Class
