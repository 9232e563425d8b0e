// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using BcCertificate = Org.BouncyCastle.X509.X509Certificate;

namespace MailBee.Security
{
	public enum CertFileType
	{
		Cer = 0,
		P7B = 1,
		PFX = 2
	}

	public enum CertStoreType
	{
		/// <summary>A store of the current user (Mono keeps them under ~/.config/.mono/certs).</summary>
		System = 0,
		/// <summary>A .pfx file opened with its password.</summary>
		PFXFile = 1
	}

	[Flags]
	public enum CertificateFields
	{
		EmailAddress = 1,
		/// <summary>Issued to, subject, issuer, serial number and e-mail address.</summary>
		All = 0xFFFF
	}

	/// <summary>A certificate, also held as BouncyCastle's, with its private key where it has one.</summary>
	public partial class Certificate
	{
		private BcCertificate bc;
		private AsymmetricKeyParameter key;
		private string alias = string.Empty;

		internal Certificate(BcCertificate cert, AsymmetricKeyParameter privateKey)
		{
			bc = cert;
			key = privateKey;
			X509 = new X509Certificate2(cert.GetEncoded());
		}

		public Certificate(string fileName, CertFileType type, string password)
		{
			if (type == CertFileType.PFX)
			{
				Certificate first = LoadPfx(fileName, password).FirstOrDefault(c => c.key != null);
				if (first == null)
					throw new MailBeeCertificateStoreWin32Exception("The PFX file holds no certificate with a private key.", unchecked((int)0x80092004));
				bc = first.bc;
				key = first.key;
			}
			else
			{
				try
				{
					using (Stream s = System.IO.File.OpenRead(fileName))
						bc = new Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(s);
				}
				catch (Exception ex)
				{
					throw new MailBeeCertificateStoreWin32Exception("The certificate could not be loaded: " + ex.Message, ex is FileNotFoundException ? 2 : unchecked((int)0x8009310B));
				}
				if (bc == null)
					throw new MailBeeCertificateStoreWin32Exception("The file holds no certificate.", unchecked((int)0x8009310B));
			}
			X509 = new X509Certificate2(bc.GetEncoded());
		}

		internal BcCertificate Bc { get { return bc ?? (bc = DotNetUtilities.FromX509Certificate(X509)); } }

		internal static List<Certificate> LoadPfx(string fileName, string password)
		{
			var store = new Pkcs12StoreBuilder().Build();
			try
			{
				using (Stream s = System.IO.File.OpenRead(fileName))
					store.Load(s, (password ?? string.Empty).ToCharArray());
			}
			catch (Exception ex) when (ex is IOException || ex is ArgumentException || ex is UnauthorizedAccessException || ex is NotSupportedException)
			{
				// ERROR_INVALID_PASSWORD (86) for a MAC that does not match, as the system reports it
				throw new MailBeeCertificateStoreWin32Exception("The PFX file could not be opened: " + ex.Message,
					ex is IOException && !(ex is FileNotFoundException || ex is DirectoryNotFoundException) ? 86 : 2);
			}
			var result = new List<Certificate>();
			foreach (string alias in store.Aliases)
			{
				X509CertificateEntry entry = store.GetCertificate(alias);
				if (entry != null)
					result.Add(new Certificate(entry.Certificate, store.IsKeyEntry(alias) ? store.GetKey(alias).Key : null) { alias = alias });
			}
			return result;
		}

		public string EmailAddress
		{
			get
			{
				var alt = Bc.GetSubjectAlternativeNames();
				if (alt != null)
					foreach (IList<object> name in alt)
						if ((int)name[0] == 1)
							return name[1].ToString();
				return Bc.SubjectDN.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.EmailAddress).FirstOrDefault() ?? string.Empty;
			}
		}

		/// <summary>The friendly name a store or PFX file gives the certificate.</summary>
		internal string FriendlyName { get { return alias.Length > 0 ? alias : X509.FriendlyName; } }

