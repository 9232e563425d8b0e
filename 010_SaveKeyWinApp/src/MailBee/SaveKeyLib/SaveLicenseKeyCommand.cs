namespace MailBee.SaveKeyLib
{
	using System;
	using System.Collections;
	
	/// <summary>
	/// Provides an abstraction of the operation of saving a license key.
	/// </summary>
	public abstract class SaveLicenseKeyCommand
	{
		/// <summary>
		/// License key.
		/// </summary>
		protected string _licenseKey = string.Empty;

		/// <summary>
		/// A product name.
		/// </summary>
		protected string _productName = string.Empty;

		/// <summary>
		/// Initializes a new instance of the SaveLicenseKeyCommand class.
		/// </summary>
		/// <param name="licenseKey">The license key to save.</param>
		/// <param name="productName">A product name.</param>
		public SaveLicenseKeyCommand(string licenseKey, string productName)
		{
			// No null check here; in the registry command a null or empty key later deletes the
			// stored value instead of saving one.
			_licenseKey = licenseKey;
			_productName = productName;
		}

		/// <summary>
		/// Executes a command on the physical storage.
		/// </summary>
		/// <param name="tryWow">If TRUE, operation is performed both on Wow64 and native branches of the registry.</param>
		public abstract void Execute(bool tryWow);
		
		/// <summary>
		/// Formats an array of strings containing the error description. 
		/// </summary>
		/// <param name="ex">An Exception object.</param>
		/// <returns>A list of strings describing the Exception object.</returns>
		public static ArrayList GetErrorDesc(Exception ex)
		{
			// The first entry is always the outer message. A second entry is added only for an
			// ApplicationException with an inner exception, which is how the registry command
			// wraps security and IO failures.
			ArrayList ret = new ArrayList();
			ret.Add(ex.Message);
			if (ex is ApplicationException && ex.InnerException != null && ex.InnerException.Message != null)
				ret.Add(ex.InnerException.Message);
			
			return ret;
		}
	}
}
