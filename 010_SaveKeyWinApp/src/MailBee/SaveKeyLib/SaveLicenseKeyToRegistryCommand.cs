namespace MailBee.SaveKeyLib
{
	using System;
	using System.Text;
	using System.Text.RegularExpressions;
	using System.Collections.Specialized;
	using Microsoft.Win32;							
	
	/// <summary>
	/// Provides a command object responsible for saving license key in the registry.
	/// </summary>
	public class SaveLicenseKeyToRegistryCommand : SaveLicenseKeyCommand
	{
		/// <summary>
		/// Initializes a new instance of the SaveLicenseKeyToRegistryCommand class.
		/// </summary>
		/// <param name="licenseKey">A license key to save.</param>
		/// <param name="productName">Name of the product for which license key is being saved.</param>
		public SaveLicenseKeyToRegistryCommand(string licenseKey, string productName)
			: base(licenseKey, productName)
		{
		}
		
		/// <summary>
		/// Retrieves the hash containing the saved license keys.
		/// </summary>
		/// <returns>A hash containing saved license keys.</returns>
		public static StringDictionary GetLicenseKeyHash()
		{
			StringDictionary ret = new StringDictionary();
			RegistryKey key = null;
			try 
			{
				// Opened writable, and the chain below creates missing subkeys, so even a read can
				// create the branch and needs write access.
				key = Registry.LocalMachine.OpenSubKey("Software", true);
                key = OpenOrCreateRegistrySubKey(key, "AllaVo", true);
                key = OpenOrCreateRegistrySubKey(key, "MailBee.NET Objects", true);
				if (key != null)
				{
					// StringDictionary keys are case-insensitive and stored in lower case, so
					// value names come back lower-cased. Values are returned as stored, in encoded
					// form.
					string[] valueNames = key.GetValueNames();
					foreach (string valueName in valueNames)
					{
						ret.Add(valueName, key.GetValue(valueName).ToString());
					}
				}
				else
				{
					throw new ApplicationException(BRANCH_OPEN_FAILED);
				}
			}
			catch(System.Security.SecurityException sex)
			{
				throw new ApplicationException(WRONG_PERM, sex);
			}
			catch(System.IO.IOException ioex)
			{
				throw new ApplicationException(IO_ERROR, ioex);
			}
			catch(Exception)
			{
				throw;
			}
			finally
			{
				if (key != null)
					key.Close();
			}

			return ret;
		}

		/// <summary>
		/// Executes the save license key operation.
		/// </summary>
		/// <param name="tryWow">If TRUE, operation is performed both on Wow64 and native branches of the registry.</param>
		public override void Execute(bool tryWow)
		{
			RegistryKey key = null;
			int i = 0;
			try 
			{
				// Pass 0 writes the native branch and pass 1 writes Wow6432Node; pass 1 runs only
				// when tryWow is set.
				for (i = 0; i < (tryWow ? 2 : 1); i++)
				{
					if (i == 0)
						key = Registry.LocalMachine.OpenSubKey("Software", true);
					else
						key = Registry.LocalMachine.OpenSubKey("Software\\Wow6432Node", true);

					key = OpenOrCreateRegistrySubKey(key, "AllaVo", true);
					key = OpenOrCreateRegistrySubKey(key, "MailBee.NET Objects", true);

					if (key != null)
					{
						if (_licenseKey != null && _licenseKey.Length > 0)
						{
							// Saving key into the registry.
							key.SetValue(string.Format(@"{0}.LicenseKey", _productName), 
								SecureLicenseKey(_licenseKey));
						}
						else
						{
							// Removing key value from the registry.
							key.DeleteValue(string.Format(@"{0}.LicenseKey", _productName), false);
						}
					}
					else
					{
						// A missing Wow6432Node on pass 1 ends the loop quietly; only a missing
						// native branch is reported.
						if (i > 0)
							break;

						throw new ApplicationException(BRANCH_OPEN_FAILED);
					}

					key.Close();
					key = null;

					// In a 32-bit process the second pass is skipped.
					if (IntPtr.Size < 8)
						break;
				}
			}
			catch(System.Security.SecurityException sex)
			{
				// Failures on pass 1 are swallowed, so a successful native save is never reported
				// as failed.
				if (i == 0)
					throw new ApplicationException(WRONG_PERM, sex);
			}
			catch(System.IO.IOException ioex)
			{
				if (i == 0)
					throw new ApplicationException(IO_ERROR, ioex);
			}
			catch(Exception)
			{
				if (i == 0)
					throw;
			}
			finally 
			{
				if (key != null)
					key.Close();
			}
		}

		#region Support routines
		
		/// <summary>
		/// Always closes the parent key, so callers must not use it afterwards. A null input is
		/// passed through as null, so a failed step makes the rest of a chain yield null.
		/// </summary>
		private static RegistryKey OpenOrCreateRegistrySubKey(RegistryKey key, string subKeyName, bool writable)
		{
			if (key == null)
				return key;

			RegistryKey subKey = null;
			subKey = key.OpenSubKey(subKeyName, writable);
			if (subKey == null)
				subKey = key.CreateSubKey(subKeyName);
			key.Close();
			return subKey;
		}

		internal static string SecureLicenseKey(string key)
		{
			string ret = key;

			// Unanchored, so only the first match is kept and any text around it is dropped from
			// the result. A key that does not match is stored unchanged.
			const string licenseKeyPattern =
				@"(?<firstPart>\w{5})-(?<secondPart>\w{28})-(?<thirdPart>\w{4})";
			Regex re = new Regex(licenseKeyPattern, RegexOptions.IgnoreCase);
			Match m = re.Match(key);
			if (m.Success)
			{
				string firstPart = m.Groups["firstPart"].Value;
				string secondPart = m.Groups["secondPart"].Value;
				string thirdPart = m.Groups["thirdPart"].Value;

				byte[] secondPartBytes = HexStringToBytes(secondPart);
				byte[] thirdPartBytes = HexStringToBytes(thirdPart);
				
				secondPart = GetXoredStringFromBytes(secondPartBytes);
				thirdPart = GetXoredStringFromBytes(thirdPartBytes);

			    return string.Format("{0}-{1}-{2}", firstPart, secondPart, thirdPart);
			}
			else
				return ret;
		}

		private static byte[] HexStringToBytes(string hexString)
		{
			// Returns a byte arrey from the specified string of hexadecimal digits. 
			// The sequence of bytes may be empty.
			// Pre: hexString represents an even number of digits, e.g. 20FD42E5.
			// Post: If Pre is not true, returns an empty byte array.
			byte[] progressArr = new byte[0];
			// For an odd length the result is empty, so that part of the key is saved as an empty
			// string.
			if (hexString.Length % 2 == 0)
			{
				progressArr = new byte[hexString.Length / 2];
				int i = 0;
				for (int k = 0; k < hexString.Length; k += 2)
				{
					try 
					{
						string substr = hexString.Substring(k, 2);
						byte num = byte.Parse(substr, System.Globalization.NumberStyles.HexNumber);
						progressArr[i] = num;
						i++;
					}
					catch(System.FormatException)
					{
						// \w also matches non-hex characters. The first bad pair stops parsing,
						// and the remaining bytes stay zero, which encodes to "40" each.
						return progressArr;
					}
				}
			}
			return progressArr;
		}

		private static string BytesToHexString(byte[] bytes)
		{
			StringBuilder progressStr = new StringBuilder();
			string out1;
			foreach (byte num in bytes)
			{
				out1 = num.ToString("X");
				// Pads to two uppercase digits, e.g. 10 gives "A" then "0A".
				progressStr.Append(out1.Length > 1 ? out1 : "0" + out1);
			}

			return progressStr.ToString();
		}

		private static string GetXoredStringFromBytes(byte[] bytes)
		{
			// XOR with '@' (0x40) flips one bit, e.g. 0x4A ^ 0x40 = 0x0A; applying it twice
			// restores the byte. The input array is changed in place.
			for (int i = 0; i < bytes.Length; i++)
				bytes[i] = (byte) (bytes[i] ^ Convert.ToByte('@'));  
	
			return BytesToHexString(bytes);
		}

		#endregion

		#region String constants
		private const string IO_ERROR			= "Disk read/write failure";
		private const string WRONG_PERM			= "Insufficient permissions to access the registry key.";
		private const string BRANCH_OPEN_FAILED	= "HKLM/Software does not exist in the registry.";
        #endregion
	}
}
