// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MailBee.Mime;
using MimeKit;
using MimeKit.Cryptography;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Utilities.Collections;
using BcCertificate = Org.BouncyCastle.X509.X509Certificate;

namespace MailBee.Security
{
	[Flags]
	public enum MessageVerificationFlags
	{
		None = 0,
		/// <summary>The signature does not match the content, or cannot be read.</summary>
		MessageTampered = 1,
		CertificateExpired = 2,
		/// <summary>No chain leads from the signer's certificate to one in the "Root" store.</summary>
		CertificateNotTrusted = 4,
		/// <summary>The signer's certificate is not issued to the From address.</summary>
		EmailAddressMismatch = 8,
		All = MessageTampered | CertificateExpired | CertificateNotTrusted | EmailAddressMismatch
	}

	public class SmimeResult
	{
		public MailMessage DecryptedMessage { get; internal set; }
		public MessageVerificationFlags VerificationResult { get; internal set; }
	}

	public class MailBeeSmimeWin32Exception : MailBeeException
	{
		public MailBeeSmimeWin32Exception(string message, int nativeErrorCode) : base(message)
		{
			NativeErrorCode = nativeErrorCode;
		}

		public int NativeErrorCode { get; private set; }
	}

	/// <summary>Signs, encrypts, decrypts and verifies messages with MimeKit's S/MIME over BouncyCastle.</summary>
	public class Smime
	{
		public Smime()
		{
			Global.CheckLicense(Global.LicenseKey, SaveKeyWinApp.ProductsMask.Powerup);
		}

		public MailMessage Sign(MailMessage message, Certificate certificate)
		{
			return MailMessage.FromMimeMessage(SmimeCore.Sign(message.Source ?? message.ToMimeMessage(), certificate));
		}

		public MailMessage Encrypt(MailMessage message, CertificateCollection certificates)
		{
			return MailMessage.FromMimeMessage(SmimeCore.Encrypt(message.Source ?? message.ToMimeMessage(), certificates));
		}

		public SmimeResult Decrypt(MailMessage message, params CertificateStore[] stores)
		{
			var keys = stores.Where(s => s != null).SelectMany(s => s.Certificates);
			return new SmimeResult { DecryptedMessage = MailMessage.FromMimeMessage(SmimeCore.Decrypt(message.Source ?? message.ToMimeMessage(), keys)) };
		}

		public SmimeResult Verify(MailMessage message, MessageVerificationFlags flags, CertificateStore extraCertificates)
		{
			var extra = extraCertificates == null ? Enumerable.Empty<Certificate>() : extraCertificates.Certificates;
			MimeMessage content;
			var result = new SmimeResult { VerificationResult = SmimeCore.Verify(message.Source ?? message.ToMimeMessage(), extra, out content) & flags };
			if (content != null)
				message.ReadFrom(content);
			return result;
		}
	}

	/// <summary>The S/MIME work both APIs share, on MimeKit messages.</summary>
	internal static class SmimeCore
	{
		const int NoKeyProperty = unchecked((int)0x8009200B), NoDecryptCert = unchecked((int)0x8009200C);

		/// <summary>A context that finds private keys among the certificates it is given.</summary>
		class Context : TemporarySecureMimeContext
		{
			public readonly List<Certificate> Keys = new List<Certificate>();
			public bool KeyFound;

			protected override AsymmetricKeyParameter GetPrivateKey(ISelector<BcCertificate> selector)
			{
				Certificate cert = Keys.FirstOrDefault(c => c.HasPrivateKey && selector.Match(c.Bc));
				KeyFound |= cert != null;
				return cert == null ? null : cert.PrivateKey;
			}
		}

		internal static bool IsSigned(MimeMessage m)
		{
			return m != null && (m.Body is MultipartSigned || (m.Body as ApplicationPkcs7Mime)?.SecureMimeType == SecureMimeType.SignedData);
		}

		internal static bool IsEncrypted(MimeMessage m)
		{
			var p = m?.Body as ApplicationPkcs7Mime;
			return p != null && (p.SecureMimeType == SecureMimeType.EnvelopedData || p.SecureMimeType == SecureMimeType.AuthEnvelopedData);
		}

		static MimeMessage WithBody(MimeMessage m, MimeEntity body)
		{
			var copy = new MemoryStream();
			m.WriteTo(copy);
			copy.Position = 0;
			MimeMessage result = MimeMessage.Load(copy);
			result.Body = body;
			return result;
		}

