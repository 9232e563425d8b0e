// Stand-in for the mail component library the Security programs were written against.
using System.IO;
using System.Linq;
using System.Threading.Tasks;

namespace MailBee.Mime
{
	public partial class MailMessage
	{
		/// <summary>Reads an .eml file into this message.</summary>
		public async Task<bool> LoadMessageAsync(string filename)
		{
			MailMessage loaded;
			try
			{
				loaded = await Task.Run(() =>
				{
					using (var stream = File.OpenRead(filename))
						return Load(stream);
				});
			}
			catch (IOException ex)
			{
				throw new MailBeeException("The message file could not be read: " + ex.Message, ex);
			}
			Source = loaded.Source;
			From.SetFrom(loaded.Source.From.Mailboxes.FirstOrDefault());
			To.SetFrom(loaded.Source.To);
			Cc.SetFrom(loaded.Source.Cc);
			Subject = loaded.Subject;
			Date = loaded.Date;
			BodyPlainText = loaded.BodyPlainText;
			BodyHtmlText = loaded.BodyHtmlText;
			Attachments.Clear();
			foreach (Attachment a in loaded.Attachments)
				Attachments.Add(a);
			return true;
		}
	}
}
