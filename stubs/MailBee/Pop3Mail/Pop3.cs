// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using MailKit.Net.Pop3;
using MailBee.Mime;
using MailBee.Security;

namespace MailBee.Pop3Mail
{
	[Flags]
	public enum Pop3AuthenticationMethods
	{
		/// <summary>The strongest method the server offers.</summary>
		Auto = 0,
		/// <summary>USER and PASS.</summary>
		UserPassword = 1,
		/// <summary>APOP, where the server offers it.</summary>
		AuthPop = 2
	}

	public delegate void Pop3MessageDownloadedEventHandler(object sender, Pop3MessageDownloadedEventArgs e);

	public class Pop3MessageDownloadedEventArgs : EventArgs
	{
	}

	public delegate void Pop3MessageDataChunkReceivedEventHandler(object sender, Pop3MessageDataChunkReceivedEventArgs e);

	public class Pop3MessageDataChunkReceivedEventArgs : EventArgs
	{
		internal Pop3MessageDataChunkReceivedEventArgs(long total) { TotalBytesReceived = total; }

		/// <summary>The bytes of the message received so far.</summary>
		public long TotalBytesReceived { get; }
	}

	/// <summary>The result of a header download.</summary>
	public class Pop3MessageInfoCollection
	{
		private readonly MailMessageCollection messages;

		internal Pop3MessageInfoCollection(MailMessageCollection messages) { this.messages = messages; }

		public MailMessageCollection GetMailMessages() { return messages; }
	}

	/// <summary>A POP3 client (MailKit's Pop3Client underneath).</summary>
	public class Pop3 : IDisposable
	{
		private readonly Pop3Client client;
		private readonly MailSession session;
		private readonly Thread thread = Thread.CurrentThread;
		private readonly SynchronizationContext context = SynchronizationContext.Current;
		private Task pendingConnect;

		public Pop3()
		{
			Global.CheckLicense(null, SaveKeyWinApp.ProductsMask.Pop3);
			client = new Pop3Client(Log.ForProtocol());
			session = new MailSession(client);
		}

		public event Pop3MessageDownloadedEventHandler MessageDownloaded;
		public event Pop3MessageDataChunkReceivedEventHandler MessageDataChunkReceived;

		public Logger Log { get; } = new Logger();
		public SslStartupMode SslMode { get { return session.SslMode; } set { session.SslMode = value; } }
		public ClientServerCertificates SslCertificates { get { return session.Certificates; } }
		public bool IsConnected { get { return session.IsConnected; } }

		/// <summary>The settings ConnectAsync() and AuthenticateAsync() use.</summary>
		public string ServerHost { get; set; } = string.Empty;
		public string UserName { get; set; } = string.Empty;
		public string Password { get; set; } = string.Empty;
		public Pop3AuthenticationMethods AuthMethods { get; set; } = Pop3AuthenticationMethods.Auto;

		/// <summary>The number of messages in the mailbox, known from login on.</summary>
		public int InboxMessageCount { get { return client.IsAuthenticated ? client.Count : 0; } }
		public int MessageCount { get { return InboxMessageCount; } }

		public Task ConnectAsync() { return session.Connect(ServerHost, 0); }
		public Task ConnectAsync(string serverName) { return session.Connect(serverName, 0); }
		public Task ConnectAsync(string serverName, int port) { return session.Connect(serverName, port); }

		/// <summary>
		/// Starts connecting on a worker thread; the callback runs there when it is done, with the
		/// given state as AsyncState. The Boolean has no effect here.
		/// </summary>
		public IAsyncResult BeginConnect(string serverName, int port, bool flag, AsyncCallback callback, object state)
		{
			Task task = Task.Factory.StartNew(s => MailSession.Wait(() => session.Connect(serverName, port)), state);
			pendingConnect = task;
			if (callback != null)
				task.ContinueWith(t => callback(t), TaskScheduler.Default);
			return task;
		}

		/// <summary>Ends BeginConnect: throws what the connection attempt threw.</summary>
		public void EndConnect()
		{
			pendingConnect.GetAwaiter().GetResult();
		}

		public Task StartTlsAsync() { return session.StartTls(); }

		public void Login(string accountName, string password, AuthenticationMethods authMethods)
		{
			MailSession.Wait(() => session.Login(accountName, password, authMethods, AuthenticationOptions.None));
		}

		public Task LoginAsync(string accountName, string password)
		{
			return session.Login(accountName, password, AuthenticationMethods.Auto, AuthenticationOptions.None);
		}

		/// <summary>The last argument is not used here (the programs pass Nothing).</summary>
		public Task LoginAsync(string accountName, string password, AuthenticationMethods authMethods, AuthenticationOptions options, object saslMethod)
		{
			return session.Login(accountName, password, authMethods, options);
		}