		public bool HasPrivateKey { get { return key != null || X509.HasPrivateKey; } }

		/// <summary>The private key; Mono's key pair store gives it for a certificate of a system store.</summary>
		internal AsymmetricKeyParameter PrivateKey
		{
			get
			{
				if (key == null && X509.HasPrivateKey)
					key = DotNetUtilities.GetRsaKeyPair(((RSA)X509.PrivateKey).ExportParameters(true)).Private;
				return key;
			}
		}

		internal bool Matches(string text, CertificateFields fields)
		{
			if (string.IsNullOrEmpty(text))
				return true;
			var values = new List<string> { EmailAddress };
			if (fields != CertificateFields.EmailAddress)
				values.AddRange(new[] { IssuedTo, Bc.SubjectDN.ToString(), Bc.IssuerDN.ToString(), Bc.SerialNumber.ToString(16) });
			return values.Any(v => v.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0);
		}
	}

	public class CertificateCollection : IEnumerable<Certificate>
	{
		private readonly List<Certificate> items = new List<Certificate>();

		public int Count { get { return items.Count; } }
		public Certificate this[int index] { get { return items[index]; } }
		public void Add(Certificate cert) { items.Add(cert); }
		public void Clear() { items.Clear(); }
		public IEnumerator<Certificate> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>A store of the current user ("MY", "AddressBook", "CA", "Root"), or a .pfx file with its password.</summary>
	public class CertificateStore
	{
		private readonly List<Certificate> certs = new List<Certificate>();

		public CertificateStore(string name) : this(name, CertStoreType.System, null) { }

		public CertificateStore(string name, CertStoreType type, string password)
		{
			if (type == CertStoreType.PFXFile)
			{
				certs.AddRange(Certificate.LoadPfx(name, password));
				return;
			}
			X509Store store;
			OpenFlags flags = OpenFlags.ReadOnly;
			switch ((name ?? string.Empty).ToUpperInvariant())
			{
				case "MY": store = new X509Store(StoreName.My, StoreLocation.CurrentUser); break;
				case "ADDRESSBOOK": store = new X509Store(StoreName.AddressBook, StoreLocation.CurrentUser); break;
				case "CA": store = new X509Store(StoreName.CertificateAuthority, StoreLocation.CurrentUser); break;
				case "ROOT": store = new X509Store(StoreName.Root, StoreLocation.CurrentUser); break;
				default: store = new X509Store(name ?? string.Empty, StoreLocation.CurrentUser); flags |= OpenFlags.OpenExistingOnly; break;
			}
			try
			{
				store.Open(flags);
				foreach (X509Certificate2 c in store.Certificates)
					certs.Add(new Certificate(c));
			}
			catch (Exception ex) when (ex is CryptographicException || ex is ArgumentException || ex is IOException)
			{
				// ERROR_FILE_NOT_FOUND, as the system reports a store that cannot be opened
				throw new MailBeeCertificateStoreWin32Exception("The certificate store \"" + name + "\" could not be opened: " + ex.Message, 2);
			}
			finally
			{
				store.Close();
			}
		}

		public CertificateCollection FindCertificates(string search, CertificateFields fields)
		{
			var result = new CertificateCollection();
			foreach (Certificate c in certs.Where(c => c.Matches(search, fields)))
				result.Add(c);
			return result;
		}

		public CertificateCollection GetAllCertificates()
		{
			return FindCertificates(null, CertificateFields.All);
		}

		internal IEnumerable<Certificate> Certificates { get { return certs; } }
	}

	public class MailBeeCertificateStoreWin32Exception : MailBeeException
	{
		public MailBeeCertificateStoreWin32Exception(string message, int nativeErrorCode) : base(message)
		{
			NativeErrorCode = nativeErrorCode;
		}

		public int NativeErrorCode { get; private set; }
	}
}
