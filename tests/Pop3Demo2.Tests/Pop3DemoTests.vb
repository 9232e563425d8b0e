Imports System.Reflection
Imports TestSupport
Imports Xunit

Public Class Pop3DemoTests
    Public Sub New()
        TrialKey.Ensure()
    End Sub

    Private Shared Function Open() As FormMain
        Dim form As New FormMain()
        form.Show()
        Ui.Find(Of TextBox)(form, "textBoxPop3User").Text = User
        Ui.Find(Of TextBox)(form, "textBoxPop3Password").Text = "secret"
        Return form
    End Function

    Private Shared Sub WaitForStatus(form As FormMain, status As String)
        Ui.WaitUntil(Function() Ui.Find(Of Label)(form, "labelStatus").Text = status)
    End Sub

    ' Clicks "Get List of Messages" and waits for the list.
    Private Shared Function List(form As FormMain, newerFirst As Boolean) As ListView
        Ui.Find(Of CheckBox)(form, "checkBoxNewerFirst").Checked = newerFirst
        Ui.Find(Of Button)(form, "buttonGetMailList").PerformClick()
        WaitForStatus(form, "Completed successfully")
        Return Ui.Find(Of ListView)(form, "listViewMsgs")
    End Function

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ListsTheHeaders(newerFirst As Boolean)
        Ui.Run(
            Sub()
                Fill(Message("Older"), Message("Newer", "notes.txt"))
                Using form As FormMain = Open()
                    Dim rows = List(form, newerFirst).Items.Cast(Of ListViewItem)().ToArray()
                    Assert.Equal(If(newerFirst, {"Newer", "Older"}, {"Older", "Newer"}), rows.Select(Function(r) r.SubItems(3).Text))
                    Assert.Equal(If(newerFirst, {0, -1}, {-1, 0}), rows.Select(Function(r) r.StateImageIndex))
                    Dim row As ListViewItem = rows(0)
                    Assert.Equal({"""Ann"" <ann@security.test>", User}, {row.SubItems(1).Text, row.SubItems(2).Text})
                    Assert.Equal(New DateTime(2026, 12, 1, 10, 0, 0, DateTimeKind.Utc).ToLocalTime().ToString(), row.SubItems(4).Text)
                    Assert.InRange(Integer.Parse(row.SubItems(5).Text), 200, 2000)
                    Assert.Equal("localhost", Ui.Find(Of TextBox)(form, "textBoxPop3Server").Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheWholeMessage()
        Ui.Run(
            Sub()
                Fill(Message("Older"), Message("Newer", "notes.txt"))
                Using form As FormMain = Open()
                    Dim view As ListView = List(form, True)
                    view.Items(0).Selected = True
                    GetType(ListView).GetMethod("OnItemActivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {EventArgs.Empty})
                    Dim viewer As Form = Nothing
                    Ui.WaitUntil(Function()
                                     viewer = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is FormViewMsg AndAlso f.Visible)
                                     Return viewer IsNot Nothing
                                 End Function)
                    Dim shown = {"textBoxFrom", "textBoxSubject", "textBoxBody", "textBoxAttachments"}.Select(Function(n) Ui.Find(Of TextBox)(viewer, n).Text).ToArray()
                    viewer.Invoke(New MethodInvoker(AddressOf viewer.Close))
                    Assert.Equal({"""Ann"" <ann@security.test>", "Newer", "Body of Newer", "notes.txt; "}, shown)
                    WaitForStatus(form, "Completed successfully")
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AbortAndCloseClosesTheForm()
        Ui.Run(
            Sub()
                Fill(Message("Only"))
                Using form As FormMain = Open()
                    List(form, False)
                    Ui.Find(Of Button)(form, "buttonAbortAndClose").PerformClick()
                    Assert.True(form.IsDisposed)
                    Assert.Empty(Ui.Messages)
                End Using
            End Sub)
    End Sub
End Class
