// Stand-in for the mail component library the Security programs were written against.
using MailBee.Security;

namespace MailBee.Mime
{
	public partial class MailMessage
	{
		public bool IsSigned { get { return SmimeCore.IsSigned(Source); } }

		public bool IsEncrypted { get { return SmimeCore.IsEncrypted(Source); } }
	}
}
