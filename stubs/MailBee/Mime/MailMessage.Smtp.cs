// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using MimeKit;
using MimeKit.Utils;

namespace MailBee.Mime
{
	public enum MessageBodyType { PlainText = 0, Html = 1 }

	[Flags]
	public enum ImportBodyOptions
	{
		None = 0,
		/// <summary>Load the local files the HTML embeds (src, background) as inline attachments.</summary>
		ImportEmbeddedFiles = 12
	}

	public partial class MailMessage
	{
		public Task LoadBodyTextAsync(string path, MessageBodyType bodyType)
		{
			return LoadBodyTextAsync(path, bodyType, null, ImportBodyOptions.None);
		}

		/// <summary>
		/// Reads a body from the file. With ImportEmbeddedFiles, each local file that the HTML names
		/// in a src or background attribute becomes an inline attachment, referred to by its cid.
		/// </summary>
		public async Task LoadBodyTextAsync(string path, MessageBodyType bodyType, Encoding encoding, ImportBodyOptions options)
		{
			var embedded = new List<Attachment>();
			string text = await Task.Run(() =>
			{
				string body = encoding == null ? File.ReadAllText(path) : File.ReadAllText(path, encoding);
				if (bodyType != MessageBodyType.Html || (options & ImportBodyOptions.ImportEmbeddedFiles) != ImportBodyOptions.ImportEmbeddedFiles)
					return body;
				var ids = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
				return Regex.Replace(body, @"\b(src|background)\s*=\s*([""'])([^""']+)\2", m =>
				{
					string name = Uri.UnescapeDataString(m.Groups[3].Value).Replace('\\', Path.DirectorySeparatorChar);
					if (Regex.IsMatch(name, "^[a-z][a-z0-9+.-]+:", RegexOptions.IgnoreCase))
						return m.Value;
					string file = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(path)), name));
					if (!File.Exists(file))
						return m.Value;
					string id;
					if (!ids.TryGetValue(file, out id))
					{
						id = MimeUtils.GenerateMessageId();
						ids.Add(file, id);
						embedded.Add(new Attachment(Path.GetFileName(file), File.ReadAllBytes(file), MimeTypes.GetMimeType(file), id));
					}
					return m.Groups[1].Value + "=" + m.Groups[2].Value + "cid:" + id + m.Groups[2].Value;
				}, RegexOptions.IgnoreCase);
			});
			if (bodyType == MessageBodyType.Html)
				BodyHtmlText = text;
			else
				BodyPlainText = text;
			foreach (Attachment a in embedded)
				Attachments.Add(a);
		}
	}
}
