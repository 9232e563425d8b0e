/// <summary>
/// Bitmask marking products by their protocol or feature names.
/// </summary>
[System.Flags]
internal enum ProductsMask
{
	/// <summary>
	/// The bit values match SaveKeyWinApp.ProductsMask position for position, under other names;
	/// keep both enums in step.
	/// </summary>
	None		= 0,
	POP3		= 1,
	SMTP		= 2,
	IMAP4		= 4,
	SSL			= 8,
	AntiSpam	= 16,
	Outlook		= 32,
	HtmlToPdf	= 64,
	AddressCheck = 128,
	Ews			= 256
}

namespace SaveKeyWinApp
{
	using System;

	#region Enums

	/// <summary>
	/// License statuses.
	/// </summary>
	internal enum LicenseStatus
	{
		/// <summary>
		/// The values are explicit, so numeric conversions stay stable if members are reordered.
		/// </summary>
		Registered = 0,
		WebMailLite = 1,
		TrialValid = 2,
		TrialExpired = 3,
		OlderVersion = 4,
		ComVersion = 5,
		Invalid = 6
	}

	/// <summary>
	/// Bitmask marking MailBee products.
	/// </summary>
	[Flags]
	internal enum ProductsMask
	{
		None		= 0,
		Pop3		= 1,
		Smtp		= 2,
		Imap		= 4,
		Powerup		= 8,
		BayesFilter	= 16,
		Outlook		= 32,
		HtmlToPdf	= 64,
		AddressCheck = 128,
		Ews			= 256,
		/// <summary>
		/// All nine bits combined, which equals 511.
		/// </summary>
		Global		= Pop3 | Smtp | Imap | Powerup | BayesFilter | Outlook | HtmlToPdf | AddressCheck | Ews
	}
	#endregion

	#region Structures
	/// <summary>
	/// License status information.
	/// </summary>
	/// <remarks>Field daysLeft isn't actual when status is Invalid.</remarks>
	internal struct LicenseInfo
	{
		/// <summary>
		/// License status.
		/// </summary>
		public LicenseStatus status;
		
		/// <summary>
		/// License days left till expiration.
		/// </summary>
		public int daysLeft;
		
		/// <summary>
		/// Bitmask of licensed products.
		/// </summary>
		public int productsMask;
	}

	/// <summary>
	/// Product information.
	/// </summary>
	public struct ProductInfo
	{
		/// <summary>
		/// Product type full name.
		/// </summary>
		public string typeFullName;

		/// <summary>
		/// Product license key.
		/// </summary>
		public string licenseKey;
	}
	#endregion

	#region String constants

	/// <summary>
	/// String constants used.
	/// </summary>
	public struct StringConstants
	{
		public const string MessageBoxCaption = "Save Key";
		/// <summary>
		/// {0} is filled with the error text through string.Format.
		/// </summary>
		public const string ExceptionInfo = "Failed to store the license key in the registry.\r\n\r\nReason: {0}";
		public const string InputLicenseKey = "Your must input a valid license key!";
		public const string OperationSuccessful = "The license key has been successfully saved in the registry.";
		public const string SmtpFullName			= "MailBee.SmtpMail.Smtp";
		public const string Pop3FullName			= "MailBee.Pop3Mail.Pop3";
		public const string ImapFullName			= "MailBee.ImapMail.Imap";
		public const string PowerupFullName			= "MailBee.Security.Powerup";
		public const string AntiSpamFullName		= "MailBee.AntiSpam.BayesFilter";
		public const string OutlookFullName			= "MailBee.Outlook.MsgConvert";
		public const string PstReaderFullName		= "MailBee.Outlook.PstReader";
		public const string HtmlToPdfFullName		= "MailBee.Pdf.HtmlToPdf";
		public const string AddressCheckFullName	= "MailBee.AddressCheck.EmailAddressValidator";
		public const string GlobalFullName			= "MailBee.Global";
		/// <summary>
		/// This pattern is separate from the one used when encoding a key; matching one does not
		/// imply matching the other.
		/// </summary>
		public const string LicenseKeyPattern		= @"M\w+\d{3}-\w+-\w+";
	}
	#endregion 
}
