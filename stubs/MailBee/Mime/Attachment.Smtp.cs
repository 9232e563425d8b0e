// Stand-in for the mail component library the Security programs were written against.
using System.IO;
using System.Threading.Tasks;
using MimeKit;

namespace MailBee.Mime
{
	public partial class AttachmentCollection
	{
		/// <summary>Reads the file off the caller's thread, then adds it on the caller's.</summary>
		public async Task AddAsync(string path)
		{
			Add(await Task.Run(() => new Attachment(Path.GetFileName(path), File.ReadAllBytes(path), MimeTypes.GetMimeType(path), null)));
		}
	}
}
