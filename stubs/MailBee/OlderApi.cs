// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using MailBee.Mime;
using MailBee.Security;
using MailKit;
using MailKit.Net.Pop3;
using MailKit.Net.Smtp;
using MailKit.Security;
using MimeKit;

// The older API of the component (one object per protocol, error codes instead of exceptions),
// as 009's SMIME_Demo calls it. The work is done by MailKit and by the S/MIME code of MailBee.Security.
namespace MailBee
{
	public class MessageClass
	{
		private string fromAddr = string.Empty, toAddr = string.Empty, subject = string.Empty, bodyText = string.Empty;
		private MimeMessage mime;

		public string FromAddr { get { return fromAddr; } set { fromAddr = value ?? string.Empty; mime = null; } }
		public string ToAddr { get { return toAddr; } set { toAddr = value ?? string.Empty; mime = null; } }
		public string Subject { get { return subject; } set { subject = value ?? string.Empty; mime = null; } }
		public string BodyText { get { return bodyText; } set { bodyText = value ?? string.Empty; mime = null; } }

		/// <summary>The MIME message as built from the fields, or as signed, encrypted or received.</summary>
		internal MimeMessage ToMime()
		{
			if (mime == null)
			{
				var m = new MailMessage { Subject = subject, BodyPlainText = bodyText };
				m.From.AsString = fromAddr;
				m.To.AsString = toAddr;
				mime = m.ToMimeMessage();
			}
			return mime;
		}

		internal static MessageClass FromMime(MimeMessage m)
		{
			MailMessage msg = MailMessage.FromMimeMessage(m);
			return new MessageClass { FromAddr = msg.From.AsString, ToAddr = msg.To.AsString, Subject = msg.Subject, BodyText = msg.BodyPlainText, mime = m };
		}
	}

	/// <summary>What the mailer objects share: the last error as code, text and server reply.</summary>
	public abstract class MailerClass
	{
		public string LicenseKey { get; set; } = string.Empty;
		public string ServerName { get; set; } = string.Empty;
		public string UserName { get; set; } = string.Empty;
		public string Password { get; set; } = string.Empty;
		public int ErrCode { get; private set; }
		public string ErrDesc { get; private set; } = string.Empty;
		public string ServerResponse { get; private set; } = string.Empty;
		public bool IsError { get { return ErrCode != 0; } }

		/// <summary>Runs the work; a failure sets the error, with the given code for a refused login or request.</summary>
		protected bool Try(Action work, int failure)
		{
			ErrCode = 0; ErrDesc = string.Empty; ServerResponse = string.Empty;
			try
			{
				work();
				return true;
			}
			catch (Exception ex)
			{
				var socket = ex as SocketException;
				if (socket != null)
					ErrCode = socket.SocketErrorCode == SocketError.HostNotFound || socket.SocketErrorCode == SocketError.NoData ? 3 : 4;
				else if (ex is TimeoutException)
					ErrCode = 5;
				else if (ex is ServiceNotConnectedException || ex is IOException)
					ErrCode = 6;
				else if (ex is AuthenticationException || ex is InvalidOperationException)
					ErrCode = failure;
				else if (ex is SmtpCommandException)
				{
					var smtp = (SmtpCommandException)ex;
					ErrCode = smtp.ErrorCode == SmtpErrorCode.SenderNotAccepted ? 122 : smtp.ErrorCode == SmtpErrorCode.RecipientNotAccepted ? 123 : 116;
					ServerResponse = (int)smtp.StatusCode + " " + smtp.Message;
				}
				else if (ex is CommandException || ex is ProtocolException)
					ErrCode = 8;
				else
					ErrCode = 1;
				ErrDesc = ex.Message;
				return false;
			}
		}
	}

	public class SMTPClass : MailerClass
	{
		private SmtpClient client;

		/// <summary>0: no authentication; any other value: the method the server and MailKit agree on.</summary>
		public int AuthMethod { get; set; }
		public int PortNumber { get; set; } = 25;
		public MessageClass Message { get; set; } = new MessageClass();

		public bool Connect()
		{
			return Try(() =>
			{
				Global.CheckLicense(LicenseKey, SaveKeyWinApp.ProductsMask.Smtp);
				client = new SmtpClient();
				client.Connect(ServerName, PortNumber, SecureSocketOptions.None);
				if (AuthMethod != 0)
					client.Authenticate(UserName, Password);
			}, 114);
		}

		public bool Send()
		{
			MimeMessage m = Message.ToMime();
			if (m.From.Count > 0 && m.To.Count > 0)
				return Try(() => client.Send(m), 114);
			Try(() => { throw new InvalidOperationException("At least one sender and recipient must be specified."); }, 121);
			return false;
		}

		public bool Disconnect()
		{
			return Try(() => { if (client != null && client.IsConnected) client.Disconnect(true); }, 114);
		}
	}

	public class POP3Class : MailerClass
	{
		private Pop3Client client;

		public int PortNumber { get; set; } = 110;

		public int MessageCount { get { return client != null && client.IsConnected ? client.Count : 0; } }

		public bool Connect(string serverName, int portNumber, string userName, string password)
		{
			return Try(() =>
			{
				Global.CheckLicense(LicenseKey, SaveKeyWinApp.ProductsMask.Pop3);
				client = new Pop3Client();
				client.Connect(serverName, portNumber, SecureSocketOptions.None);
				client.Authenticate(userName, password);
			}, 213);
		}

