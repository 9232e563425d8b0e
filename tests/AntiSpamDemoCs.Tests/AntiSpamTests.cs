/*
 * Drives the AntiSpam demo's main form from xUnit tests by setting its text boxes and clicking its
 * buttons, then checks the list view columns, the status labels and the messages that Ui records.
 * Each test builds its mail from MakeEmlFolder: twelve generated files in a new temp folder,
 * alternating between spam-like and normal, that FillImapFolder can also copy into an IMAP folder
 * on the local server. Click waits until bLoadMessages is enabled again, so each assertion runs
 * only after the form's work for that click is done. Trained builds on Click to return a form
 * whose training marks spam-like subjects as Spam and the rest as Not spam. WhenShown must be set
 * up before the click that opens a dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MailKit;
using MailKit.Net.Imap;
using MimeKit;
using TestSupport;
using Xunit;
using Main = AntiSpamDemo.fMain;

public class AntiSpamTests
{
	/// <summary>
	/// The mailbox the tests log in to over IMAP and POP3, and the To address of every generated
	/// message.
	/// </summary>
	const string User = "user6@security.test";
	// Even numbers are spam-like, odd ones not.
	static readonly string[] Subjects = {
		"Cheap pills online, huge discount", "Minutes of the project meeting",
		"You won the lottery, claim your prize", "Quarterly report draft for review",
		"Casino bonus: free spins today", "Lunch on Friday?",
		"Make money fast from home", "Code review of the parser branch",
		"Replica watches at the lowest price", "Holiday schedule for December",
		"Claim your free gift card now", "Server maintenance window on Sunday" };

	public AntiSpamTests() { TrialKey.Ensure(); }

	/// <summary>
	/// Spam-ness comes from the subject's position in Subjects: "Lunch on Friday?" has index 5,
	/// which is odd, so it is not spam. A subject missing from the array gives -1, and -1 % 2 is
	/// -1, so it also counts as not spam.
	/// </summary>
	static bool IsSpam(string subject) { return Array.IndexOf(Subjects, subject) % 2 == 0; }

	static string MakeEmlFolder()
	{
		string folder = Path.Combine(Path.GetTempPath(), "antispam-cs-" + Guid.NewGuid().ToString("N"));
		Directory.CreateDirectory(folder);
		// An even i gives the spam sender and body, matching the even Subjects entries, so IsSpam
		// on a subject agrees with the file's content. The zero-padded names msg01 to msg12 sort
		// by name in the order they were written.
		for (int i = 0; i < 12; i++)
		{
			bool spam = i % 2 == 0;
			var m = new MimeMessage();
			m.From.Add(MailboxAddress.Parse(spam ? "deals@promo.test" : "anna@security.test"));
			m.To.Add(MailboxAddress.Parse(User));
			m.Subject = Subjects[i];
			m.Body = new TextPart("plain") { Text = spam
				? "Click here to buy cheap pills and win money at our casino! Claim your free prize now, limited offer, act fast, best price guaranteed."
				: "Hi team, here are the notes from our project meeting. Please review the report before Friday and send comments. Regards, Anna" };
			// The program looks for "*.EML", which Mono matches case-sensitively.
			m.WriteTo(Path.Combine(folder, string.Format("msg{0:00}.EML", i + 1)));
		}
		return folder;
	}

	// Empties the IMAP folder of user6 (created when missing) and appends the files in name order.
	static void FillImapFolder(string name, string emlFolder)
	{
		using (var client = new ImapClient())
		{
			// Accepts any certificate, although this port-143 connection uses no TLS.
			client.ServerCertificateValidationCallback = (s, c, ch, e) => true;
			client.Connect("localhost", 143, MailKit.Security.SecureSocketOptions.None);
			client.Authenticate(User, "secret");
			IMailFolder folder;
			// A missing folder is created as a message folder under the first personal namespace.
			try { folder = client.GetFolder(name); }
			catch (FolderNotFoundException) { folder = client.GetFolder(client.PersonalNamespaces[0]).Create(name, true); }
			folder.Open(FolderAccess.ReadWrite);
			if (folder.Count > 0)
			{
				// Every message is flagged Deleted and then expunged, so a rerun starts again from
				// exactly the appended files.
				folder.AddFlags(UniqueIdRange.All, MessageFlags.Deleted, true);
				folder.Expunge();
			}
			// Appending in name order puts msg01 first and msg12 last, so the newest messages are
			// the last subjects.
			foreach (string f in Directory.GetFiles(emlFolder).OrderBy(n => n))
				folder.Append(MimeMessage.Load(f));
			client.Disconnect(true);
		}
	}

	// Runs act on the first shown form of type T, then closes that form with OK.
	static void WhenShown<T>(Action<T> act) where T : Form
	{
		// The Forms timer ticks on the UI thread's message loop, so it can find and act on a
		// dialog opened by a later click. It has to be started before that click.
		var timer = new Timer { Interval = 50 };
		timer.Tick += (s, e) =>
		{
			T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
			if (form == null)
				return;
			// Stopping before act means act runs only once, for the first visible form found.
			timer.Stop();
			act(form);
			// Setting DialogResult closes a form that was shown with ShowDialog.
			form.DialogResult = DialogResult.OK;
		};
		timer.Start();
	}

	static Main Open() { var f = new Main(); f.Show(); return f; }
	static T Get<T>(Main f, string name) { return Ui.Find<T>(f, name); }
	static IEnumerable<ListViewItem> Rows(Main f) { return Get<ListView>(f, "lvMessages").Items.Cast<ListViewItem>(); }
	/// <summary>
	/// From the assertions, column 0 is the row number, 2 the filter outcome, 3 the training mark,
	/// 4 the sender, 5 the recipient and 6 the subject.
	/// </summary>
	static string[] Column(Main f, int i) { return Rows(f).Select(r => r.SubItems[i].Text).ToArray(); }

	static void Click(Main f, string button)
	{
		Get<Button>(f, button).PerformClick();
		Ui.WaitUntil(() => Get<Button>(f, "bLoadMessages").Enabled);
	}

	/// <summary>
	/// Tab 1 fills the IMAP boxes, and any other tab fills the POP3 boxes.
	/// </summary>
	static void Account(Main f, int tab, string password = "secret")
	{
		Get<TabControl>(f, "tcSrcSelector").SelectedIndex = tab;
		Get<TextBox>(f, tab == 1 ? "tbImapServerName" : "tbPop3ServerName").Text = "localhost";
		Get<TextBox>(f, tab == 1 ? "tbImapLogin" : "tbPop3Login").Text = User;
		Get<TextBox>(f, tab == 1 ? "tbImapPassword" : "tbPop3Password").Text = password;
	}

	static Main Trained(string folder)
	{
		Main f = Open();
		Get<TextBox>(f, "tbLocalFolder").Text = folder;
		Click(f, "bLoadMessages");
		Click(f, "bMarkAllAsNotSpam");
		foreach (ListViewItem r in Rows(f))
			r.Selected = IsSpam(r.SubItems[6].Text);
		Click(f, "bMarkSelectedAsSpam");
		return f;
	}

	static void AssertSeparated(Main f)
	{
		foreach (ListViewItem r in Rows(f))
			Assert.Equal(IsSpam(r.SubItems[6].Text) ? "Spam" : "Not spam", r.SubItems[2].Text);
	}

	[Fact]
	public void LoadsTheLastFilesOfTheLocalFolderAsUnsure()
	{
		Ui.Run(() =>
		{
			string folder = MakeEmlFolder();
			Main f = Open();
			Get<TextBox>(f, "tbLocalFolder").Text = folder;
			Get<NumericUpDown>(f, "nudMaxMsgCount").Value = 5;
			Click(f, "bLoadMessages");
			Assert.Equal(new[] { "1", "2", "3", "4", "5" }, Column(f, 0));
			Assert.All(Column(f, 1), s => Assert.Equal("50", s));
			Assert.All(Column(f, 2), s => Assert.Equal("Unsure", s));
			// With 12 files and a limit of 5, the rows are the last five files, msg08 to msg12,
			// which Skip(7) picks.
			Assert.Equal(Directory.GetFiles(folder, "*.EML").Skip(7).Select(p => MimeMessage.Load(p).Subject), Column(f, 6));
			Assert.Contains(Column(f, 4)[0], new[] { "deals@promo.test", "anna@security.test" });
			Assert.All(Column(f, 5), s => Assert.Equal(User, s));
			Assert.Equal("", Get<Label>(f, "lStatus").Text);
		});
	}

	[Fact]
	public void LoadsTheChosenImapFolderAndThePop3Mailbox()
	{
		Ui.Run(() =>
		{
			string folder = MakeEmlFolder();
			FillImapFolder("AntiSpamCS", folder);
			// INBOX gets the same twelve messages for the POP3 half of the test.
			FillImapFolder("INBOX", folder);
			Main f = Open();
			Get<TextBox>(f, "tbImapFolderName").Text = "AntiSpamCS";
			Get<NumericUpDown>(f, "nudMaxMsgCount").Value = 10;
			Account(f, 1);
			Click(f, "bLoadMessages");
			// A limit of 10 out of 12 messages drops the first two, so the subjects from index 2
			// onward are expected.
			Assert.Equal(Subjects.Skip(2), Column(f, 6));
			Assert.All(Column(f, 2), s => Assert.Equal("Unsure", s));
			// The first row's subject has index 2, which is even, so its sender is the spam
			// address.
			Assert.Equal("deals@promo.test", Column(f, 4)[0]);
			Account(f, 2);
			Click(f, "bLoadMessages");
			Assert.Equal(Subjects.Skip(2), Column(f, 6));
			Assert.Equal(Enumerable.Range(1, 10).Select(n => n.ToString()), Column(f, 0));
			Assert.All(Column(f, 2), s => Assert.Equal("Unsure", s));
			// Neither load may show a message box.
			Assert.Empty(Ui.Messages);
		});
	}

	[Fact]
	public void SelectFolderFromListPutsThePickedNameIntoTheFolderBox()
	{
		Ui.Run(() =>
		{
			FillImapFolder("AntiSpamCS", MakeEmlFolder());
			Main f = Open();
			string[] listed = null;
			// Picks AntiSpamCS in the dialog that bListImapFolders opens, and keeps the whole list
			// for the final check.
			WhenShown<fSelectImapFolder>(d =>
			{
				listed = d.lbImapFolderList.Items.Cast<string>().ToArray();
				d.lbImapFolderList.SelectedIndex = Array.IndexOf(listed, "AntiSpamCS");
			});
			Account(f, 1);
			Get<Button>(f, "bListImapFolders").PerformClick();
			Ui.WaitUntil(() => Get<TextBox>(f, "tbImapFolderName").Text == "AntiSpamCS");
			// A superset check, because the server may list other folders too.
			Assert.Superset(new HashSet<string> { "INBOX", "Spam", "Archive", "AntiSpamCS" }, new HashSet<string>(listed));
		});
	}

	[Fact]
	public void TrainingFillsYouSayAndRefilterTellsSpamFromNotSpam()
	{
		Ui.Run(() =>
		{
			Main f = Open();
			Get<TextBox>(f, "tbLocalFolder").Text = MakeEmlFolder();
			Click(f, "bLoadMessages");
			Click(f, "bMarkAllAsNotSpam");
			Assert.All(Column(f, 3), s => Assert.Equal("Not spam", s));
			Assert.Equal("Unsaved changes", Get<Label>(f, "lDatabaseStatus").Text);
			foreach (ListViewItem r in Rows(f))
				r.Selected = IsSpam(r.SubItems[6].Text);
			Click(f, "bMarkSelectedAsSpam");
			foreach (ListViewItem r in Rows(f))
				Assert.Equal(IsSpam(r.SubItems[6].Text) ? "Spam" : "Not spam", r.SubItems[3].Text);
			Click(f, "bRefilter");
			AssertSeparated(f);
			// Refiltering clears the training column while the outcome column keeps the learnt
			// split.
			Assert.All(Column(f, 3), s => Assert.Equal("", s));
		});
	}

	[Fact]
	public void SavedDatabaseGivesTheSameOutcomesAfterARestart()
	{
		Ui.Run(() =>
		{
			string db = Path.Combine(Path.GetTempPath(), "antispam-db-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(db);
			Main f = Open();
			Get<TextBox>(f, "tbDatabaseFolder").Text = db;
			Click(f, "bSaveDatabase");
			Click(f, "bLoadDatabase");
			// With nothing trained, saving and loading each report their own message.
			Assert.Equal(new[] { "Nothing trained yet.", "No database files found." }, Ui.Messages);
			f.Close();
			string emls = MakeEmlFolder();
			f = Trained(emls);
			// The path ends with a backslash, yet the files must still appear in db, as the
			// File.Exists check confirms.
			Get<TextBox>(f, "tbDatabaseFolder").Text = db + "\\";
			Click(f, "bSaveDatabase");
			Ui.WaitUntil(() => Get<Label>(f, "lDatabaseStatus").Text == "Database saved");
			Assert.True(File.Exists(Path.Combine(db, "spam.dat")) && File.Exists(Path.Combine(db, "nonspam.dat")));
			f.Close();
			f = Open();
			Get<TextBox>(f, "tbDatabaseFolder").Text = db;
			Click(f, "bLoadDatabase");
			Ui.WaitUntil(() => Get<Label>(f, "lDatabaseStatus").Text == "Database loaded");
			Get<TextBox>(f, "tbLocalFolder").Text = emls;
			Click(f, "bLoadMessages");
			AssertSeparated(f);
			// Only the two messages from the start of the test, so the reload and filtering raise
			// none.
			Assert.Equal(2, Ui.Messages.Count);
		});
	}

	[Fact]
	public void WrongImapPasswordOpensTheErrorReportWithTheLog()
	{
		Ui.Run(() =>
		{
			string report = null;
			// Set up before the failing load, so the report dialog is read and closed as soon as
			// it appears.
			WhenShown<fErrorReport>(d => report = d.tbReport.Text);
			Main f = Open();
			Account(f, 1, "wrong");
			Click(f, "bLoadMessages");
			Ui.WaitUntil(() => report != null);
			Assert.Contains("\r\n\r\nLast 4KB of the log file follows:\r\n", report);
			// The server's refusal must appear in the log part of the report, after its header.
			Assert.Contains("NO [AUTHENTICATIONFAILED]", report.Substring(report.IndexOf("follows:")));
			Assert.Empty(Rows(f));
		});
	}

	[Fact]
	public void HelpOpensAndClosingWithUnsavedTrainingAsksFirst()
	{
		Ui.Run(() =>
		{
			string title = null;
			WhenShown<fHelp>(d => title = d.Text);
			Main f = Trained(MakeEmlFolder());
			Get<Button>(f, "bHelp").PerformClick();
			Assert.Equal("Usage", title);
			// The answer is queued before Close; No cancels the close, so the form must stay
			// visible.
			Ui.Answers.Enqueue(DialogResult.No);
			f.Close();
			Assert.Equal("Discard the training results and exit without saving?\r\nClick 'No' to return and save the database.", Ui.Messages.Last());
			Assert.True(f.Visible);
			Ui.Answers.Enqueue(DialogResult.Yes);
			f.Close();
			Assert.True(f.IsDisposed);
			// Two confirmation prompts and no other messages.
			Assert.Equal(2, Ui.Messages.Count);
		});
	}
}
