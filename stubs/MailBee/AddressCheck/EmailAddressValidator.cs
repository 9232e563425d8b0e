// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using MailBee.DnsMX;
using MailBee.SmtpMail;

namespace MailBee.AddressCheck
{
	/// <summary>The check an address failed, or OK when it passed them all.</summary>
	public enum AddressValidationLevel
	{
		OK,
		RegexCheck,
		DnsQuery,
		SmtpConnection,
		SendAttempt
	}

	public class VerifyingEventArgs : EventArgs
	{
		internal VerifyingEventArgs(int rowIndex, string email, string[] columnNames, object[] rowValues)
		{
			RowIndex = rowIndex;
			Email = email;
			DataReaderColumnNames = columnNames;
			DataReaderRowValues = rowValues;
		}

		public int RowIndex { get; }
		public string Email { get; }
		public string[] DataReaderColumnNames { get; }
		public object[] DataReaderRowValues { get; }
		/// <summary>Set to false to skip the row.</summary>
		public bool VerifyIt { get; set; } = true;
	}

	public class VerifiedEventArgs : EventArgs
	{
		internal VerifiedEventArgs(VerifyingEventArgs row, AddressValidationLevel result, MailBeeException reason)
		{
			RowIndex = row.RowIndex;
			Email = row.Email;
			DataReaderColumnNames = row.DataReaderColumnNames;
			DataReaderRowValues = row.DataReaderRowValues;
			Result = result;
			Reason = reason;
		}

		public int RowIndex { get; }
		public string Email { get; }
		public string[] DataReaderColumnNames { get; }
		public object[] DataReaderRowValues { get; }
		public AddressValidationLevel Result { get; }
		/// <summary>Why the check failed; null when it passed or failed the syntax check.</summary>
		public MailBeeException Reason { get; }
	}

	public class LogNewEntryEventArgs : EventArgs
	{
		internal LogNewEntryEventArgs(string newEntry) { NewEntry = newEntry; }

		public string NewEntry { get; }
	}

	/// <summary>
	/// Checks the addresses of a table or a data reader: syntax, MX record of the domain, connection to
	/// the MX host, and the SMTP dialogue up to RCPT TO. The events are raised on the caller's
	/// SynchronizationContext.
	/// </summary>
	public class EmailAddressValidator
	{
		private static readonly Regex Syntax = new Regex(
			@"^[\w!#$%&'*+/=?^`{|}~-]+(\.[\w!#$%&'*+/=?^`{|}~-]+)*@[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)+$");

		private int maxThreadCount = -1;
		private SynchronizationContext context;
		private CancellationTokenSource abort;
		private Task running;

		public EmailAddressValidator(string licenseKey)
		{
			Global.CheckLicense(licenseKey, SaveKeyWinApp.ProductsMask.AddressCheck);
			Log.NewEntry += entry => Raise(() => LogNewEntry?.Invoke(this, new LogNewEntryEventArgs(entry)), false);
		}

		public Logger Log { get; } = new Logger();
		public DnsServerCollection DnsServers { get; } = new DnsServerCollection();
		/// <summary>Milliseconds to wait for the SMTP server.</summary>
		public int SmtpTimeout { get; set; } = Global.DefaultTimeout;
		public bool IsBusy { get; private set; }

		/// <summary>How many addresses are checked at once; -1 means up to 60.</summary>
		public int MaxThreadCount
		{
			get { return maxThreadCount; }
			set
			{
				if (value == 0 || value < -1)
					throw new MailBeeInvalidArgumentException("MaxThreadCount must be -1 (up to 60) or a positive number, not " + value + ".");
				maxThreadCount = value;
			}
		}

		public event EventHandler<VerifyingEventArgs> Verifying;
		public event EventHandler<VerifiedEventArgs> Verified;
		public event EventHandler<LogNewEntryEventArgs> LogNewEntry;

		/// <summary>Stops the running check; it then ends with MailBeeUserAbortException.</summary>
		public void Abort()
		{
			abort?.Cancel();
		}

		/// <summary>Waits for the last VerifyAsync to end and throws what it threw.</summary>
		public void EndVerify()
		{
			running.GetAwaiter().GetResult();
		}

		public Task VerifyAsync(DataTable data, string emailColumnName)
		{
			string[] names = data.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray();
			int index = 0;
			return Start(() =>
			{
				if (index >= data.Rows.Count)
					return null;
				DataRow row = data.Rows[index];
				return new VerifyingEventArgs(index++, (string)row[emailColumnName], names, row.ItemArray);
			});
		}

		public Task VerifyAsync(IDataReader data, string emailColumnName)
		{
			int index = 0;
			return Start(() =>
			{
				if (!data.Read())
					return null;
				string[] names = new string[data.FieldCount];
				object[] values = new object[data.FieldCount];
				for (int i = 0; i < names.Length; i++)
					names[i] = data.GetName(i);
				data.GetValues(values);
				return new VerifyingEventArgs(index++, (string)data[emailColumnName], names, values);
			});
		}

