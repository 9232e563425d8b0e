// Stand-in for the mail component library the Security programs were written against.
using System.Collections;
using System.Collections.Generic;
using MailKit.Security;

namespace MailBee.SmtpMail
{
	/// <summary>An SMTP relay server and how to log in to it.</summary>
	public partial class SmtpServer
	{
		public string Name { get; set; } = string.Empty;

		// The connection settings; SMTP's port 25 with no TLS and no login unless set.
		internal int PortNumber = 25;
		internal SecureSocketOptions Security = SecureSocketOptions.None;
		internal string User = string.Empty;
		internal string Secret = string.Empty;
		internal AuthenticationMethods Methods = AuthenticationMethods.None;
	}

	/// <summary>The relay servers Send tries in turn; empty means sending through DNS MX lookup.</summary>
	public partial class SmtpServerCollection : IEnumerable<SmtpServer>
	{
		internal readonly List<SmtpServer> Items = new List<SmtpServer>();

		public SmtpServer Add(string name)
		{
			return Add(name, string.Empty, string.Empty, AuthenticationMethods.None);
		}

		public SmtpServer Add(string name, string accountName, string password, AuthenticationMethods methods)
		{
			var server = new SmtpServer { Name = name, User = accountName ?? string.Empty, Secret = password ?? string.Empty, Methods = methods };
			Items.Add(server);
			return server;
		}

		public void Clear()
		{
			Items.Clear();
		}

		public IEnumerator<SmtpServer> GetEnumerator() { return Items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return Items.GetEnumerator(); }
	}
}
