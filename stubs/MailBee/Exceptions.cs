// Stand-in for the mail component library the Security programs were written against.
using System;

namespace MailBee
{
	public class MailBeeException : Exception
	{
		public MailBeeException(string message) : base(message) { }
		public MailBeeException(string message, Exception inner) : base(message, inner) { }
	}

	public class MailBeeLicenseException : MailBeeException
	{
		public MailBeeLicenseException(string message) : base(message) { }
	}
}

namespace MailBee
{
	/// <summary>The server could not be reached.</summary>
	public class MailBeeConnectionException : MailBeeException
	{
		public MailBeeConnectionException(string message, Exception inner) : base(message, inner) { }
	}

	/// <summary>Abort() stopped the pending call.</summary>
	public class MailBeeUserAbortException : MailBeeException
	{
		public MailBeeUserAbortException() : base("The operation was aborted by the user.") { }
	}

	public class MailBeeInvalidArgumentException : MailBeeException
	{
		public MailBeeInvalidArgumentException(string message) : base(message) { }
	}
}
