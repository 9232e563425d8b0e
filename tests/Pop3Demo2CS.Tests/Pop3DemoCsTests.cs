/*
 * Drives the POP3 demo form end to end against a mail server on localhost. Each test first refills
 * user5's mailbox over IMAP. It then opens FormMain with server, user and password typed in,
 * clicks its buttons, and waits on the status label or on recorded message boxes. Every body runs
 * inside Ui.Run, so all form work happens on the shared UI thread and message boxes land in
 * Ui.Messages, which starts empty for each test. The tests cover listing order, saving a
 * double-clicked message by its UIDL, retrying after a failed listing, progress counts and
 * aborting.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MailKit;
using MailKit.Net.Imap;
using MimeKit;
using TestSupport;
using Xunit;

public class Pop3DemoCsTests
{
	const string User = "user5@security.test";

	public Pop3DemoCsTests()
	{
		// xUnit builds a new instance for every test, so this key check runs before each one.
		TrialKey.Ensure();
	}

	// Empties user5's Inbox (the POP3 mailbox) and appends the messages.
	static void Fill(params MimeMessage[] messages)
	{
		using (var client = new ImapClient())
		{
			client.Connect("localhost", 143, MailKit.Security.SecureSocketOptions.None);
			client.Authenticate(User, "secret");
			client.Inbox.Open(FolderAccess.ReadWrite);
			// Old messages are flagged Deleted and expunged so each test sees only what it
			// appends; Fill() with no arguments just empties the box.
			if (client.Inbox.Count > 0)
			{
				client.Inbox.AddFlags(UniqueIdRange.All, MessageFlags.Deleted, true);
				client.Inbox.Expunge();
			}
			foreach (MimeMessage m in messages)
				client.Inbox.Append(m);
			client.Disconnect(true);
		}
	}

	static MimeMessage Message(string subject)
	{
		var m = new MimeMessage();
		m.From.Add(new MailboxAddress("Ann", "ann@security.test"));
		m.To.Add(MailboxAddress.Parse(User));
		m.Subject = subject;
		// The body is "Body of " plus the subject, so a saved file can be matched to its message,
		// e.g. "Older" gives "Body of Older".
		m.Body = new BodyBuilder { TextBody = "Body of " + subject }.ToMessageBody();
		return m;
	}

	static FormMain Open()
	{
		var form = new FormMain();
		form.Show();
		Ui.Find<TextBox>(form, "textBoxPop3Server").Text = "localhost";
		Ui.Find<TextBox>(form, "textBoxPop3User").Text = User;
		Ui.Find<TextBox>(form, "textBoxPop3Password").Text = "secret";
		return form;
	}

	static ListView List(FormMain form)
	{
		// Newer-first is forced on so the expected order is fixed. The wait ends when the status
		// reads "Disconnected..." after a run, or as soon as any message box is recorded, which is
		// how a failed run ends it.
		Ui.Find<CheckBox>(form, "checkBoxNewerFirst").Checked = true;
		Ui.Find<Button>(form, "buttonGetMailList").PerformClick();
		Ui.WaitUntil(() => Ui.Find<Label>(form, "labelStatus").Text == "Disconnected..." || Ui.Messages.Count > 0);
		return Ui.Find<ListView>(form, "listViewMsgs");
	}

	[Fact]
	public void ListsTheHeadersNewerFirst()
	{
		Ui.Run(() =>
		{
			Fill(Message("Older"), Message("Newer"));
			using (FormMain form = Open())
			{
				ListView view = List(form);
				Assert.Empty(Ui.Messages);
				// Sub-item 3 holds the subject and sub-item 1 the sender; Older was appended
				// first, so newer-first puts Newer at index 0.
				Assert.Equal(new[] { "Newer", "Older" }, view.Items.Cast<ListViewItem>().Select(r => r.SubItems[3].Text));
				Assert.Equal("\"Ann\" <ann@security.test>", view.Items[0].SubItems[1].Text);
				Assert.True(view.Enabled);
			}
		});
	}

	[Fact]
	public void ListingTwiceThenDoubleClickSavesTheMessageByItsUidlOrShowsWhyNot()
	{
		Ui.Run(() =>
		{
			Fill(Message("Older"), Message("Newer"));
			// A fresh temp folder becomes the current directory, so the saved .eml is the only
			// file there; finally restores the directory and deletes the folder even when an
			// assert fails.
			string dir = Path.Combine(Path.GetTempPath(), "issue4-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			string before = Environment.CurrentDirectory;
			Environment.CurrentDirectory = dir;
			try
			{
				using (FormMain form = Open())
				{
					// Listing twice checks that the second run still yields two items, not four,
					// and leaves the newer-first box enabled.
					List(form);
					ListView view = List(form);
					Assert.Equal(2, view.Items.Count);
					Assert.True(Ui.Find<CheckBox>(form, "checkBoxNewerFirst").Enabled);
					view.Items[1].Selected = true;
					// OnItemActivate is protected, so reflection raises the event a double-click
					// would; item 1 is Older because the list is newer first.
					Action activate = () => typeof(ListView).GetMethod("OnItemActivate", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { EventArgs.Empty });
					activate();
					Ui.WaitUntil(() => view.Enabled);
					string file = Directory.GetFiles(dir).Single();
					// The name must be message_no_ followed by the UIDL with no whitespace, and
					// the status label must report that same name.
					Assert.Matches(@"^message_no_\S+\.eml$", Path.GetFileName(file));
					Assert.Equal("Message saved to file " + Path.GetFileName(file), Ui.Find<Label>(form, "labelStatus").Text);
					MimeMessage saved = MimeMessage.Load(file);
					Assert.Equal("Older", saved.Subject);
					Assert.Equal("Body of Older", saved.TextBody.Trim());
					// Once the message is gone from the server, the error is shown and the list unlocked.
					Fill();
					activate();
					Assert.StartsWith("No message with the UIDL", Ui.NextMessage());
					Ui.WaitUntil(() => view.Enabled);
				}
			}
			finally
			{
				Environment.CurrentDirectory = before;
				Directory.Delete(dir, true);
			}
		});
	}

	// A refused password, or a key that is not valid, and then the right value lists the mailbox.
	[Theory, InlineData("textBoxPop3Password", "wrong", "secret"), InlineData("textBoxKey", "abc", "")]
	public void AFailedListingLetsTheRightValueBeTried(string box, string wrong, string right)
	{
		Ui.Run(() =>
		{
			Fill(Message("Only"));
			using (FormMain form = Open())
			{
				// Each InlineData row gives a box, a wrong value and a right one. The wrong value
				// must give exactly one message box; the right one must give a one-item list and
				// none.
				Ui.Find<TextBox>(form, box).Text = wrong;
				List(form);
				Assert.Single(Ui.Messages);
				Ui.Messages.Clear();
				Ui.Find<TextBox>(form, box).Text = right;
				Assert.Single(List(form).Items);
				Assert.Empty(Ui.Messages);
			}
		});
	}

	[Fact]
	public void ASecondListingCountsNoMoreThanTheMailboxHolds()
	{
		Ui.Run(() =>
		{
			Fill(Message("One"), Message("Two"), Message("Three"));
			using (FormMain form = Open())
			{
				var counts = new List<string>();
				Label status = Ui.Find<Label>(form, "labelStatus");
				// Every status text is captured so the progress lines of both listings can be
				// checked afterwards.
				status.TextChanged += (s, e) => counts.Add(status.Text);
				List(form);
				List(form);
				Assert.Contains("Downloading message headers list, approx. 3 of 3 received", counts);
				// Each "approx. N of M" line must have N no greater than M, e.g. 3 of 3 passes and
				// 4 of 3 fails.
				Assert.All(counts.Select(t => Regex.Match(t, @"approx\. (\d+) of (\d+)")).Where(m => m.Success),
					m => Assert.True(int.Parse(m.Groups[1].Value) <= int.Parse(m.Groups[2].Value), m.Value));
			}
		});
	}

	[Fact]
	public void AbortAndCloseStopsTheListing()
	{
		Ui.Run(() =>
		{
			Fill(Message("Only"));
			using (FormMain form = Open())
			{
				// Abort is clicked right after the listing starts, with no wait in between, so the
				// run is cut off midway; the abort message must appear and the form must be
				// disposed.
				Ui.Find<Button>(form, "buttonGetMailList").PerformClick();
				Ui.Find<Button>(form, "buttonAbortAndClose").PerformClick();
				Assert.Equal("The operation was aborted by the user.", Ui.NextMessage());
				Assert.True(form.IsDisposed);
			}
		});
	}
}
