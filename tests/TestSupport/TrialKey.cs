using System.Windows.Forms;
using MailBee.SaveKeyLib;
using SaveKeyWinApp;

namespace TestSupport
{
	/// <summary>
	/// Makes sure the registry holds a trial key made by 010's own job "Generate 30-day Trial Key",
	/// so that the programs run with their key fields left empty.
	/// </summary>
	public static class TrialKey
	{
		public static void Ensure()
		{
			Ui.Run(() =>
			{
				if (SaveLicenseKeyToRegistryCommand.GetLicenseKeyHash().ContainsKey("MailBee.Global.LicenseKey"))
				{
					using (var shown = new TrialForm(false))
						if (Ui.Find<Label>(shown, "keyDescription").Text.StartsWith("Trial key, expires"))
							return;
					new SaveLicenseKeyToRegistryCommand(string.Empty, "MailBee.Global").Execute(true);
				}
				Generate();
			});
		}

		/// <summary>Runs job 3 on a registry without a key; returns the key TrialForm shows.</summary>
		public static string Generate()
		{
			using (var form = new TrialForm(false))
			{
				form.Show();
				Ui.Find<Button>(form, "btn_GenerateTrial").PerformClick();
				return Ui.Find<TextBox>(form, "textBox_Key").Text;
			}
		}
	}
}
