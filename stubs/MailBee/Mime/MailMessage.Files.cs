// Stand-in for the mail component library the Security programs were written against.
using System.IO;
using System.Threading.Tasks;
using MimeKit;

namespace MailBee.Mime
{
	public partial class MailMessage
	{
		/// <summary>Reads an .eml file into this message.</summary>
		public async Task<bool> LoadMessageAsync(string filename)
		{
			MimeMessage loaded;
			try
			{
				loaded = await Task.Run(() =>
				{
					using (var stream = File.OpenRead(filename))
						return MimeMessage.Load(stream);
				});
			}
			catch (IOException ex)
			{
				throw new MailBeeException("The message file could not be read: " + ex.Message, ex);
			}
			ReadFrom(loaded);
			return true;
		}
	}
}
