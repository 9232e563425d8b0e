Imports TestSupport
Imports Xunit

Public Class ImapDemoTests
    Public Sub New()
        TrialKey.Ensure()
    End Sub

    ' Fills the account boxes (server left empty), clicks "Display Last Message", returns the five boxes.
    Private Shared Function ShowLast(form As FormMain, password As String, Optional secure As Boolean = False) As String()
        Ui.Find(Of TextBox)(form, "textBoxImapUserName").Text = User
        Ui.Find(Of TextBox)(form, "textBoxImapPassword").Text = password
        Ui.Find(Of CheckBox)(form, "checkBoxTrySecureAuth").Checked = secure
        Ui.Find(Of Button)(form, "buttonLastMessage").PerformClick()
        Return {"textBoxFrom", "textBoxTo", "textBoxSubject", "textBoxBody", "textBoxAttachments"}.
            Select(Function(n) Ui.Find(Of TextBox)(form, n).Text).ToArray()
    End Function

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ShowsTheLastInboxMessage(secure As Boolean)
        Ui.Run(
            Sub()
                Fill(Message("First"), Message("Second", "notes.txt"))
                Using form As New FormMain()
                    form.Show()
                    Assert.Equal({"""Ann"" <ann@security.test>", User, "Second", "Body of Second", "notes.txt; "}, ShowLast(form, "secret", secure))
                    Assert.Equal("localhost", Ui.Find(Of TextBox)(form, "textBoxImapServer").Text)
                    Assert.Empty(Ui.Messages)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AnEmptyInboxSaysSo()
        Ui.Run(
            Sub()
                Fill()
                Using form As New FormMain()
                    form.Show()
                    Assert.Equal({"", "", "", "", ""}, ShowLast(form, "secret"))
                    Assert.Equal({"Inbox is empty"}, Ui.Messages)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AWrongPasswordShowsTheError()
        Ui.Run(
            Sub()
                Fill(Message("Kept"))
                Using form As New FormMain()
                    form.Show()
                    Assert.Equal({"", "", "", "", ""}, ShowLast(form, "wrong"))
                    Assert.Equal(1, Ui.Messages.Count)
                    Assert.Contains("Authentication failed", Ui.Messages(0))
                End Using
            End Sub)
    End Sub
End Class
