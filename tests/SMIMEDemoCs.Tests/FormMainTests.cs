/*
 * Drives the C# S/MIME demo form: user8 sends to user9 over SMTP on localhost. The test checks the
 * delivered Maildir file directly or with openssl, then fetches the mail back over POP3 or IMAP
 * and reads the form's labels. Before each test the constructor regenerates the certificates in
 * /tmp/smime-certs with makecerts.sh and expects no output from it. Dialogs the form opens are
 * answered by timers set up with OnDialog before the click that opens them, while file dialogs
 * take paths from Ui.Files.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SMIMEDemo;
using TestSupport;
using Xunit;

/// <summary>The jobs of the C# variant (SMIMEDemo.FormMain), user8 sending to user9.</summary>
public class FormMainTests
{
	const string Certs = "/tmp/smime-certs", Box = "/var/mail/security.test/user9/Maildir";

	public FormMainTests()
	{
		TrialKey.Ensure();
		// Any text the script writes to stdout or stderr fails the test here, so it must run
		// silently.
		Assert.Equal("", Shell("bash makecerts.sh " + Certs));
	}

	static string Shell(string command)
	{
		// The command is wrapped in single quotes for bash -c, so a command holding a single quote
		// would split the argument.
		var p = Process.Start(new ProcessStartInfo("bash", "-c '" + command + "'") { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
		// Stdout is read to its end before stderr, and only then is the exit awaited; the two
		// outputs are returned joined.
		string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
		p.WaitForExit();
		return output;
	}

	static void OnDialog<T>(Action<T> action) where T : Form
	{
		// A WinForms timer ticks on the UI thread every 50 ms while the click that follows blocks
		// in a modal dialog. The first visible form of type T goes to the action, and the timer is
		// disposed first so the action runs once.
		var timer = new Timer { Interval = 50 };
		timer.Tick += (s, e) =>
		{
			T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
			if (dialog == null)
				return;
			timer.Dispose();
			action(dialog);
		};
		timer.Start();
	}

	/// <summary>
	/// Find looks fields up by name, so these helpers reach the form's private controls.
	/// </summary>
	static void Set(object form, string name, string text) { Ui.Find<Control>(form, name).Text = text; }
	static void Click(object form, string name) { Ui.Find<Button>(form, name).PerformClick(); }
	static string Text(object form, string name) { return Ui.Find<Control>(form, name).Text; }

	static FormMain NewForm()
	{
		var form = new FormMain();
		form.Show();
		Ui.Find<CheckBox>(form, "checkBoxUseSMTPAuth").Checked = true;
		// Each pair is split at '=' into a box suffix and its text, e.g. "SMTPServer=localhost"
		// sets textBoxSMTPServer to localhost; only parts 0 and 1 are used, so a value cannot
		// contain '='.
		foreach (var pair in new[] { "SMTPServer=localhost", "SMTPUserName=user8@security.test", "SMTPPassword=secret",
			"SMTPFrom=user8@security.test", "SMTPTo=user9@security.test", "SMTPSubject=From C#", "SMTPBody=Hello from C#",
			"IncomingMailServer=localhost", "IncomingMailUserName=user9@security.test", "IncomingMailPassword=secret" })
			Set(form, "textBox" + pair.Split('=')[0], pair.Split('=')[1]);
		return form;
	}

	/// <summary>Empties the new and cur folders of user9.</summary>
	static void ClearBox()
	{
		// Only files under new and cur are removed, leaving the folders and tmp. Send takes the
		// first file in new, so old mail left there would be picked up instead.
		foreach (string f in Directory.GetFiles(Box, "*", SearchOption.AllDirectories).Where(f => f.Contains("/new/") || f.Contains("/cur/")))
			File.Delete(f);
	}

	/// <summary>Signs and/or encrypts with the certificates found by address, sends, and returns the delivered file.</summary>
	static string Send(FormMain form, bool sign, bool encrypt)
	{
		ClearBox();
		Ui.Find<CheckBox>(form, "checkBoxSign").Checked = sign;
		Ui.Find<CheckBox>(form, "checkBoxEncrypt").Checked = encrypt;
		Click(form, "buttonSend");
		// First the success message box must appear, then delivery into new may take up to 30 s.
		Ui.WaitUntil(() => Ui.Messages.Contains("The message was sent successfully."));
		Ui.WaitUntil(() => Directory.GetFiles(Box + "/new").Length > 0, 30);
		return Directory.GetFiles(Box + "/new")[0];
	}

	/// <summary>Puts into user9's mailbox a message openssl signs in opaque form, sed run on its signed data; gives openssl's check.</summary>
	static string DropOpaqueSigned(string sed)
	{
		ClearBox();
		// The message is written into tmp and moved into new only after openssl has checked it, so
		// the server never lists a half-written file. Sed edits the DER output before base64, so a
		// substitution like s/opaque/opaquf/ changes the signed bytes.
		Shell("(printf \"From: user8@security.test\\nTo: user9@security.test\\nSubject: Opaque\\nContent-Type: application/pkcs7-mime; smime-type=signed-data; name=smime.p7m\\nContent-Transfer-Encoding: base64\\n\\n\"; echo Hello opaque | openssl smime -sign -nodetach -text -signer "
			+ Certs + "/user8.pem -inkey " + Certs + "/user8.key -outform DER | sed " + sed + " | base64) > " + Box + "/tmp/opaque");
		string check = Shell("openssl smime -verify -CAfile " + Certs + "/ca.pem -in " + Box + "/tmp/opaque");
		// Ticks in the name keep each dropped file distinct.
		File.Move(Box + "/tmp/opaque", Box + "/new/opaque." + DateTime.Now.Ticks);
		return check;
	}

	static void GetLastEmail(FormMain form)
	{
		Click(form, "buttonGetLastEmail");
		// The wait ends when a subject appears, or when a message box starting with "Mailbox" is
		// recorded, so such a reply ends the wait early instead of after 60 s.
		Ui.WaitUntil(() => Text(form, "textBoxIncomingMailSubject") != "" || Ui.Messages.Any(m => m.StartsWith("Mailbox")));
	}

	[Fact]
	public void SendsSignedAndEncryptedThenGetsItOverPop3()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			string file = Send(form, true, true);
			Assert.Contains("The message will be encrypted with \"user9@security.test\" certificate(s) during sending.", Ui.Messages);
			// openssl decrypts with user9's key and then verifies user8's signature against the
			// CA, so both layers are checked outside the form before the form reads the mail.
			string check = Shell("openssl smime -decrypt -in " + file + " -recip " + Certs + "/user9.pem -inkey " + Certs + "/user9.key | openssl smime -verify -CAfile " + Certs + "/ca.pem");
			Assert.Contains("Verification successful", check);
			Assert.Contains("Hello from C#", check);
			GetLastEmail(form);
			Assert.Equal("Yes", Text(form, "labelEncrypted"));
			Assert.Equal("Valid", Text(form, "labelSignature"));
			Assert.Equal("user8@security.test", Text(form, "textBoxIncomingMailFrom"));
			Assert.Equal("Hello from C#", Text(form, "textBoxIncomingMailBody").TrimEnd());
		});
	}

	[Fact]
	public void GetsLastEmailOverImapDecryptingWithAPfxChosenInSelectStore()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			Send(form, false, true);
			// The handler must be registered before buttonDecryptUsing is clicked, because that
			// click blocks in the modal SelectStore. Inside it, the InputStr answer and the pfx
			// path are likewise queued before the file button is clicked.
			OnDialog<SelectStore>(ss =>
			{
				Ui.Find<RadioButton>(ss, "radioButtonSelectFromFile").Checked = true;
				OnDialog<InputStr>(input => { Set(input, "textBoxInput", "secret"); Click(input, "buttonOk"); });
				Ui.Files.Enqueue(Certs + "/user9.pfx");
				Click(ss, "buttonOpenFileDialog");
				Click(ss, "buttonOk");
			});
			Click(form, "buttonDecryptUsing");
			Ui.Find<RadioButton>(form, "radioButtonImap").Checked = true;
			GetLastEmail(form);
			Assert.Equal("Yes", Text(form, "labelEncrypted"));
			// Send was called with encrypt only, so the signature label reads None.
			Assert.Equal("None", Text(form, "labelSignature"));
			Assert.Equal("From C#", Text(form, "textBoxIncomingMailSubject"));
		});
	}

	[Fact]
	public void ATamperedSignedMessageShowsItsFlagsInRed()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			string file = Send(form, true, false);
			// One character of the signed body is changed after delivery, leaving the rest of the
			// file as sent.
			File.WriteAllText(file, File.ReadAllText(file).Replace("Hello from C#", "Hello from C?"));
			GetLastEmail(form);
			Assert.Equal("MessageTampered", Text(form, "labelSignature"));
			Assert.Equal(Color.Red, Ui.Find<Label>(form, "labelSignature").ForeColor);
		});
	}

	[Fact]
	public void AnOpaqueSignedMessageIsVerifiedAndItsContentShown()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			// s/x/x/ leaves the DER unchanged, so openssl verifies it. s/opaque/opaquf/ alters the
			// signed text, so openssl reports failure and the form must show MessageTampered.
			Assert.Contains("Verification successful", DropOpaqueSigned("s/x/x/"));
			GetLastEmail(form);
			Assert.Equal("Valid", Text(form, "labelSignature"));
			Assert.Equal("Hello opaque", Text(form, "textBoxIncomingMailBody").TrimEnd());
			Assert.Contains("Verification failure", DropOpaqueSigned("s/opaque/opaquf/"));
			GetLastEmail(form);
			Assert.Equal("MessageTampered", Text(form, "labelSignature"));
		});
	}

	[Fact]
	public void AnEmptyFileBoxInSelectStoreShowsTheError()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			// With the file option chosen and no file picked, OK is pressed on an empty path box.
			OnDialog<SelectStore>(ss =>
			{
				Ui.Find<RadioButton>(ss, "radioButtonSelectFromFile").Checked = true;
				Click(ss, "buttonOk");
			});
			Click(form, "buttonDecryptUsing");
			Assert.Contains(Ui.Messages, m => m.StartsWith("The PFX file could not be opened"));
		});
	}

	[Fact]
	public void ManualSelectionLoadsAPfxAfterAWrongPasswordHint()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			Ui.Find<CheckBox>(form, "checkBoxManualCertSelect").Checked = true;
			OnDialog<CertSearch>(cs =>
			{
				ListView list = Ui.Find<ListView>(cs, "listViewSearchResult");
				// Before any file is loaded, the search list already holds a user8 certificate,
				// matched on sub-item 2.
				Assert.Contains(list.Items.Cast<ListViewItem>(), i => i.SubItems[2].Text == "user8@security.test");
				Ui.Find<RadioButton>(cs, "radioButtonSelectFromFile").Checked = true;
				// Each pass queues its password answer and the pfx path before the file button is
				// clicked. The "wrong" pass must give the password hint; the "secret" pass loads
				// the file.
				foreach (string password in new[] { "wrong", "secret" })
				{
					OnDialog<InputStr>(input => { Set(input, "textBoxInput", password); Click(input, "buttonOk"); });
					Ui.Files.Enqueue(Certs + "/user8.pfx");
					Click(cs, "buttonOpenFileDialog");
				}
				Assert.Contains("This error often means the PFX password is incorrect.", Ui.Messages);
				list.Items[0].Selected = true;
				Click(cs, "buttonOk");
			});
			Ui.Find<CheckBox>(form, "checkBoxSign").Checked = true;
			// Ticking Sign after the dialog has closed reports the certificate that was picked.
			Assert.Equal("The message will be signed with \"user8@security.test\" certificate during sending.", Ui.Messages.Last());
		});
	}

	[Fact]
	public void ManualSelectionOfOneOfTwoCertificatesOfAnAddressGivesThatOneAlone()
	{
		Ui.Run(() =>
		{
			FormMain form = NewForm();
			Ui.Find<CheckBox>(form, "checkBoxManualCertSelect").Checked = true;
			OnDialog<CertSearch>(cs =>
			{
				// "user8 old" is one of two user8 certificates; the later encrypt message names
				// user8 alone.
				Ui.Find<ListView>(cs, "listViewSearchResult").Items.Cast<ListViewItem>().First(i => i.Text == "user8 old").Selected = true;
				Click(cs, "buttonOk");
			});
			Ui.Find<CheckBox>(form, "checkBoxEncrypt").Checked = true;
			Assert.Equal("The message will be encrypted with \"user8@security.test\" certificate(s) during sending.", Ui.Messages.Last());
		});
	}
}