		internal static MimeMessage Sign(MimeMessage m, Certificate cert)
		{
			if (!cert.HasPrivateKey)
				throw new MailBeeSmimeWin32Exception("The certificate \"" + cert.IssuedTo + "\" has no private key to sign with.", NoKeyProperty);
			try
			{
				using (var ctx = new Context())
					return WithBody(m, MultipartSigned.Create(ctx, new CmsSigner(cert.Bc, cert.PrivateKey), m.Body));
			}
			catch (Exception ex) when (!(ex is MailBeeException))
			{
				throw new MailBeeException("The message could not be signed: " + ex.Message, ex);
			}
		}

		internal static MimeMessage Encrypt(MimeMessage m, IEnumerable<Certificate> certs)
		{
			try
			{
				var recipients = new CmsRecipientCollection();
				foreach (Certificate c in certs)
					recipients.Add(new CmsRecipient(c.Bc));
				using (var ctx = new Context())
					return WithBody(m, ApplicationPkcs7Mime.Encrypt(ctx, recipients, m.Body));
			}
			catch (Exception ex)
			{
				throw new MailBeeException("The message could not be encrypted: " + ex.Message, ex);
			}
		}

		internal static MimeMessage Decrypt(MimeMessage m, IEnumerable<Certificate> keys)
		{
			if (!IsEncrypted(m))
				throw new MailBeeException("The message is not encrypted.");
			using (var ctx = new Context())
			{
				ctx.Keys.AddRange(keys);
				try
				{
					return WithBody(m, ((ApplicationPkcs7Mime)m.Body).Decrypt(ctx));
				}
				catch (Exception ex) when (!ctx.KeyFound)
				{
					throw new MailBeeSmimeWin32Exception("Cannot find the certificate and private key for decryption. " + ex.Message, NoDecryptCert);
				}
				catch (Exception ex)
				{
					throw new MailBeeException("The message could not be decrypted: " + ex.Message, ex);
				}
			}
		}

		internal static MessageVerificationFlags Verify(MimeMessage m, IEnumerable<Certificate> extra, out MimeMessage content)
		{
			var signed = m.Body as MultipartSigned;
			content = null;
			if (!IsSigned(m))
				return MessageVerificationFlags.MessageTampered;
			var result = MessageVerificationFlags.None;
			using (var ctx = new Context())
			{
				DigitalSignatureCollection signatures;
				try
				{
					MimeEntity entity = null;
					signatures = signed != null ? signed.Verify(ctx) : ((ApplicationPkcs7Mime)m.Body).Verify(ctx, out entity);
					content = entity == null ? null : WithBody(m, entity);
				}
				catch (Exception)
				{
					return MessageVerificationFlags.MessageTampered;
				}
				foreach (IDigitalSignature sig in signatures)
				{
					try
					{
						if (!sig.Verify(true))
							result |= MessageVerificationFlags.MessageTampered;
					}
					catch (Exception)
					{
						result |= MessageVerificationFlags.MessageTampered;
					}
					BcCertificate cert = (sig.SignerCertificate as SecureMimeDigitalCertificate)?.Certificate;
					if (cert == null)
					{
						result |= MessageVerificationFlags.CertificateNotTrusted;
						continue;
					}
					if (!cert.IsValidNow)
						result |= MessageVerificationFlags.CertificateExpired;
					if (!IsTrusted(cert, extra))
						result |= MessageVerificationFlags.CertificateNotTrusted;
					string from = m.From.Mailboxes.Select(a => a.Address).FirstOrDefault() ?? string.Empty;
					if (!string.Equals(new Certificate(cert, null).EmailAddress, from, StringComparison.OrdinalIgnoreCase))
						result |= MessageVerificationFlags.EmailAddressMismatch;
				}
			}
			return result;
		}

		/// <summary>Climbs from the certificate through issuers in "CA", "Root" and the extra ones to a root of "Root".</summary>
		static bool IsTrusted(BcCertificate cert, IEnumerable<Certificate> extra)
		{
			var roots = new CertificateStore("Root").Certificates.Select(c => c.Bc).ToList();
			var pool = roots.Concat(new CertificateStore("CA").Certificates.Concat(extra).Select(c => c.Bc)).ToList();
			for (int depth = 0; depth < 8; depth++)
			{
				if (roots.Contains(cert))
					return true;
				BcCertificate issuer = pool.FirstOrDefault(c => c.SubjectDN.Equivalent(cert.IssuerDN) && SignedBy(cert, c));
				if (issuer == null || issuer.Equals(cert))
					return false;
				cert = issuer;
			}
			return false;
		}

		static bool SignedBy(BcCertificate cert, BcCertificate issuer)
		{
			try
			{
				cert.Verify(issuer.GetPublicKey());
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}
	}
}
