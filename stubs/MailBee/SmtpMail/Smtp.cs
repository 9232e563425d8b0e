// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Threading.Tasks;
using MailBee.DnsMX;
using MailBee.Mime;
using MailKit;
using MailKit.Net.Smtp;
using MailKit.Security;
using MimeKit;

namespace MailBee.SmtpMail
{
	/// <summary>
	/// Sends Message through the relay servers in SmtpServers, or, when that list is empty,
	/// straight to each recipient domain's mail exchanger found through DnsServers.
	/// </summary>
	public partial class Smtp
	{
		private CancellationTokenSource abort = new CancellationTokenSource();
		private readonly List<MailboxAddress> refused = new List<MailboxAddress>();

		/// <summary>The connection to the server while a send runs.</summary>
		internal SmtpClient Client;

		public Smtp()
		{
			Global.CheckLicense(Global.LicenseKey, SaveKeyWinApp.ProductsMask.Smtp);
		}

		public SmtpServerCollection SmtpServers { get; } = new SmtpServerCollection();
		public DnsServerCollection DnsServers { get; } = new DnsServerCollection();
		public Logger Log { get; } = new Logger();
		public MailMessage Message { get; set; } = new MailMessage();

		public EmailAddress From { get { return Message.From; } }
		public EmailAddressCollection To { get { return Message.To; } }
		public EmailAddressCollection Cc { get { return Message.Cc; } }
		public EmailAddressCollection Bcc { get { return Message.Bcc; } }

		public string Subject
		{
			get { return Message.Subject; }
			set { Message.Subject = value; }
		}

		public bool IsConnected { get { return Client != null && Client.IsConnected; } }

		/// <summary>The recipients the servers refused in the last send.</summary>
		public EmailAddressCollection GetRefusedRecipients()
		{
			var result = new EmailAddressCollection();
			lock (refused)
				foreach (MailboxAddress mailbox in refused)
				{
					var address = new EmailAddress();
					address.SetFrom(mailbox);
					result.Add(address);
				}
			return result;
		}

		/// <summary>Sends the message; True once at least one recipient took it. The key set by then is checked too.</summary>
		public bool Send()
		{
			Global.CheckLicense(Global.LicenseKey, SaveKeyWinApp.ProductsMask.Smtp);
			abort = new CancellationTokenSource();
			lock (refused)
				refused.Clear();
			MimeMessage mime = BuildMessage();
			MailboxAddress sender = mime.From.Mailboxes.FirstOrDefault();
			List<MailboxAddress> recipients = mime.To.Mailboxes.Concat(mime.Cc.Mailboxes).Concat(mime.Bcc.Mailboxes).ToList();
			if (sender == null || recipients.Count == 0)
				throw new MailBeeException("The message needs a sender and at least one recipient.");
			try
			{
				if (SmtpServers.Items.Count > 0)
				{
					Exception last = null;
					foreach (SmtpServer server in SmtpServers.Items)
					{
						try
						{
							Connect(server);
						}
						catch (MailBeeConnectionException ex)
						{
							last = ex;
							continue;
						}
						Login(server);
						Deliver(mime, sender, recipients);
						Disconnect();
						return true;
					}
					throw last;
				}
				return SendThroughMx(mime, sender, recipients);
			}
			catch (MailBeeException)
			{
				Close();
				throw;
			}
			catch (Exception ex)
			{
				Close();
				throw Translate(ex);
			}
		}

		public Task<bool> SendAsync()
		{
			return Task.Run(() => Send());
		}

		/// <summary>Makes the pending send throw MailBeeUserAbortException.</summary>
		public void Abort()
		{
			abort.Cancel();
		}

		public bool Disconnect()
		{
			try
			{
				if (IsConnected)
					Client.Disconnect(true);
			}
			catch (Exception ex)
			{
				throw Translate(ex);
			}
			finally
			{
				Close();
			}
			return true;
		}

		/// <summary>The MIME message to send, built from Message and dated now.</summary>
		internal MimeMessage BuildMessage()
		{
			MimeMessage mime = Message.ToMimeMessage();
			mime.Date = DateTimeOffset.Now;
			OnMessageBuilt(ref mime);
			return mime;
		}

		/// <summary>
		/// Connects Client to the server (TLS as the server's settings ask) and raises OnConnected.
		/// Server certificates are accepted (self-signed test hosts) unless OnServerCertificate refuses.
		/// </summary>
		internal void Connect(SmtpServer server)
		{
			Close();
			Client = new RefusalsClient(this, Log.ForProtocol());
			Client.ServerCertificateValidationCallback = (sender, certificate, chain, errors) =>
			{
				bool accept = true;
				OnServerCertificate(server, certificate, chain, errors, ref accept);
				return accept;
			};
			try
			{
				Client.Connect(server.Name, server.PortNumber, server.Security, abort.Token);
			}
			catch (Exception ex) when (ex is SocketException || ex is IOException || ex is TimeoutException)
			{
				throw new MailBeeConnectionException("Could not connect to " + server.Name + ":" + server.PortNumber + ". " + ex.Message, ex);
			}
			catch (Exception ex)
			{
				throw Translate(ex);
			}
			OnConnected(server);
		}