		// Reads the rows on the caller's context and checks each row that Verifying leaves to
		// check on a pool thread, up to MaxThreadCount at once.
		private Task Start(Func<VerifyingEventArgs> nextRow)
		{
			context = SynchronizationContext.Current;
			abort = new CancellationTokenSource();
			CancellationToken token = abort.Token;
			int threads = maxThreadCount == -1 ? 60 : maxThreadCount;
			IsBusy = true;
			running = Task.Run(() =>
			{
				var slots = new SemaphoreSlim(threads);
				var checks = new List<Task>();
				try
				{
					while (true)
					{
						try { slots.Wait(token); }
						catch (OperationCanceledException) { break; }
						VerifyingEventArgs row = null;
						Raise(() =>
						{
							row = nextRow();
							if (row != null)
								Verifying?.Invoke(this, row);
						}, true);
						if (row == null)
							break;
						if (!row.VerifyIt)
						{
							slots.Release();
							continue;
						}
						checks.Add(Task.Run(() =>
						{
							try { Check(row, token); }
							finally { slots.Release(); }
						}));
					}
					Task.WaitAll(checks.ToArray());
				}
				finally
				{
					IsBusy = false;
				}
				if (token.IsCancellationRequested)
					throw new MailBeeUserAbortException();
			});
			return running;
		}

		private void Raise(Action action, bool wait)
		{
			if (context == null)
				action();
			else if (wait)
				context.Send(_ => action(), null);
			else
				context.Post(_ => action(), null);
		}

		private void Check(VerifyingEventArgs row, CancellationToken token)
		{
			string email = row.Email;
			MailBeeException reason = null;
			AddressValidationLevel level;
			Log.WriteLine("Checking " + email);
			if (!Syntax.IsMatch(email))
				level = AddressValidationLevel.RegexCheck;
			else
			{
				string domain = email.Substring(email.LastIndexOf('@') + 1);
				List<IPAddress> hosts;
				try { hosts = DnsServers.LookupMx(domain); }
				catch (MailBeeException ex) { hosts = new List<IPAddress>(); reason = ex; }
				Log.WriteLine("MX of " + domain + ": " + (hosts.Count == 0 ? "none" : string.Join(", ", hosts)));
				level = hosts.Count == 0 ? AddressValidationLevel.DnsQuery : Talk(email, hosts, token, out reason);
			}
			if (token.IsCancellationRequested)
				return;
			Log.WriteLine(email + ": " + level + (reason == null ? "" : " (" + reason.Message + ")"));
			Raise(() => Verified?.Invoke(this, new VerifiedEventArgs(row, level, reason)), true);
		}

		// Connects to the first MX host that greets, then talks SMTP up to RCPT TO.
		private AddressValidationLevel Talk(string email, List<IPAddress> hosts, CancellationToken token, out MailBeeException reason)
		{
			reason = null;
			foreach (IPAddress host in hosts)
			{
				using (var client = new TcpClient(host.AddressFamily))
				using (token.Register(client.Close))
				{
					StreamReader reader;
					StreamWriter writer;
					try
					{
						if (!client.ConnectAsync(host, 25).Wait(SmtpTimeout))
							throw new TimeoutException("No answer in " + SmtpTimeout + " ms.");
						NetworkStream stream = client.GetStream();
						stream.ReadTimeout = stream.WriteTimeout = SmtpTimeout;
						reader = new StreamReader(stream, Encoding.ASCII);
						writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
						Log.WriteLine("Connected to " + host + ":25");
						Reply(reader);
					}
					catch (Exception ex)
					{
						ex = ex is AggregateException ? ex.InnerException : ex;
						reason = ex as MailBeeException ?? new MailBeeConnectionException("Cannot connect to " + host + ": " + ex.Message, ex);
						Log.WriteLine(reason.Message);
						continue;
					}
					try
					{
						Command(reader, writer, "EHLO " + Dns.GetHostName());
						Command(reader, writer, "MAIL FROM:<>");
						Command(reader, writer, "RCPT TO:<" + email + ">");
						Command(reader, writer, "QUIT");
						return AddressValidationLevel.OK;
					}
					catch (Exception ex)
					{
						reason = ex as MailBeeException ?? new MailBeeConnectionException("The connection to " + host + " failed: " + ex.Message, ex);
						return AddressValidationLevel.SendAttempt;
					}
				}
			}
			return AddressValidationLevel.SmtpConnection;
		}

		private void Command(StreamReader reader, StreamWriter writer, string command)
		{
			Log.WriteLine("C: " + command);
			writer.WriteLine(command);
			Reply(reader);
		}

		// Reads a reply, all its lines; a 4xx or 5xx reply throws.
		private void Reply(StreamReader reader)
		{
			string line;
			do
			{
				line = reader.ReadLine();
				if (line == null)
					throw new IOException("The server closed the connection.");
				Log.WriteLine("S: " + line);
			}
			while (line.Length > 3 && line[3] == '-');
			if (line.StartsWith("4") || line.StartsWith("5"))
				throw new MailBeeSmtpNegativeResponseException(line);
		}
	}
}
