// Stand-in for the mail component library the Security programs were written against.
using System;
using SaveKeyWinApp;

namespace MailBee
{
	public partial class Global
	{
		public static string LicenseKey { get; set; } = string.Empty;

		// Refuses a component whose product the key does not cover. An empty key means the key
		// that 010 stored in the registry, decided by 010's own provider.
		internal static void CheckLicense(string licenseKey, SaveKeyWinApp.ProductsMask product)
		{
			if (string.IsNullOrEmpty(licenseKey))
				licenseKey = LicenseKey;
			lock (typeof(MailBeeLicense))
			{
				MailBeeLicense lic;
				try
				{
					lic = (MailBeeLicense)MailBeeLicenseProvider.GetLicense(licenseKey ?? string.Empty, "MailBee.Global");
				}
				catch (Exception ex)
				{
					throw new MailBeeLicenseException("The license key could not be read from the registry: " + ex.Message);
				}
				if (lic.IsComVersion)
					throw new MailBeeLicenseException("The license key is for the COM/ActiveX version, not for the .NET version.");
				if (lic.IsOlderVersion)
					throw new MailBeeLicenseException("The license key is for an older version.");
				if (lic.IsTrialExpired)
					throw new MailBeeLicenseException("The trial license key has expired.");
				if (!lic.IsLicensed)
					throw new MailBeeLicenseException(string.IsNullOrEmpty(licenseKey) && lic.LicenseKey == string.Empty
						? "No license key was given and none is stored in the registry."
						: "The license key is invalid.");
				if (lic.Status == LicenseStatus.Registered && !MailBeeLicenseProvider.TestTypeWithProductsMask(lic.ProductsMask, product))
					throw new MailBeeLicenseException("The license key does not cover " + product + ".");
			}
		}
	}
}