		/// <summary>Message numbers start at 1.</summary>
		public MessageClass RetrieveSingleMessage(int index)
		{
			MessageClass result = null;
			Try(() => result = MessageClass.FromMime(client.GetMessage(index - 1)), 213);
			return result;
		}

		public bool Disconnect()
		{
			return Try(() => { if (client != null && client.IsConnected) client.Disconnect(true); }, 213);
		}
	}

	public class SMIMEClass
	{
		private Certificate senderCert;
		private readonly List<Certificate> recipientCerts = new List<Certificate>();

		public string LicenseKey { get; set; } = string.Empty;
		public MessageClass Message { get; set; } = new MessageClass();
		public int SMIMEError { get; private set; }
		public int SMIMESpecificError { get; private set; }

		public bool Licensed
		{
			get
			{
				try
				{
					Global.CheckLicense(LicenseKey, SaveKeyWinApp.ProductsMask.Powerup);
					return true;
				}
				catch (MailBeeLicenseException)
				{
					return false;
				}
			}
		}

		public bool Encrypted { get { return SmimeCore.IsEncrypted(Message.ToMime()); } }
		public bool Signed { get { return SmimeCore.IsSigned(Message.ToMime()); } }

		/// <summary>storeType: 0 a system store by name, 1 a certificate file, 2 a PFX file with its password.</summary>
		public void SelectSenderCert(string storeName, int storeType, string issuedTo, string issuedBy, string friendlyName, string password)
		{
			senderCert = null;
			Run(47, () => senderCert = Pick(storeName, storeType, issuedTo, issuedBy, friendlyName, password, true));
		}

		public void AddRecipientCert(string storeName, int storeType, string issuedTo, string issuedBy, string friendlyName)
		{
			Run(47, () => recipientCerts.Add(Pick(storeName, storeType, issuedTo, issuedBy, friendlyName, null, false)));
		}

		public void Sign()
		{
			if (SMIMEError == 0 && SMIMESpecificError == 0)
				Run(45, () => Message = MessageClass.FromMime(SmimeCore.Sign(Message.ToMime(), senderCert)));
		}

		public void Encrypt()
		{
			if (SMIMEError == 0 && SMIMESpecificError == 0)
				Run(43, () => Message = MessageClass.FromMime(SmimeCore.Encrypt(Message.ToMime(), recipientCerts)));
		}

		public void Decrypt()
		{
			if (SMIMEError == 0 && SMIMESpecificError == 0)
				Run(44, () => Message = MessageClass.FromMime(SmimeCore.Decrypt(Message.ToMime(), new[] { senderCert })));
		}

		/// <summary>A signature that fails gives 41, with the failing MessageVerificationFlags as the specific error.</summary>
		public void Verify()
		{
			MessageVerificationFlags flags = MessageVerificationFlags.None;
			MimeMessage content = null;
			if (Run(41, () => flags = SmimeCore.Verify(Message.ToMime(), Enumerable.Empty<Certificate>(), out content)) && flags != MessageVerificationFlags.None)
			{
				SMIMEError = 41;
				SMIMESpecificError = (int)flags;
			}
			if (content != null)
				Message = MessageClass.FromMime(content);
		}

		private bool Run(int failure, Action work)
		{
			SMIMEError = 0;
			SMIMESpecificError = 0;
			try
			{
				work();
				return true;
			}
			catch (MailBeeCertificateStoreWin32Exception ex)
			{
				SMIMEError = ex.NativeErrorCode == 86 ? 46 : ex.NativeErrorCode == 2 ? 42 : failure;
				SMIMESpecificError = ex.NativeErrorCode;
			}
			catch (MailBeeSmimeWin32Exception ex)
			{
				SMIMEError = failure;
				SMIMESpecificError = ex.NativeErrorCode;
			}
			catch (MailBeeLicenseException)
			{
				SMIMEError = 48;
			}
			catch (Exception)
			{
				SMIMEError = failure;
			}
			return false;
		}

		private static Certificate Pick(string storeName, int storeType, string issuedTo, string issuedBy, string friendlyName, string password, bool withKey)
		{
			IEnumerable<Certificate> certs;
			if (storeType == 1)
				certs = new[] { new Certificate(storeName, Path.GetExtension(storeName).ToLowerInvariant() == ".p7b" ? CertFileType.P7B : CertFileType.Cer, null) };
			else
				certs = new CertificateStore(storeName, storeType == 2 ? CertStoreType.PFXFile : CertStoreType.System, password).Certificates;
			Certificate cert = certs.FirstOrDefault(c => (!withKey || c.HasPrivateKey)
				&& (string.IsNullOrEmpty(issuedTo) || string.Equals(c.IssuedTo, issuedTo, StringComparison.OrdinalIgnoreCase))
				&& (string.IsNullOrEmpty(issuedBy) || string.Equals(c.IssuedBy, issuedBy, StringComparison.OrdinalIgnoreCase))
				&& (string.IsNullOrEmpty(friendlyName) || string.Equals(c.FriendlyName, friendlyName, StringComparison.OrdinalIgnoreCase)));
			if (cert == null)
				throw new MailBeeException("The digital certificate was not found.");
			return cert;
		}
	}
}
