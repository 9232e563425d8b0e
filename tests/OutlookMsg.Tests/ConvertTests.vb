Imports System.IO
Imports System.Windows.Forms
Imports MimeKit
Imports TestSupport
Imports Xunit

Public Class ConvertTests
    Implements IDisposable

    Private Const Body As String = "Hello Bob" & vbLf & "See the figures."
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "issue5-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        TrialKey.Ensure()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ' An .eml with a plain and an HTML part and two attachments (or an HTML body only).
    Private Function MakeEml(ByVal htmlOnly As Boolean) As String
        Dim message As New MimeMessage()
        message.From.Add(New MailboxAddress("Ann Sender", "ann@security.test"))
        message.To.Add(New MailboxAddress("Bob", "bob@security.test"))
        message.To.Add(New MailboxAddress("Cy", "cy@security.test"))
        message.Subject = "Quarterly figures"
        Dim builder As New BodyBuilder()
        builder.HtmlBody = "<html><body><p>Hello <b>Bob</b></p><p>See the figures.</p></body></html>"
        If Not htmlOnly Then
            builder.TextBody = Body
            builder.Attachments.Add("notes.txt", System.Text.Encoding.ASCII.GetBytes("some notes"))
            builder.Attachments.Add("data.bin", New Byte() {1, 2, 3, 250})
        End If
        message.Body = builder.ToMessageBody()
        Dim file As String = Path.Combine(dir, If(htmlOnly, "html.eml", "in.eml"))
        message.WriteTo(file)
        Return file
    End Function

    ' Job 1 through the form: returns the .msg written.
    Private Function EmlToMsg(ByVal form As FormMain, ByVal eml As String) As String
        Dim msg As String = Path.Combine(dir, Path.GetFileNameWithoutExtension(eml) & ".msg")
        Ui.Find(Of TextBox)(form, "textBoxFromEml").Text = eml
        Ui.Files.Enqueue(msg)
        Ui.Find(Of Button)(form, "buttonConvertFromEmlToMsg").PerformClick()
        Return msg
    End Function

    ' Job 3: clicks "Convert .MSG to .EML" with "Show Source", reads the viewer's boxes, closes it.
    Private Function ShowSource(ByVal form As FormMain, ByVal msg As String) As Dictionary(Of String, String)
        Dim shown As New Dictionary(Of String, String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is FormViewMsg AndAlso f.Visible Then
                        timer.Stop()
                        shown("Title") = f.Text
                        For Each name As String In {"textBoxFrom", "textBoxTo", "textBoxSubject", "textBoxBody", "textBoxAttachments"}
                            shown(name) = Ui.Find(Of TextBox)(f, name).Text
                        Next
                        Ui.Find(Of Button)(f, "buttonClose").PerformClick()
                        Return
                    End If
                Next
            End Sub
        timer.Start()
        Ui.Find(Of TextBox)(form, "textBoxFromMsg").Text = msg
        Ui.Find(Of RadioButton)(form, "radioButtonShowSource").Checked = True
        Ui.Find(Of Button)(form, "buttonConvertFromMsgToEml").PerformClick()
        timer.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub EmlToMsgWritesAnOutlookMessage()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim file As String = EmlToMsg(form, MakeEml(False))
                    Assert.Equal({"Conversion completed"}, Ui.Messages.ToArray())
                    Using msg As New MsgReader.Outlook.Storage.Message(file)
                        Assert.Equal("ann@security.test", msg.Sender.Email)
                        Assert.Equal("Ann Sender", msg.Sender.DisplayName)
                        Assert.Equal({"bob@security.test", "cy@security.test"}, msg.Recipients.Select(Function(r) r.Email).ToArray())
                        Assert.Equal("Quarterly figures", msg.Subject)
                        Assert.Equal(Body, msg.BodyText.Replace(vbCr, "").TrimEnd())
                        Assert.Contains("<b>Bob</b>", msg.BodyHtml)
                        Dim atts = msg.Attachments.Cast(Of MsgReader.Outlook.Storage.Attachment)().ToArray()
                        Assert.Equal({"notes.txt", "data.bin"}, atts.Select(Function(a) a.FileName).ToArray())
                        Assert.Equal(New Byte() {1, 2, 3, 250}, atts(1).Data)
                    End Using
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub MsgToEmlSavesTheSameMessage()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim msg As String = EmlToMsg(form, MakeEml(False))
                    Dim eml As String = Path.Combine(dir, "back.eml")
                    Ui.Find(Of TextBox)(form, "textBoxFromMsg").Text = msg
                    Ui.Files.Enqueue(eml)
                    Ui.Find(Of Button)(form, "buttonConvertFromMsgToEml").PerformClick()
                    Assert.Equal({"Conversion completed", "Conversion completed"}, Ui.Messages.ToArray())
                    Dim back As MimeMessage = MimeMessage.Load(eml)
                    Assert.Equal("""Ann Sender"" <ann@security.test>", back.From.ToString())
                    Assert.Equal("""Bob"" <bob@security.test>, ""Cy"" <cy@security.test>", back.To.ToString())
                    Assert.Equal("Quarterly figures", back.Subject)
                    Assert.Equal(Body, back.TextBody.Replace(vbCr, "").TrimEnd())
                    Assert.Contains("<b>Bob</b>", back.HtmlBody)
                    Dim atts = back.Attachments.Cast(Of MimePart)().ToArray()
                    Assert.Equal({"notes.txt", "data.bin"}, atts.Select(Function(a) a.FileName).ToArray())
                    Using data As New MemoryStream()
                        atts(1).Content.DecodeTo(data)
                        Assert.Equal(New Byte() {1, 2, 3, 250}, data.ToArray())
                    End Using
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowSourceShowsTheFieldsAndCloses()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim shown = ShowSource(form, EmlToMsg(form, MakeEml(False)))
                    Assert.Equal("View Message", shown("Title"))
                    Assert.Equal("""Ann Sender"" <ann@security.test>", shown("textBoxFrom"))
                    Assert.Equal("""Bob"" <bob@security.test>, ""Cy"" <cy@security.test>", shown("textBoxTo"))
                    Assert.Equal("Quarterly figures", shown("textBoxSubject"))
                    Assert.Equal(Body, shown("textBoxBody").Replace(vbCr, "").TrimEnd())
                    Assert.Equal("notes.txt; data.bin; ", shown("textBoxAttachments"))
                    Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is FormViewMsg AndAlso f.Visible)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowSourceTurnsAnHtmlOnlyBodyIntoText()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim shown = ShowSource(form, EmlToMsg(form, MakeEml(True)))
                    Assert.Equal("Hello Bob" & vbCrLf & "See the figures.", shown("textBoxBody"))
                    Assert.Equal("", shown("textBoxAttachments"))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AnInvalidOrMissingFileShowsTheError()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim bad As String = Path.Combine(dir, "bad.eml")
                    File.WriteAllText(bad, "no message")
                    EmlToMsg(form, bad)
                    Ui.Find(Of TextBox)(form, "textBoxFromMsg").Text = Path.Combine(dir, "none.msg")
                    Ui.Files.Enqueue(Path.Combine(dir, "none.eml"))
                    Ui.Find(Of Button)(form, "buttonConvertFromMsgToEml").PerformClick()
                    Assert.Equal(2, Ui.Messages.Count)
                    Assert.All(Ui.Messages, Sub(m) Assert.StartsWith("The message could not be converted: ", m))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongKeyIsRefusedAndButtonsNeedAPath()
        Ui.Run(
            Sub()
                Using form As New FormMain()
                    form.Show()
                    Dim fromEml = Ui.Find(Of TextBox)(form, "textBoxFromEml")
                    Dim convert = Ui.Find(Of Button)(form, "buttonConvertFromEmlToMsg")
                    Assert.False(convert.Enabled)
                    Assert.False(Ui.Find(Of Button)(form, "buttonConvertFromMsgToEml").Enabled)
                    Ui.Find(Of TextBox)(form, "textBoxFromMsg").Text = "x.msg"
                    Assert.True(Ui.Find(Of Button)(form, "buttonConvertFromMsgToEml").Enabled)
                    fromEml.Text = Path.Combine(dir, "none.eml")
                    Assert.True(convert.Enabled)
                    Try
                        Ui.Find(Of TextBox)(form, "textBoxLicenseKey").Text = "MN110-0123456789ABCDEF0123456789AB-0000"
                        Ui.Files.Enqueue(Path.Combine(dir, "none.msg"))
                        convert.PerformClick()
                        Assert.Equal({"The license key is invalid."}, Ui.Messages.ToArray())
                        Assert.Equal(1, Ui.Files.Count)
                    Finally
                        MailBee.Global.LicenseKey = String.Empty
                    End Try
                    fromEml.Text = ""
                    Assert.False(convert.Enabled)
                End Using
            End Sub)
    End Sub

End Class
