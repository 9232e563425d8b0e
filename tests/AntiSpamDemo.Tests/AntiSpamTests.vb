Imports TestSupport
Imports Xunit

Public Class AntiSpamTests
    Public Sub New()
        TrialKey.Ensure()
    End Sub

    Private Shared Function Open() As fMain
        Dim f As New fMain()
        f.Show()
        Return f
    End Function

    Private Shared Function Rows(f As fMain) As ListView.ListViewItemCollection
        Return Ui.Find(Of ListView)(f, "lvMessages").Items
    End Function

    Private Shared Function Column(f As fMain, index As Integer) As String()
        Return Rows(f).Cast(Of ListViewItem)().Select(Function(r) r.SubItems(index).Text).ToArray()
    End Function

    Private Shared Sub Click(f As fMain, button As String)
        Ui.Find(Of Button)(f, button).PerformClick()
        Ui.WaitUntil(Function() Ui.Find(Of Button)(f, "bLoadMessages").Enabled)
    End Sub

    Private Shared Sub Account(f As fMain, tab As Integer, Optional password As String = "secret")
        Ui.Find(Of TabControl)(f, "tcSrcSelector").SelectedIndex = tab
        Ui.Find(Of TextBox)(f, If(tab = 1, "tbImapServerName", "tbPop3ServerName")).Text = "localhost"
        Ui.Find(Of TextBox)(f, If(tab = 1, "tbImapLogin", "tbPop3Login")).Text = User
        Ui.Find(Of TextBox)(f, If(tab = 1, "tbImapPassword", "tbPop3Password")).Text = password
    End Sub

    Private Shared Sub LoadFrom(f As fMain, tab As Integer)
        Account(f, tab)
        Click(f, "bLoadMessages")
    End Sub

    Private Shared Function Trained(folder As String) As fMain
        Dim f As fMain = Open()
        Ui.Find(Of TextBox)(f, "tbLocalFolder").Text = folder
        Click(f, "bLoadMessages")
        Click(f, "bMarkAllAsNotSpam")
        For Each r As ListViewItem In Rows(f)
            r.Selected = IsSpam(r.SubItems(6).Text)
        Next
        Click(f, "bMarkSelectedAsSpam")
        Return f
    End Function

    Private Shared Sub AssertSeparated(f As fMain)
        For Each r As ListViewItem In Rows(f)
            Assert.Equal(If(IsSpam(r.SubItems(6).Text), "Spam", "Not spam"), r.SubItems(2).Text)
        Next
    End Sub

    <Fact>
    Public Sub LoadsTheLastFilesOfTheLocalFolderAsUnsure()
        Ui.Run(
            Sub()
                Dim folder As String = MakeEmlFolder()
                Dim f As fMain = Open()
                Ui.Find(Of TextBox)(f, "tbLocalFolder").Text = folder
                Ui.Find(Of NumericUpDown)(f, "nudMaxMsgCount").Value = 5
                Click(f, "bLoadMessages")
                Dim lastFive = Directory.GetFiles(folder, "*.EML").Skip(7).Select(Function(p) MimeKit.MimeMessage.Load(p).Subject)
                Assert.Equal({"1", "2", "3", "4", "5"}, Column(f, 0))
                Assert.All(Column(f, 1), Sub(s) Assert.Equal("50", s))
                Assert.All(Column(f, 2), Sub(s) Assert.Equal("Unsure", s))
                Assert.Equal(lastFive, Column(f, 6))
                Assert.Contains(Column(f, 4)(0), {"deals@promo.test", "anna@security.test"})
                Assert.All(Column(f, 5), Sub(s) Assert.Equal(User, s))
                Assert.Equal("", Ui.Find(Of Label)(f, "lStatus").Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub LoadsTheChosenImapFolderAndThePop3Mailbox()
        Ui.Run(
            Sub()
                Dim folder As String = MakeEmlFolder()
                FillImapFolder("AntiSpamVB", folder)
                FillImapFolder("INBOX", folder)
                Dim f As fMain = Open()
                Ui.Find(Of TextBox)(f, "tbImapFolderName").Text = "AntiSpamVB"
                Ui.Find(Of NumericUpDown)(f, "nudMaxMsgCount").Value = 10
                LoadFrom(f, 1)
                Assert.Equal(Subjects.Skip(2), Column(f, 6))
                Assert.All(Column(f, 2), Sub(s) Assert.Equal("Unsure", s))
                Assert.Equal("deals@promo.test", Column(f, 4)(0))
                Assert.Equal("", Ui.Find(Of Label)(f, "lStatus").Text)
                LoadFrom(f, 2)
                Assert.Equal(Subjects.Skip(2), Column(f, 6))
                Assert.Equal(Enumerable.Range(1, 10).Select(Function(n) n.ToString()), Column(f, 0))
                Assert.All(Column(f, 2), Sub(s) Assert.Equal("Unsure", s))
                Assert.Empty(Ui.Messages)
            End Sub)
    End Sub

    <Fact>
    Public Sub SelectFolderFromListPutsThePickedNameIntoTheFolderBox()
        Ui.Run(
            Sub()
                FillImapFolder("AntiSpamVB", MakeEmlFolder())
                Dim f As fMain = Open()
                Dim listed As String() = Nothing
                WhenShown(Of fSelectImapFolder)(
                    Sub(d)
                        listed = d.lbImapFolderList.Items.Cast(Of String)().ToArray()
                        d.lbImapFolderList.SelectedIndex = Array.IndexOf(listed, "AntiSpamVB")
                    End Sub)
                Account(f, 1)
                Ui.Find(Of Button)(f, "bListImapFolders").PerformClick()
                Ui.WaitUntil(Function() Ui.Find(Of TextBox)(f, "tbImapFolderName").Text = "AntiSpamVB")
                Assert.Superset(New HashSet(Of String)({"INBOX", "Spam", "Archive", "AntiSpamVB"}), New HashSet(Of String)(listed))
            End Sub)
    End Sub

    <Fact>
    Public Sub TrainingFillsYouSayAndRefilterTellsSpamFromNotSpam()
        Ui.Run(
            Sub()
                Dim f As fMain = Open()
                Ui.Find(Of TextBox)(f, "tbLocalFolder").Text = MakeEmlFolder()
                Click(f, "bLoadMessages")
                Click(f, "bMarkAllAsNotSpam")
                Assert.All(Column(f, 3), Sub(s) Assert.Equal("Not spam", s))
                Assert.Equal("Unsaved changes", Ui.Find(Of Label)(f, "lDatabaseStatus").Text)
                For Each r As ListViewItem In Rows(f)
                    r.Selected = IsSpam(r.SubItems(6).Text)
                Next
                Click(f, "bMarkSelectedAsSpam")
                For Each r As ListViewItem In Rows(f)
                    Assert.Equal(If(IsSpam(r.SubItems(6).Text), "Spam", "Not spam"), r.SubItems(3).Text)
                Next
                Click(f, "bRefilter")
                AssertSeparated(f)
                Assert.All(Column(f, 3), Sub(s) Assert.Equal("", s))
            End Sub)
    End Sub

    <Fact>
    Public Sub SavedDatabaseGivesTheSameOutcomesAfterARestart()
        Ui.Run(
            Sub()
                Dim db As String = Path.Combine(Path.GetTempPath(), "antispam-db-" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(db)
                Dim f As fMain = Open()
                Ui.Find(Of TextBox)(f, "tbDatabaseFolder").Text = db
                Click(f, "bSaveDatabase")
                Click(f, "bLoadDatabase")
                Assert.Equal({"Nothing trained yet.", "No database files found."}, Ui.Messages)
                f.Close()
                Dim emls As String = MakeEmlFolder()
                f = Trained(emls)
                Ui.Find(Of TextBox)(f, "tbDatabaseFolder").Text = db & "\"
                Click(f, "bSaveDatabase")
                Ui.WaitUntil(Function() Ui.Find(Of Label)(f, "lDatabaseStatus").Text = "Database saved")
                Assert.True(File.Exists(Path.Combine(db, "spam.dat")) AndAlso File.Exists(Path.Combine(db, "nonspam.dat")))
                f.Close()
                f = Open()
                Ui.Find(Of TextBox)(f, "tbDatabaseFolder").Text = db
                Click(f, "bLoadDatabase")
                Ui.WaitUntil(Function() Ui.Find(Of Label)(f, "lDatabaseStatus").Text = "Database loaded")
                Ui.Find(Of TextBox)(f, "tbLocalFolder").Text = emls
                Click(f, "bLoadMessages")
                AssertSeparated(f)
                Assert.Equal(2, Ui.Messages.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongImapPasswordOpensTheErrorReportWithTheLog()
        Ui.Run(
            Sub()
                Dim report As String = Nothing
                WhenShown(Of fErrorReport)(Sub(d) report = d.tbReport.Text)
                Dim f As fMain = Open()
                Account(f, 1, "wrong")
                Click(f, "bLoadMessages")
                Ui.WaitUntil(Function() report IsNot Nothing)
                Assert.Contains(vbCrLf & vbCrLf & "Last 4KB of the log file follows:" & vbCrLf, report)
                Assert.Contains("NO [AUTHENTICATIONFAILED]", report.Substring(report.IndexOf("follows:")))
                Assert.Equal(0, Rows(f).Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensAndClosingWithUnsavedTrainingAsksFirst()
        Ui.Run(
            Sub()
                Dim title As String = Nothing
                WhenShown(Of fHelp)(Sub(d) title = d.Text)
                Dim f As fMain = Trained(MakeEmlFolder())
                Ui.Find(Of Button)(f, "bHelp").PerformClick()
                Assert.Equal("Usage", title)
                Ui.Answers.Enqueue(DialogResult.No)
                f.Close()
                Assert.Equal("Discard the training results and exit without saving?" & vbCrLf & "Click 'No' to return and save the database.", Ui.Messages.Last())
                Assert.True(f.Visible)
                Ui.Answers.Enqueue(DialogResult.Yes)
                f.Close()
                Assert.True(f.IsDisposed)
                Assert.Equal(2, Ui.Messages.Count)
            End Sub)
    End Sub
End Class
