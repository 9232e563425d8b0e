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
