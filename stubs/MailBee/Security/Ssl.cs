// Stand-in for the mail component library the Security programs were written against.
using System;

namespace MailBee.Security
{
	/// <summary>When TLS starts; an unset mode (0) means no TLS.</summary>
	public enum SslStartupMode
	{
		/// <summary>TLS from the first byte (ports 465, 995, 993).</summary>
		OnConnect = 1,
		/// <summary>Connect in plain text, then STARTTLS (STLS in POP3).</summary>
		UseStartTls = 2
	}

	/// <summary>The certificates of a TLS connection.</summary>
	public class ClientServerCertificates
	{
		/// <summary>The server's certificate; null until TLS is up.</summary>
		public Certificate Server { get; internal set; }
	}

	/// <summary>The reasons Certificate.Validate() finds a certificate invalid.</summary>
	[Flags]
	public enum CertificateValidationFlags
	{
		None = 0,
		NotTimeValid = 1,
		Revoked = 2,
		InvalidSignature = 4,
		InvalidUsage = 8,
		UntrustedRoot = 16,
		PartialChain = 32,
		NameMismatch = 64,
		OtherError = 128
	}

	/// <summary>TLS could not be set up (e.g. TLS on connect to a plain port).</summary>
	public class MailBeeSslWin32Exception : MailBeeException
	{
		public MailBeeSslWin32Exception(string message, Exception inner) : base(message, inner) { }
	}

	public class TlsStartedEventArgs : EventArgs
	{
	}
}
