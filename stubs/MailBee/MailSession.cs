// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Threading.Tasks;
using MailKit;
using MailKit.Security;
using MailBee.Security;

namespace MailBee
{
	/// <summary>
	/// What Pop3 and Imap share: connecting in the chosen TLS mode, keeping the server certificate,
	/// logging in with the chosen methods, Abort, and turning every failure into a MailBeeException.
	/// </summary>
	internal class MailSession
	{
		private readonly MailService client;
		private CancellationTokenSource cts = new CancellationTokenSource();
		private string host;
		private int port;

		public MailSession(MailService client)
		{
			this.client = client;
			client.CheckCertificateRevocation = false;
			// The certificate is kept for SslCertificates and accepted; Validate() judges it.
			client.ServerCertificateValidationCallback = (sender, cert, chain, errors) =>
			{
				Certificates.Server = new Certificate(new X509Certificate2(cert), errors);
				return true;
			};
		}

		public SslStartupMode SslMode { get; set; }
		public ClientServerCertificates Certificates { get; } = new ClientServerCertificates();
		public bool IsConnected { get { return client.IsConnected; } }

		public void Abort()
		{
			CancellationTokenSource pending = cts;
			cts = new CancellationTokenSource();
			pending.Cancel();
		}

		/// <summary>Runs one call of the component; any failure comes out as a MailBeeException.</summary>
		public async Task<T> Run<T>(Func<CancellationToken, Task<T>> call)
		{
			CancellationToken token = cts.Token;
			try
			{
				T result = await call(token);
				// An abort that came after the call's last step, before its caller went on, still
				// counts: the caller sees the call aborted.
				if (token.IsCancellationRequested)
					throw new MailBeeUserAbortException();
				return result;
			}
			catch (Exception ex) when (!(ex is MailBeeException))
			{
				if (token.IsCancellationRequested)
					throw new MailBeeUserAbortException();
				if (ex is SslHandshakeException || ex is System.Security.Authentication.AuthenticationException)
					throw new MailBeeSslWin32Exception(ex.Message.Split('\n')[0].Trim(), ex);
				if (ex is SocketException)
					throw new MailBeeConnectionException(ex.Message, ex);
				throw new MailBeeException(ex.Message, ex);
			}
		}

		public Task Run(Func<CancellationToken, Task> call)
		{
			return Run(async t => { await call(t); return true; });
		}

		/// <summary>Runs an asynchronous call to its end on a worker thread (the synchronous methods).</summary>
		public static T Wait<T>(Func<Task<T>> call)
		{
			return Task.Run(call).GetAwaiter().GetResult();
		}

		public static void Wait(Func<Task> call)
		{
			Task.Run(call).GetAwaiter().GetResult();
		}

		/// <summary>Port 0 means the protocol's default port for the TLS mode.</summary>
		public Task Connect(string host, int port)
		{
			this.host = host;
			this.port = port;
			Certificates.Server = null;
			SecureSocketOptions options = SslMode == SslStartupMode.OnConnect ? SecureSocketOptions.SslOnConnect
				: SslMode == SslStartupMode.UseStartTls ? SecureSocketOptions.StartTls : SecureSocketOptions.None;
			return Run(t => client.ConnectAsync(host, port, options, t));
		}

		/// <summary>Switches a plain connection to TLS; a connection already in TLS stays as it is.</summary>
		public Task StartTls()
		{
			return Run(async t =>
			{
				if (client.IsSecure)
					return;
				await client.DisconnectAsync(true, t);
				await client.ConnectAsync(host, port, SecureSocketOptions.StartTls, t);
			});
		}

		// The methods in the order a login tries them; null stands for the protocol's own
		// clear-text login (POP3 USER/PASS or APOP, IMAP LOGIN).
		private static readonly KeyValuePair<AuthenticationMethods, string>[] strongestFirst =
		{
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslNtlm, "NTLM"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslCramMD5, "CRAM-MD5"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslLogin, "LOGIN"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.SaslPlain, "PLAIN"),
			new KeyValuePair<AuthenticationMethods, string>(AuthenticationMethods.Regular, null)
		};

		/// <summary>
		/// Logs in with the strongest of the given methods the server offers (the simplest first with
		/// PreferSimpleMethods); Auto allows them all.
		/// </summary>
		public Task Login(string user, string password, AuthenticationMethods methods, AuthenticationOptions options)
		{
			return Run(async t =>
			{
				var credentials = new NetworkCredential(user, password);
				IEnumerable<KeyValuePair<AuthenticationMethods, string>> order = strongestFirst;
				if ((options & AuthenticationOptions.PreferSimpleMethods) != 0)
					order = order.Reverse();
				foreach (var method in order)
				{
					if ((methods & (method.Key | AuthenticationMethods.Auto)) == 0)
						continue;
					if (method.Value == null)
					{
						client.AuthenticationMechanisms.Clear();
						await client.AuthenticateAsync(credentials, t);
						return;
					}
					if (client.AuthenticationMechanisms.Contains(method.Value))
					{
						await client.AuthenticateAsync(SaslMechanism.Create(method.Value, credentials), t);
						return;
					}
				}
				throw new MailBeeException("The server supports none of the authentication methods chosen.");
			});
		}

		public Task Disconnect()
		{
			return Run(t => client.DisconnectAsync(true, t));
		}

		public void Dispose()
		{
			try
			{
				if (client.IsConnected)
					client.Disconnect(true);
			}
			catch (Exception)
			{
			}
			client.Dispose();
		}
	}

	/// <summary>Reports bytes received on the thread or SynchronizationContext that started the download.</summary>
	internal class ChunkProgress : ITransferProgress
	{
		private readonly SynchronizationContext context = SynchronizationContext.Current;
		private readonly Action<long> report;

		public ChunkProgress(Action<long> report) { this.report = report; }

		public void Report(long bytesTransferred, long totalSize) { Report(bytesTransferred); }

		public void Report(long bytesTransferred)
		{
			if (context == null)
				report(bytesTransferred);
			else
				context.Post(s => report(bytesTransferred), null);
		}
	}
}
