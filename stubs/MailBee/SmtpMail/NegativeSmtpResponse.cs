// Stand-in for the mail component library the Security programs were written against.
namespace MailBee.SmtpMail
{
	public interface IMailBeeNegativeSmtpResponseException
	{
		/// <summary>True for a 4xx reply (try again later), false for a 5xx one.</summary>
		bool IsTransientError { get; }
	}

	/// <summary>The server answered a command with a negative reply.</summary>
	public class MailBeeSmtpNegativeResponseException : MailBeeException, IMailBeeNegativeSmtpResponseException
	{
		internal MailBeeSmtpNegativeResponseException(string reply)
			: base("The server replied: " + reply)
		{
			IsTransientError = reply.StartsWith("4");
		}

		public bool IsTransientError { get; }
	}
}
