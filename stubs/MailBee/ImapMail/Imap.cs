// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Threading.Tasks;
using MailKit;
using MailKit.Net.Imap;
using MailBee.Mime;
using MailBee.Security;

namespace MailBee.ImapMail
{
	public delegate void ImapEnvelopeDownloadedEventHandler(object sender, ImapEnvelopeDownloadedEventArgs e);

	public class ImapEnvelopeDownloadedEventArgs : EventArgs
	{
	}

	/// <summary>A folder of the account.</summary>
	public class Folder
	{
		internal Folder(string name) { Name = name; }

		/// <summary>The full name, as SelectFolder takes it.</summary>
		public string Name { get; }
	}

	public class FolderCollection : IEnumerable<Folder>
	{
		private readonly List<Folder> items = new List<Folder>();

		internal void Add(Folder folder) { items.Add(folder); }

		public Folder this[int index] { get { return items[index]; } }

		public IEnumerator<Folder> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>An IMAP client (MailKit's ImapClient underneath).</summary>
	public class Imap : IDisposable
	{
		private readonly ImapClient client;
		private readonly MailSession session;
		private IMailFolder folder;

		public Imap()
		{
			Global.CheckLicense(null, SaveKeyWinApp.ProductsMask.Imap);
			client = new ImapClient(Log.ForProtocol());
			session = new MailSession(client);
		}

		/// <summary>Raised after each message DownloadEntireMessagesAsync receives.</summary>
		public event ImapEnvelopeDownloadedEventHandler EnvelopeDownloaded;

		public Logger Log { get; } = new Logger();
		public SslStartupMode SslMode { get { return session.SslMode; } set { session.SslMode = value; } }
		public ClientServerCertificates SslCertificates { get { return session.Certificates; } }
		public bool IsConnected { get { return session.IsConnected; } }

		/// <summary>The number of messages in the selected folder.</summary>
		public int MessageCount { get { return folder == null ? 0 : folder.Count; } }

		public void Connect(string serverName, int port)
		{
			MailSession.Wait(() => session.Connect(serverName, port));
		}

		public Task ConnectAsync(string serverName) { return session.Connect(serverName, 0); }
		public Task ConnectAsync(string serverName, int port) { return session.Connect(serverName, port); }

		public Task StartTlsAsync() { return session.StartTls(); }

		public void Login(string accountName, string password)
		{
			Login(accountName, password, AuthenticationMethods.Auto);
		}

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

		/// <summary>Opens the folder for reading and writing; MessageCount then counts its messages.</summary>
		public bool SelectFolder(string folderName)
		{
			MailSession.Wait(() => SelectFolderAsync(folderName));
			return true;
		}

		public Task SelectFolderAsync(string folderName)
		{
			return session.Run(async t =>
			{
				IMailFolder selected = await client.GetFolderAsync(folderName, t);
				await selected.OpenAsync(FolderAccess.ReadWrite, t);
				folder = selected;
			});
		}

		/// <summary>Every folder of the account's personal namespace.</summary>
		public Task<FolderCollection> DownloadFoldersAsync()
		{
			return session.Run(async t =>
			{
				var folders = new FolderCollection();
				foreach (IMailFolder f in await client.GetFoldersAsync(client.PersonalNamespaces[0], false, t))
					folders.Add(new Folder(f.FullName));
				return folders;
			});
		}

		/// <summary>One message of the selected folder by sequence number (from 1) or by UID.</summary>
		public MailMessage DownloadEntireMessage(long index, bool indexIsUid)
		{
			return MailSession.Wait(() => DownloadEntireMessageAsync(index, indexIsUid));
		}

		public Task<MailMessage> DownloadEntireMessageAsync(long index, bool indexIsUid)
		{
			return session.Run(async t =>
			{
				MimeKit.MimeMessage message = indexIsUid
					? await folder.GetMessageAsync(new UniqueId((uint)index), t)
					: await folder.GetMessageAsync((int)index - 1, t);
				MailMessage msg = MailMessage.FromMimeMessage(message);
				if (!indexIsUid)
					msg.IndexOnServer = (int)index;
				return msg;
			});
		}

		/// <summary>
		/// The messages of a set such as "151:250" or "1,4:6" ("*" is the last message); EnvelopeDownloaded
		/// follows each one.
		/// </summary>
		public Task<MailMessageCollection> DownloadEntireMessagesAsync(string messageIndexSet, bool indexIsUid)
		{
			return session.Run(async t =>
			{
				var messages = new MailMessageCollection();
				foreach (string range in messageIndexSet.Split(','))
				{
					string[] ends = range.Split(':');
					long first = ParseIndex(ends[0]), last = ParseIndex(ends[ends.Length - 1]);
					for (long index = Math.Min(first, last); index <= Math.Max(first, last); index++)
					{
						messages.Add(await DownloadEntireMessageAsync(index, indexIsUid));
						EnvelopeDownloaded?.Invoke(this, new ImapEnvelopeDownloadedEventArgs());
					}
				}
				return messages;
			});
		}

		private long ParseIndex(string text)
		{
			return text.Trim() == "*" ? folder.Count : long.Parse(text.Trim());
		}

		public void Disconnect() { MailSession.Wait(() => session.Disconnect()); }
		public Task DisconnectAsync() { return session.Disconnect(); }

		/// <summary>Makes the pending call throw MailBeeUserAbortException.</summary>
		public void Abort() { session.Abort(); }

		public void Dispose() { session.Dispose(); }
	}
}
