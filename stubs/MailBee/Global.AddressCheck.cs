// Stand-in for the mail component library the Security programs were written against.
namespace MailBee
{
	public partial class Global
	{
		/// <summary>Milliseconds a component waits for the server by default.</summary>
		public static int DefaultTimeout { get; set; } = 100000;
	}
}
