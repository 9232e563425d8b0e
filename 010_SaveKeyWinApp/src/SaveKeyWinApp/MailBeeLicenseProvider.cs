using System;
using System.ComponentModel;
using System.Text.RegularExpressions;
using MailBee.SaveKeyLib;

// The mail components check their keys with this provider.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MailBee")]

namespace SaveKeyWinApp
{
	/// <summary>
	/// Tells the status of a license key of the MN110-{data}-{checksum} form that
	/// MailBeeLicenseKeyCreator makes.
	/// </summary>
	internal class MailBeeLicenseProvider
	{
		private const int TrialDataVersion = 200;
		private const int TrialDays = 30;

		/// <summary>
		/// An empty key means the key stored in the registry for typeFullName.
		/// </summary>
		public static License GetLicense(string licenseKey, string typeFullName)
		{
			if (licenseKey == null || licenseKey.Length == 0)
			{
				string stored = SaveLicenseKeyToRegistryCommand.GetLicenseKeyHash()[string.Format("{0}.LicenseKey", typeFullName)];
				licenseKey = stored == null ? String.Empty : SaveLicenseKeyToRegistryCommand.SecureLicenseKey(stored);
			}
			return new MailBeeLicense(licenseKey, GetLicenseInfo(licenseKey.Trim()));
		}

		public static bool TestTypeWithProductsMask(int productsMask, ProductsMask product)
		{
			return (productsMask & (int)product) == (int)product;
		}

		private static LicenseInfo GetLicenseInfo(string key)
		{
			LicenseInfo info = new LicenseInfo();
			info.status = LicenseStatus.Invalid;

			if (key.StartsWith("MBC"))
			{
				info.status = LicenseStatus.ComVersion;
				return info;
			}
			Match m = Regex.Match(key, @"^(?<firstPart>\w{5})-(?<secondPart>[0-9A-F]{28})-(?<thirdPart>[0-9A-F]{4})$");
			if (!m.Success)
				return info;

			string firstPart = m.Groups["firstPart"].Value;
			Match older = Regex.Match(firstPart, @"^MN(\d{3})$");
			if (older.Success && int.Parse(older.Groups[1].Value) < 110)
			{
				info.status = LicenseStatus.OlderVersion;
				return info;
			}
			string secondPart = m.Groups["secondPart"].Value;
			if (firstPart != "MN110" || MailBeeLicenseKeyCreator.CreateLicenseKeyThirdPart(secondPart) != m.Groups["thirdPart"].Value)
				return info;

			// data bytes stand at even positions, xored with the first random byte
			byte[] mixed = MailBeeLicenseKeyCreator.HexStringToBytes(secondPart);
			byte[] data = new byte[7];
			for (int i = 0; i < data.Length; i++)
				data[i] = (byte)(mixed[i * 2] ^ mixed[1]);

			info.productsMask = BitConverter.ToInt32(data, 1);
			if (data[0] == TrialDataVersion && info.productsMask == (int)ProductsMask.None)
			{
				DateTime created = new DateTime(2000, 1, 1).AddDays(BitConverter.ToInt16(data, 5));
				info.daysLeft = (created.AddDays(TrialDays) - DateTime.Today).Days;
				info.status = info.daysLeft > 0 ? LicenseStatus.TrialValid : LicenseStatus.TrialExpired;
			}
			else
				info.status = LicenseStatus.Registered;
			return info;
		}
	}
}
