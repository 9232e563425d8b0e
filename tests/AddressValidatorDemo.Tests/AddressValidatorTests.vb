Imports System.IO
Imports System.Reflection
Imports AddressValidatorDemo
Imports MailBee
Imports MailBee.AddressCheck
Imports MailBee.SmtpMail
Imports TestSupport
Imports Xunit

' Drives Form1 in Text File mode on data.txt in the working folder, against the mail hosts:
' user7@security.test exists, nouser gets 550, grey gets 450, nomx.test has no MX.
Public Class AddressValidatorTests
	Private Shared ReadOnly Old As String = New DateTime(2024, 1, 2, 3, 4, 5).ToString()

	Public Sub New()
		TrialKey.Ensure()
	End Sub

	' Opens Form1 on a data file of these lines (none: no file) and clicks "Load Data".
	Private Shared Function Load(ParamArray lines As String()) As Form1
		' Without a data file, Form1 builds its own default list and writes data.txt, which the
		' second half of the first test checks.
		If lines.Length = 0 Then File.Delete("data.txt") Else File.WriteAllLines("data.txt", lines)
		Dim form As New Form1()
		form.Show()
		' Turning on the report and the log fills txtReport and txtLog, and writes log.txt, which
		' the validation test reads back.
		Ui.Find(Of CheckBox)(form, "chkEnableReport").Checked = True
		Ui.Find(Of CheckBox)(form, "chkEnableLog").Checked = True
		' The same button first loads the data and is then relabelled "Start Validation". A failed
		' load leaves it as "Load Data".
		Click(form, "btnValidate")
		Return form
	End Function

	Private Shared Sub Click(form As Form1, name As String)
		Ui.Find(Of Button)(form, name).PerformClick()
	End Sub

	' Clicks "Start Validation" and returns the message that ends the run.
	Private Shared Function Validate(form As Form1) As String
		Click(form, "btnValidate")
		Return Ui.NextMessage()
	End Function

	Private Shared Function Statuses(form As Form1) As String()
		Return Ui.Find(Of ListView)(form, "lvData").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
	End Function

	Private Shared Function Text(form As Form1, name As String) As String
		Return Ui.Find(Of TextBox)(form, name).Text
	End Function

	<Fact>
	Public Sub LoadDataListsTheStoredStatusesOrTheDefaults()
		Ui.Run(Sub()
				   Dim form = Load("a@security.test|Bad|" & Old, "b@security.test|ProbablyGreylisted|" & Old)
				   Assert.Equal({"a@security.test Bad", "b@security.test ProbablyGreylisted"}, Statuses(form))
				   Assert.Equal("Start Validation", Ui.Find(Of Button)(form, "btnValidate").Text)
				   Assert.True(Ui.Find(Of Button)(form, "btnResetToGood").Enabled)

				   form = Load()
				   ' The default list holds eight addresses, and every one starts as Good.
				   Assert.Equal(8, Statuses(form).Length)
				   Assert.All(Statuses(form), Sub(s) Assert.EndsWith(" Good", s))
				   Assert.True(File.Exists("data.txt"))
			   End Sub)
	End Sub

	<Fact>
	Public Sub ValidationSetsAndSavesTheStatusesAndSparesFrozenRowsNextTime()
		Ui.Run(Sub()
				   File.Delete("log.txt")
				   ' The two grey rows show that the stored status changes the outcome. The plain
				   ' row starts from Good and a 450 gives ProbablyGreylisted. The row already at
				   ' ProbablyGreylisted ends as ProbablyBad.
				   Dim form = Load("user7@security.test", "nouser@security.test", "grey@security.test",
					   "grey@security.test|ProbablyGreylisted|" & Old, "someone@nomx.test", "other@nomx.test|ProbablyBad|" & Old,
					   "invalid@address", "ignore-me@domain.com", "trusted-user@company.com|ProbablyBad|" & Old, "gone@security.test|Bad|" & Old)
				   Assert.Equal("Finished", Validate(form))
				   Dim expected = {"user7@security.test Good", "nouser@security.test Bad", "grey@security.test ProbablyGreylisted",
					   "grey@security.test ProbablyBad", "someone@nomx.test ProbablyBad", "other@nomx.test Bad", "invalid@address Bad",
					   "ignore-me@domain.com Bad", "trusted-user@company.com Good", "gone@security.test Bad"}
				   Assert.Equal(expected, Statuses(form))
				   ' Each saved line is "address|status|time". Only the first two fields are
				   ' compared, because the time changes on each run.
				   Assert.Equal(expected, File.ReadAllLines("data.txt").Select(Function(l) String.Join(" ", l.Split("|"c).Take(2))))
				   Dim report = Text(form, "txtReport")
				   Assert.Contains("*** Verification started ***", report)
				   Assert.Contains("nouser@security.test status determined as Bad.", report)
				   Assert.Contains("ignore-me@domain.com found on the blacklist.", report)
				   Assert.Contains("gone@security.test is Bad. Skip it.", report)
				   Assert.Contains("C: RCPT TO:<grey@security.test>", Text(form, "txtLog"))
				   Assert.Contains("RCPT TO:<user7@security.test>", File.ReadAllText("log.txt"))

				   ' In the second run, the rows checked in the first run are still inside their
				   ' retry interval, so they are skipped and every status stays the same.
				   Assert.Equal("Finished", Validate(form))
				   report = Text(form, "txtReport")
				   Assert.Contains("grey@security.test gets some sleep during retry interval.", report)
				   Assert.Contains("someone@nomx.test gets some sleep during retry interval.", report)
				   Assert.Equal(expected, Statuses(form))
			   End Sub)
	End Sub

	<Fact>
	Public Sub AbortStopsTheRunAndSavesTheStatusesReached()
		Ui.Run(Sub()
				   ' Three hundred identical rows on a single thread leave most rows unchecked
				   ' when Abort is clicked. The saved file therefore holds both Bad rows and
				   ' untouched Good rows.
				   Dim form = Load(Enumerable.Repeat("nouser@security.test", 300).ToArray())
				   Ui.Find(Of TextBox)(form, "txtMaxThreadCount").Text = "1"
				   Click(form, "btnValidate")
				   Ui.WaitUntil(Function() Statuses(form).Contains("nouser@security.test Bad"))
				   Click(form, "btnAbort")
				   Assert.Equal("Aborted", Ui.NextMessage())
				   Dim saved = File.ReadAllLines("data.txt")
				   Assert.Equal(300, saved.Length)
				   Assert.Contains(saved, Function(l) l.StartsWith("nouser@security.test|Bad|"))
				   Assert.Contains(saved, Function(l) l.StartsWith("nouser@security.test|Good|"))
			   End Sub)
	End Sub

	<Fact>
	Public Sub SetAllGoodResetsEveryStatusAndSaves()
		Ui.Run(Sub()
				   Dim form = Load("a@security.test|Bad|" & Old, "b@security.test|ProbablyBad|" & Old, "c@security.test|ProbablyGreylisted|" & Old)
				   ' Resetting rewrites only the status field, and each stored time is kept as it
				   ' was.
				   Click(form, "btnResetToGood")
				   Assert.Equal({"a@security.test Good", "b@security.test Good", "c@security.test Good"}, Statuses(form))
				   Assert.Equal({"a@security.test|Good|" & Old, "b@security.test|Good|" & Old, "c@security.test|Good|" & Old}, File.ReadAllLines("data.txt"))
			   End Sub)
	End Sub

	<Fact>
	Public Sub BadThreadCountsAndAMissingSqlServerGiveTheirMessages()
		Ui.Run(Sub()
				   Dim form = Load("user7@security.test")
				   ' Zero is rejected with a message, and the run does not start.
				   Ui.Find(Of TextBox)(form, "txtMaxThreadCount").Text = "0"
				   Click(form, "btnValidate")
				   Assert.StartsWith("MaxThreadCount must be -1", Ui.Messages.Last())
				   ' Not a number: the message, then the run goes on with -1.
				   Ui.Find(Of TextBox)(form, "txtMaxThreadCount").Text = "many"
				   Click(form, "btnValidate")
				   Assert.Equal("Max thread count must be a number.", Ui.Messages.Last())
				   Assert.Equal("Finished", Ui.NextMessage())

				   ' The SQL source is selected with no server to reach. The load fails, leaves
				   ' the list empty and keeps the button at "Load Data".
				   Ui.Find(Of RadioButton)(form, "radioSql").Checked = True
				   Click(form, "btnValidate")
				   ' The SqlException's message as Mono's client words it.
				   Assert.StartsWith("Snix_Connect", Ui.Messages.Last())
				   Assert.Empty(Statuses(form))
				   Assert.Equal("Load Data", Ui.Find(Of Button)(form, "btnValidate").Text)
			   End Sub)
	End Sub

	' The Verifying handler: lists ignore case, "*@domain" covers a domain, the blacklist wins, a
	' whitelisted Good row keeps its time, a retry interval that has passed lets the row be checked.
	<Fact>
	Public Sub ListsAndRetryIntervalDecideWhichRowsAreChecked()
		Ui.Run(Sub()
				   Dim form = Load("Someone@Skip-Whole-Domain.com", "both@trusted.domain", "old@trusted.domain|ProbablyBad|" & Old,
					   "kept@trusted.domain|Good|" & Old, "late@nomx.test|ProbablyBad|" & DateTime.Now.AddMinutes(-3).ToString())
				   Ui.Find(Of TextBox)(form, "txtBlacklist").Text &= ",both@trusted.domain"
				   Assert.Equal("Finished", Validate(form))
				   Assert.Equal({"Someone@Skip-Whole-Domain.com Bad", "both@trusted.domain Bad", "old@trusted.domain Good",
					   "kept@trusted.domain Good", "late@nomx.test Bad"}, Statuses(form))
				   Assert.Contains("kept@trusted.domain|Good|" & Old, File.ReadAllLines("data.txt"))
				   Assert.Contains("late@nomx.test is subject to address check.", Text(form, "txtReport"))
			   End Sub)
	End Sub

	' A reply of "" stands for a failure without a negative SMTP reply (e.g. a timeout).
	<Theory>
	<InlineData("ProbablyBad", "OK", "", "Good")>
	<InlineData("ProbablyGreylisted", "RegexCheck", "", "Bad")>
	<InlineData("Good", "DnsQuery", "", "ProbablyBad")>
	<InlineData("ProbablyGreylisted", "SmtpConnection", "", "ProbablyBad")>
	<InlineData("ProbablyBad", "SmtpConnection", "", "Bad")>
	<InlineData("ProbablyGreylisted", "SendAttempt", "550", "Bad")>
	<InlineData("Good", "SendAttempt", "450", "ProbablyGreylisted")>
	<InlineData("Good", "SendAttempt", "", "ProbablyBad")>
	<InlineData("ProbablyGreylisted", "SendAttempt", "", "ProbablyBad")>
	<InlineData("ProbablyBad", "SendAttempt", "450", "Bad")>
	Public Sub ReasonAnalyzerMovesTheStatus(previous As String, level As String, reply As String, expected As String)
		' The default reason is a connection failure that carries no SMTP reply code.
		Dim reason As MailBeeException = New MailBeeConnectionException("No answer.", Nothing)
		If reply <> "" Then
			' The exception is built through its non-public constructor that takes one string. The
			' reply code leads the text, for example "550 refused".
			reason = CType(Activator.CreateInstance(GetType(MailBeeSmtpNegativeResponseException), BindingFlags.NonPublic Or BindingFlags.Instance,
				Nothing, {reply & " refused"}, Nothing), MailBeeException)
		End If
		' The InlineData arguments are strings, so the previous status and the level are parsed
		' from their enum names.
		Dim status = ReasonAnalyzer.GetNewStatus([Enum].Parse(GetType(AddressStatus), previous),
			[Enum].Parse(GetType(AddressValidationLevel), level), reason)
		Assert.Equal(expected, status.ToString())
	End Sub
End Class
