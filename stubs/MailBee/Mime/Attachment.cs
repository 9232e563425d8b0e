// Stand-in for the mail component library the Security programs were written against.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using MimeKit;

namespace MailBee.Mime
{
	public class Attachment
	{
		internal Attachment(string filename, byte[] data, string contentType, string contentId)
		{
			Filename = filename;
			Data = data;
			ContentType = contentType;
			ContentId = contentId;
		}

		public string Filename { get; }
		internal byte[] Data { get; }
		internal string ContentType { get; }
		/// <summary>Set for a file the HTML body embeds; null for a plain attachment.</summary>
		internal string ContentId { get; }
	}

	public partial class AttachmentCollection : IEnumerable<Attachment>
	{
		private readonly List<Attachment> items = new List<Attachment>();

		public int Count { get { return items.Count; } }

		public Attachment this[int index] { get { return items[index]; } }

		public void Add(string path)
		{
			Add(new Attachment(Path.GetFileName(path), File.ReadAllBytes(path), MimeTypes.GetMimeType(path), null));
		}

		internal void Add(Attachment attachment)
		{
			items.Add(attachment);
		}

		public void Clear()
		{
			items.Clear();
		}

		public IEnumerator<Attachment> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
	}

	public class MailMessageCollection : IEnumerable<MailMessage>
	{
		private readonly List<MailMessage> items = new List<MailMessage>();

		public int Count { get { return items.Count; } }

		public MailMessage this[int index] { get { return items[index]; } }

		public void Add(MailMessage message)
		{
			items.Add(message);
		}

		public void Clear()
		{
			items.Clear();
		}

		/// <summary>Reverses the order of the messages in place.</summary>
		public void Reverse()
		{
			items.Reverse();
		}

		public IEnumerator<MailMessage> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
	}
}
