using System;
using System.Globalization;
using System.Security.Cryptography;
using System.Text;

/// <summary>
/// Creates license keys of the form MN110-{data}-{checksum}.
/// </summary>
internal class MailBeeLicenseKeyCreator
{
	public static string CreateLicenseKey(int dataVersion, ProductsMask mask)
	{
		string firstPart = "MN110";
		string secondPart = CreateLicenseKeySecondPart(dataVersion, mask);
		string thirdPart = CreateLicenseKeyThirdPart(secondPart);
		return String.Format("{0}-{1}-{2}", firstPart, secondPart, thirdPart);
	}

	private static string CreateLicenseKeySecondPart(int dataVersion, ProductsMask productsMask)
	{
		byte version = Convert.ToByte(dataVersion);
		int maskValue = (int)productsMask;
		TimeSpan sinceBaseDate = DateTime.Now - new DateTime(2000, 1, 1);
		short days = (short)sinceBaseDate.Days;

		byte[] noise = new byte[7];
		using (RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider())
		{
			rng.GetNonZeroBytes(noise);
		}

		// version, products mask and creation day
		byte[] data = new byte[7];
		data[0] = version;
		Array.Copy(BitConverter.GetBytes(maskValue), 0, data, 1, 4);
		Array.Copy(BitConverter.GetBytes(days), 0, data, 5, 2);

		// data bytes alternate with random bytes
		byte[] mixed = new byte[14];
		for (int i = 0; i < data.Length; i++)
		{
			mixed[i * 2] = data[i];
			mixed[i * 2 + 1] = noise[i];
		}

		// everything is xored with the first random byte, which itself stays as is
		byte salt = mixed[1];
		for (int i = 0; i < mixed.Length; i++)
		{
			mixed[i] ^= salt;
		}
		mixed[1] = salt;

		return BytesToHexString(mixed);
	}

	internal static string CreateLicenseKeyThirdPart(string secondPart)
	{
		byte[] secondPartBytes = HexStringToBytes(secondPart);
		return BytesToHexString(GetDigestFromSecondPartBytes(secondPartBytes));
	}

	private static byte[] GetDigestFromSecondPartBytes(byte[] bytes)
	{
		byte[] hash;
		using (SHA1 sha = new SHA1CryptoServiceProvider())
		{
			hash = sha.ComputeHash(bytes);
		}

		for (int i = 0; i < hash.Length; i++)
		{
			hash[i] ^= 23;
		}

		hash = BitCyclingShift(hash);

		byte[] digest = new byte[2];
		Array.Copy(hash, 0, digest, 0, 2);
		return digest;
	}

	// shifts the whole array one bit to the left, the highest bit goes to the lowest position
	private static byte[] BitCyclingShift(byte[] byteArray)
	{
		int carry = 0;
		for (int i = byteArray.Length - 1; i >= 0; i--)
		{
			int shifted = byteArray[i] * 2 + carry;
			if (shifted > 255)
			{
				byteArray[i] = Convert.ToByte(shifted & 255);
				carry = 1;
			}
			else
			{
				byteArray[i] = Convert.ToByte(shifted);
				carry = 0;
			}
		}

		if (carry == 1)
			byteArray[byteArray.Length - 1]++;

		return byteArray;
	}

	internal static byte[] HexStringToBytes(string hexString)
	{
		byte[] result = new byte[0];
		if (hexString.Length % 2 == 0)
		{
			result = new byte[hexString.Length / 2];
			for (int i = 0; i < hexString.Length; i += 2)
			{
				result[i / 2] = byte.Parse(hexString.Substring(i, 2), NumberStyles.HexNumber);
			}
		}
		return result;
	}

	private static string BytesToHexString(byte[] bytes)
	{
		StringBuilder sb = new StringBuilder();
		foreach (byte b in bytes)
		{
			sb.Append(b.ToString("X2"));
		}
		return sb.ToString();
	}
}
