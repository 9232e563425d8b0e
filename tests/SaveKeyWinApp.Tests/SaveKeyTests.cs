/*
 * Tests the license key utility's two forms against the registry value MailBee.Global.LicenseKey:
 * MainForm saves a key, and TrialForm shows or generates one. Running
 * SaveLicenseKeyToRegistryCommand with an empty string clears the stored key, and NewTrialKey then
 * has TrialForm generate a fresh trial key. Save types a key into MainForm and returns the last
 * message box text. StoredKey and Description read what a newly built TrialForm shows, so each
 * check goes through the form's own reading of the registry.
 */
using System.Windows.Forms;
using MailBee.SaveKeyLib;
using SaveKeyWinApp;
using TestSupport;
using Xunit;

public class SaveKeyTests
{
	const string ValueName = "MailBee.Global.LicenseKey";

	static string NewTrialKey()
	{
		// An empty key is saved first so TrialForm finds no key and its generate button is
		// enabled.
		new SaveLicenseKeyToRegistryCommand(string.Empty, "MailBee.Global").Execute(true);
		return TrialKey.Generate();
	}

	static string Save(string key)
	{
		using (var form = new MainForm(false))
		{
			form.Show();
			Ui.Find<TextBox>(form, "textBox_license").Text = key;
			Ui.Find<Button>(form, "button_save").PerformClick();
			// The last recorded message box answers this save, since Messages also keeps earlier
			// boxes from the same test.
			return Ui.Messages[Ui.Messages.Count - 1];
		}
	}

	static string StoredKey()
	{
		using (var form = new TrialForm(false))
			return Ui.Find<TextBox>(form, "textBox_Key").Text;
	}

	static string Description()
	{
		using (var form = new TrialForm(false))
			return Ui.Find<Label>(form, "keyDescription").Text;
	}

	[Fact]
	public void GenerateTrialKeyStoresItAndDisablesTheButton()
	{
		Ui.Run(() =>
		{
			new SaveLicenseKeyToRegistryCommand(string.Empty, "MailBee.Global").Execute(true);
			using (var form = new TrialForm(false))
			{
				form.Show();
				var button = Ui.Find<Button>(form, "btn_GenerateTrial");
				Assert.True(button.Enabled);
				button.PerformClick();
				string key = Ui.Find<TextBox>(form, "textBox_Key").Text;
				// The key is MN110-, then 28 hex digits, a dash and 4 hex digits; the tests below
				// build variants by swapping that prefix or these last four.
				Assert.Matches(@"^MN110-[0-9A-F]{28}-[0-9A-F]{4}$", key);
				Assert.False(button.Enabled);
				Assert.StartsWith("For your convenience", Ui.Messages[0]);
				// The raw registry value differs from the shown key, so the form must decode what
				// it stores.
				Assert.NotEqual(key, SaveLicenseKeyToRegistryCommand.GetLicenseKeyHash()[ValueName]);
				Assert.Equal(key, StoredKey());
			}
		});
	}

	[Fact]
	public void TrialFormShowsTheStoredKeyDecodedWithThirtyDaysLeft()
	{
		Ui.Run(() =>
		{
			string key = NewTrialKey();
			using (var form = new TrialForm(false))
			{
				Assert.Equal(key, Ui.Find<TextBox>(form, "textBox_Key").Text);
				Assert.Equal("Trial key, expires in 30 days.", Ui.Find<Label>(form, "keyDescription").Text);
				Assert.False(Ui.Find<Button>(form, "btn_GenerateTrial").Enabled);
			}
		});
	}

	[Fact]
	public void SaveStoresAValidKey()
	{
		Ui.Run(() =>
		{
			string key = NewTrialKey();
			// The key is cleared again so that this save is what puts it back.
			new SaveLicenseKeyToRegistryCommand(string.Empty, "MailBee.Global").Execute(true);
			Assert.Equal("The license key has been successfully saved in the registry.", Save(key));
			Assert.Equal(key, StoredKey());
		});
	}

	[Fact]
	public void SaveRefusesMalformedComChangedAndOlderKeys()
	{
		Ui.Run(() =>
		{
			string key = NewTrialKey();
			Assert.Equal("Your must input a valid license key!", Save(""));
			Assert.Equal("Your must input a valid license key!", Save("hello"));
			// key.Substring(5) drops the five-character MN110 prefix, so each prefix swap keeps
			// the rest intact. MBC110 must be named, MN109 refused as older and MN111 refused as
			// invalid.
			Assert.StartsWith("This license key starts with MBC", Save("MBC110" + key.Substring(5)));
			string check = key.Substring(key.Length - 4);
			// The first of the last four hex digits is flipped: a 0 becomes 1 and anything else
			// becomes 0, so the key differs in that one digit only.
			string changed = key.Substring(0, key.Length - 4) + (check[0] == '0' ? "1" : "0") + check.Substring(1);
			Assert.Equal("This license key is not valid.", Save(changed));
			Assert.Equal("This license key is for an older version of MailBee.NET Objects.", Save("MN109" + key.Substring(5)));
			Assert.Equal("This license key is not valid.", Save("MN111" + key.Substring(5)));
			// None of the refused saves replaced the stored key.
			Assert.Equal(key, StoredKey());
		});
	}

	[Fact]
	public void TrialFormNamesTheStatusOfAStoredRefusedKey()
	{
		Ui.Run(() =>
		{
			string key = NewTrialKey();
			new SaveLicenseKeyToRegistryCommand("MN109" + key.Substring(5), "MailBee.Global").Execute(true);
			Assert.Equal("License key is for an older version. Get a new key.", Description());
			// Index 10 lies inside the 28-digit body, whose first digit is at index 6, and is
			// swapped between A and B.
			new SaveLicenseKeyToRegistryCommand(key.Substring(0, 10) + (key[10] == 'A' ? 'B' : 'A') + key.Substring(11), "MailBee.Global").Execute(true);
			Assert.Equal("Invalid license key.", Description());
			// A valid trial key is stored again so the tests that follow start from it.
			NewTrialKey();
		});
	}

	[Fact]
	public void PdfArgumentChangesTheWordingOfBothForms()
	{
		Ui.Run(() =>
		{
			// The constructor flag switches both window titles to the PDF wording.
			using (var main = new MainForm(true))
				Assert.Equal("MailBee.NET PDF Save Key To Registry Utility", main.Text);
			using (var trial = new TrialForm(true))
				Assert.Equal("MailBee.NET PDF License Key Information", trial.Text);
		});
	}
}
