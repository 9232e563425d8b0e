Imports MailBee.Mime

Public Class FormViewMsg

    Public Sub New()
        MyBase.New()

        '該呼叫是 Windows Form 設計工具所必須的。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定
    End Sub

    Public Sub New(ByVal msg As MailMessage)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Because we open MSG file here, convert HTML to plain with
        ' the tags removed. This results in better formatting
        ' than the original MSG file has.
        msg.Parser.HtmlToPlainMode = HtmlToPlainAutoConvert.IfHtml

        textBoxFrom.Text = msg.From.AsString
        textBoxTo.Text = msg.To.AsString
        textBoxSubject.Text = msg.Subject
        ' Read after HtmlToPlainMode is set, so HTML-only messages still show text.
        textBoxBody.Text = msg.BodyPlainText

        ' Show attached files.
        textBoxAttachments.Text = String.Empty

        For Each att As Attachment In msg.Attachments
            ' Each name gets a trailing "; ", e.g. "a.txt; b.pdf; "; no attachments leaves it
            ' empty.
            textBoxAttachments.Text += att.Filename + "; "
        Next

    End Sub

    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub

End Class
