// Stand-in for the mail component library the Security programs were written against.
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using MimeKit;

namespace MailBee.Mime
{
	/// <summary>What a message knows of its place on a POP3 or IMAP server.</summary>
	public partial class MailMessage
	{
		/// <summary>The size in bytes the server gives.</summary>
		public int SizeOnServer { get; internal set; }
		/// <summary>The message number on the server, from 1.</summary>
		public int IndexOnServer { get; internal set; }
		/// <summary>The POP3 unique id.</summary>
		public string Uidl { get; internal set; } = string.Empty;

		/// <summary>
		/// Whether files are attached. From a header download (no body came) a multipart/mixed
		/// message counts as one with attachments.
		/// </summary>
		public bool HasAttachments
		{
			get
			{
				if (Source == null)
					return Attachments.Any(a => a.ContentId == null);
				if (Source.Body is Multipart multipart && multipart.Count == 0)
					return multipart.ContentType.IsMimeType("multipart", "mixed");
				return Source.Attachments.Any();
			}
		}

		/// <summary>Writes the message as an .eml file.</summary>
		public Task SaveAsync(string filename)
		{
			return Task.Run(() =>
			{
				using (FileStream file = File.Create(filename))
					Save(file);
			});
		}
	}
}
