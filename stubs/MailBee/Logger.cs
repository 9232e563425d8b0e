// Stand-in for the mail component library the Security programs were written against.
using System;
using System.IO;
using System.Text;
using MailKit;

namespace MailBee
{
	/// <summary>A component's log: to a file, to memory, or both, while Enabled.</summary>
	public class Logger
	{
		private readonly StringBuilder memory = new StringBuilder();

		public bool Enabled { get; set; }
		public string Filename { get; set; }
		public LogFormatOptions Format { get; set; }
		public bool MemoryLog { get; set; }
		/// <summary>The most characters the memory log keeps; 0 means no limit.</summary>
		public int MaxSize { get; set; }

		/// <summary>Raised with each entry written.</summary>
		internal event Action<string> NewEntry;

		public void Clear()
		{
			lock (memory)
			{
				memory.Clear();
				if (!string.IsNullOrEmpty(Filename) && File.Exists(Filename))
					File.Delete(Filename);
			}
		}

		public string GetMemoryLog()
		{
			lock (memory)
				return memory.ToString();
		}

		internal void WriteLine(string text)
		{
			if (!Enabled)
				return;
			string entry = string.Format("[{0:HH:mm:ss.ff}] {1}", DateTime.Now,
				(Format & LogFormatOptions.AddContextInfo) != 0 ? "[" + System.Threading.Thread.CurrentThread.ManagedThreadId + "] " + text : text);
			lock (memory)
			{
				if (MemoryLog)
				{
					memory.AppendLine(entry);
					if (MaxSize > 0 && memory.Length > MaxSize)
						memory.Remove(0, memory.Length - MaxSize);
				}
				if (!string.IsNullOrEmpty(Filename))
					File.AppendAllText(Filename, entry + Environment.NewLine);
			}
			NewEntry?.Invoke(entry);
		}

		/// <summary>A MailKit protocol logger that writes the dialogue with the server here.</summary>
		internal IProtocolLogger ForProtocol()
		{
			return new ProtocolLog(this);
		}

		private class ProtocolLog : IProtocolLogger
		{
			private readonly Logger log;

			public ProtocolLog(Logger log) { this.log = log; }

			public IAuthenticationSecretDetector AuthenticationSecretDetector { get; set; }

			public void LogConnect(Uri uri) { log.WriteLine("Connected to " + uri); }
			public void LogClient(byte[] buffer, int offset, int count) { Write("C: ", buffer, offset, count); }
			public void LogServer(byte[] buffer, int offset, int count) { Write("S: ", buffer, offset, count); }
			public void Dispose() { }

			private void Write(string prefix, byte[] buffer, int offset, int count)
			{
				if (log.Enabled)
					foreach (string line in Encoding.UTF8.GetString(buffer, offset, count).Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
						log.WriteLine(prefix + line);
			}
		}
	}
}
