// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using MailBee.Security;
using MailKit.Security;

namespace MailBee.SmtpMail
{
	/// <summary>TLS with a relay server: its certificate and the TlsStarted event.</summary>
	public partial class Smtp
	{
		private EventHandler<TlsStartedEventArgs> tlsStarted;
		private SynchronizationContext tlsStartedContext;
		/// <summary>
		/// Raised once TLS is up with a server, its SslCertificates filled; on the SynchronizationContext
		/// of the code that attached the handler, while the send waits.
		/// </summary>
		public event EventHandler<TlsStartedEventArgs> TlsStarted
		{
			add { tlsStartedContext = SynchronizationContext.Current; tlsStarted += value; }
			remove { tlsStarted -= value; }
		}

		partial void OnServerCertificate(SmtpServer server, X509Certificate certificate, X509Chain chain, SslPolicyErrors errors, ref bool accept)
		{
			server.SslCertificates.Server = new Certificate(new X509Certificate2(certificate), errors);
		}

		partial void OnConnected(SmtpServer server)
		{
			if (!Client.IsSecure)
				return;
			EventHandler<TlsStartedEventArgs> handler = tlsStarted;
			if (handler == null)
				return;
			if (tlsStartedContext == null)
				handler(this, new TlsStartedEventArgs());
			else
				tlsStartedContext.Send(s => handler(this, new TlsStartedEventArgs()), null);
		}
	}

	public partial class SmtpServer
	{
		private SslStartupMode sslMode;

		public int Port { get { return PortNumber; } set { PortNumber = value; } }
		public string AccountName { get { return User; } set { User = value ?? string.Empty; } }
		public string Password { get { return Secret; } set { Secret = value ?? string.Empty; } }
		public AuthenticationMethods AuthMethods { get { return Methods; } set { Methods = value; } }

		/// <summary>TLS on connect, or STARTTLS; unset means no TLS.</summary>
		public SslStartupMode SslMode
		{
			get { return sslMode; }
			set
			{
				sslMode = value;
				Security = value == SslStartupMode.OnConnect ? SecureSocketOptions.SslOnConnect
					: value == SslStartupMode.UseStartTls ? SecureSocketOptions.StartTls : SecureSocketOptions.None;
			}
		}

		/// <summary>The server's certificate once TLS is up with it.</summary>
		public ClientServerCertificates SslCertificates { get; } = new ClientServerCertificates();
	}

	public partial class SmtpServerCollection
	{
		public SmtpServer this[int index] { get { return Items[index]; } }

		public void Add(SmtpServer server)
		{
			Items.Add(server);
		}
	}
}