		partial void OnMessageBuilt(ref MimeMessage mime);
		partial void OnConnected(SmtpServer server);
		partial void OnServerCertificate(SmtpServer server, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors, ref bool accept);

		// The strongest of the asked methods that the server offers; Auto lets MailKit choose.
		private static readonly KeyValuePair<AuthenticationMethods, string>[] Mechanisms =
		{
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslNtlm, "NTLM"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslCramMD5, "CRAM-MD5"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslPlain, "PLAIN"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslLogin, "LOGIN"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.Regular, "LOGIN")
		};

		internal void Login(SmtpServer server)
		{
			if (server.Methods == AuthenticationMethods.None)
				return;
			var credentials = new NetworkCredential(server.User, server.Secret);
			try
			{
				if ((server.Methods & AuthenticationMethods.Auto) != 0)
				{
					Client.Authenticate(credentials, abort.Token);
					return;
				}
				foreach (KeyValuePair<AuthenticationMethods, string> m in Mechanisms)
					if ((server.Methods & m.Key) != 0 && Client.AuthenticationMechanisms.Contains(m.Value))
					{
						Client.Authenticate(SaslMechanism.Create(m.Value, credentials), abort.Token);
						return;
					}
			}
			catch (Exception ex)
			{
				throw Translate(ex);
			}
			throw new MailBeeException("The server " + server.Name + " supports none of the asked authentication methods (" + server.Methods + ").");
		}

		private void Deliver(MimeMessage mime, MailboxAddress sender, IEnumerable<MailboxAddress> recipients)
		{
			Client.Send(mime, sender, recipients, abort.Token);
		}

		// Groups the recipients by domain and hands each group to the first of the domain's mail
		// exchangers that answers on port 25. A domain that fails has its recipients refused; the
		// send fails only when no recipient took the message.
		private bool SendThroughMx(MimeMessage mime, MailboxAddress sender, List<MailboxAddress> recipients)
		{
			Exception last = null;
			foreach (IGrouping<string, MailboxAddress> domain in recipients.GroupBy(r => r.Domain.ToLowerInvariant()))
			{
				try
				{
					List<IPAddress> hosts = DnsServers.LookupMx(domain.Key);
					if (hosts.Count == 0)
						throw new MailBeeException("The domain " + domain.Key + " has no MX record.");
					for (int i = 0; ; i++)
					{
						try
						{
							Connect(new SmtpServer { Name = hosts[i].ToString() });
							break;
						}
						catch (MailBeeConnectionException) when (i + 1 < hosts.Count)
						{
						}
					}
					Deliver(mime, sender, domain);
					Disconnect();
				}
				catch (Exception ex) when (!(ex is MailBeeUserAbortException) && !abort.IsCancellationRequested)
				{
					Close();
					last = ex is MailBeeException ? ex : Translate(ex);
					foreach (MailboxAddress r in domain)
						AddRefused(r);
				}
			}
			if (refused.Count == recipients.Count)
				throw last;
			return true;
		}

		private void AddRefused(MailboxAddress mailbox)
		{
			lock (refused)
				if (!refused.Any(r => r.Address == mailbox.Address))
					refused.Add(mailbox);
		}

		private void Close()
		{
			if (Client != null)
				Client.Dispose();
			Client = null;
		}

		/// <summary>The stand-in's exception for a MailKit or network failure.</summary>
		internal MailBeeException Translate(Exception ex)
		{
			if (ex is MailBeeException)
				return (MailBeeException)ex;
			if (ex is OperationCanceledException && abort.IsCancellationRequested)
				return new MailBeeUserAbortException();
			if (ex is SocketException || ex is IOException)
				return new MailBeeConnectionException("The connection to the server failed. " + ex.Message, ex);
			if (ex is SmtpCommandException)
			{
				var command = (SmtpCommandException)ex;
				return new MailBeeException("The server replied: " + (int)command.StatusCode + " " + command.Message, ex);
			}
			if (ex is AuthenticationException)
				return new MailBeeException("The server refused the login. " + ex.Message, ex);
			return new MailBeeException(ex.Message, ex);
		}

		// Records refused recipients instead of failing the whole send.
		private class RefusalsClient : SmtpClient
		{
			private readonly Smtp owner;

			public RefusalsClient(Smtp owner, IProtocolLogger log) : base(log)
			{
				this.owner = owner;
			}

			protected override void OnRecipientNotAccepted(MimeMessage message, MailboxAddress mailbox, SmtpResponse response)
			{
				owner.AddRefused(mailbox);
			}

			protected override void OnNoRecipientsAccepted(MimeMessage message)
			{
				throw new SmtpCommandException(SmtpErrorCode.RecipientNotAccepted, SmtpStatusCode.MailboxUnavailable, "No recipient was accepted.");
			}
		}
	}
}
