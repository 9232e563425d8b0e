using System;
using System.ComponentModel;

namespace SaveKeyWinApp
{
	/// <summary>
	/// A .NET license holding the license key and the information about it.
	/// </summary>
	internal class MailBeeLicense : License
	{
		// local vars
		static string _key;
		static LicenseInfo _info;

		/// <summary>
		/// Constructor for the .NET License normally created by the MailBeeLicenseProvider.
		/// </summary>
		/// <param name="key">The license key</param>
		/// <param name="info">Information about the license</param>
		public MailBeeLicense(string key, LicenseInfo info)
		{
			_key = key;
			_info = info;
		}

		// Properties
		/// <summary>
		/// Gets the key for this license.
		/// </summary>
		public override string LicenseKey
		{
			get { return _key; }
		}

		public LicenseStatus Status
		{
			get { return _info.status; }
		}

		public int ProductsMask
		{
			get{return _info.productsMask;}
		}

		// for IDisposable interface
		public override void Dispose()
		{
			//nothing to do here
		}

		public bool IsLicensed
		{
			get
			{
				return
					_info.status == LicenseStatus.TrialValid ||
					_info.status == LicenseStatus.Registered;
			}
		}

		public bool IsOlderVersion
		{
			get{return _info.status == LicenseStatus.OlderVersion;}
		}

		public bool IsComVersion
		{
			get{return _info.status == LicenseStatus.ComVersion;}
		}

		public bool IsTrial
		{
			get
			{
				return _info.status == LicenseStatus.TrialValid;
			}
		}

		public bool IsTrialExpired
		{
			get
			{
				return _info.status == LicenseStatus.TrialExpired;
			}
		}

		public int TrialDaysLeft
		{
			get
			{
				return IsTrial ? _info.daysLeft : -1;
			}
		}
	}
}