		/// <summary>Logs in with UserName, Password and AuthMethods.</summary>
		public Task AuthenticateAsync()
		{
			return session.Login(UserName, Password, AuthMethods == Pop3AuthenticationMethods.Auto
				? AuthenticationMethods.Auto : AuthenticationMethods.Regular, AuthenticationOptions.None);
		}

		public Task RefreshMailboxInformationAsync()
		{
			return session.Run(t => client.GetMessageCountAsync(t));
		}

		/// <summary>The headers of all messages, first to last.</summary>
		public MailMessageCollection DownloadMessageHeaders()
		{
			return MailSession.Wait(() => DownloadHeaders(1, client.Count));
		}

		/// <summary>
		/// The headers of messages first to last; with first above last they come in reverse order.
		/// Each message knows its size, index and UIDL (the Boolean has no effect here).
		/// </summary>
		public async Task<Pop3MessageInfoCollection> DownloadMessageHeadersAsync(int first, int last, bool flag)
		{
			return new Pop3MessageInfoCollection(await DownloadHeaders(first, last));
		}

		private Task<MailMessageCollection> DownloadHeaders(int first, int last)
		{
			return session.Run(async t =>
			{
				IList<int> sizes = await client.GetMessageSizesAsync(t);
				IList<string> uids = await client.GetMessageUidsAsync(t);
				var messages = new MailMessageCollection();
				int step = first <= last ? 1 : -1;
				for (int index = first; client.Count > 0 && index != last + step; index += step)
				{
					using (Stream stream = await client.GetStreamAsync(index - 1, true, t))
						messages.Add(Describe(MailMessage.Load(stream), index, sizes[index - 1], uids[index - 1]));
					Raise(() => MessageDownloaded?.Invoke(this, new Pop3MessageDownloadedEventArgs()));
				}
				return messages;
			});
		}

		public MailMessage DownloadEntireMessage(int index)
		{
			return MailSession.Wait(() => DownloadMessage(index));
		}

		public Task<MailMessage> DownloadEntireMessageAsync(int index)
		{
			return DownloadMessage(index);
		}

		/// <summary>
		/// The message with this UIDL. When not connected, it connects and logs in with ServerHost,
		/// UserName, Password and AuthMethods, and disconnects afterwards.
		/// </summary>
		public async Task<MailMessage> DownloadEntireMessageAsync(bool autoConnect, string uidl)
		{
			bool connectHere = autoConnect && !IsConnected;
			try
			{
				if (connectHere)
				{
					await ConnectAsync();
					await AuthenticateAsync();
				}
				IList<string> uids = await session.Run(t => client.GetMessageUidsAsync(t));
				int index = uids.IndexOf(uidl) + 1;
				if (index == 0)
					throw new MailBeeException("No message with the UIDL " + uidl + " is on the server.");
				return await DownloadMessage(index);
			}
			finally
			{
				if (connectHere && IsConnected)
					await DisconnectAsync();
			}
		}

		/// <summary>Messages start to start + count - 1, whole; MessageDownloaded follows each one.</summary>
		public Task<MailMessageCollection> DownloadEntireMessagesAsync(int start, int count)
		{
			return session.Run(async t =>
			{
				var messages = new MailMessageCollection();
				for (int index = start; index < start + count; index++)
				{
					messages.Add(await DownloadMessage(index));
					Raise(() => MessageDownloaded?.Invoke(this, new Pop3MessageDownloadedEventArgs()));
				}
				return messages;
			});
		}

		private Task<MailMessage> DownloadMessage(int index)
		{
			return session.Run(async t =>
			{
				var progress = new ChunkProgress(total =>
					Raise(() => MessageDataChunkReceived?.Invoke(this, new Pop3MessageDataChunkReceivedEventArgs(total))));
				int size = await client.GetMessageSizeAsync(index - 1, t);
				string uid = (client.Capabilities & Pop3Capabilities.UIDL) != 0 ? await client.GetMessageUidAsync(index - 1, t) : string.Empty;
				return Describe(MailMessage.FromMimeMessage(await client.GetMessageAsync(index - 1, t, progress)), index, size, uid);
			});
		}

		/// <summary>
		/// Raises an event on the thread that created this object; from another thread (the synchronous
		/// methods) it is posted to that thread's SynchronizationContext, where it had one.
		/// </summary>
		private void Raise(Action raise)
		{
			if (context == null || Thread.CurrentThread == thread)
				raise();
			else
				context.Post(s => raise(), null);
		}

		private static MailMessage Describe(MailMessage msg, int index, int size, string uid)
		{
			msg.IndexOnServer = index;
			msg.SizeOnServer = size;
			msg.Uidl = uid;
			return msg;
		}

		public void Disconnect() { MailSession.Wait(() => session.Disconnect()); }
		public Task DisconnectAsync() { return session.Disconnect(); }

		/// <summary>Makes the pending call throw MailBeeUserAbortException.</summary>
		public void Abort() { session.Abort(); }

		public void Dispose() { session.Dispose(); }
	}
}
