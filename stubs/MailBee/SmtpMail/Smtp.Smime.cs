// Stand-in for the mail component library the Security programs were written against.
using MimeKit;

namespace MailBee.SmtpMail
{
	public partial class Smtp
	{
		// A message that Smime signed or encrypted is sent as that S/MIME message, not rebuilt.
		partial void OnMessageBuilt(ref MimeMessage mime)
		{
			if (Message.IsSigned || Message.IsEncrypted)
				mime = Message.Source;
		}
	}

	public partial class SmtpServer
	{
		/// <summary>Kept as set; Auto lets MailKit pick among the server's methods.</summary>
		public AuthenticationOptions AuthOptions { get; set; }
	}
}
