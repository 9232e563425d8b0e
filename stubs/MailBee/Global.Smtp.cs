// Stand-in for the mail component library the Security programs were written against.

namespace MailBee
{
	public partial class Global
	{
		/// <summary>The socket buffer size in bytes the programs ask for; kept, not applied.</summary>
		public static int TcpBufSize { get; set; }
	}
}
