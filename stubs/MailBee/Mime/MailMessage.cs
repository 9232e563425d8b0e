// Stand-in for the mail component library the Security programs were written against.
using System;
using System.IO;
using System.Linq;
using MimeKit;
using System.Net;
using System.Text.RegularExpressions;

namespace MailBee.Mime
{
	public enum HtmlToPlainAutoConvert { Never = 0, IfHtml = 1 }

	public class MessageParser
	{
		public HtmlToPlainAutoConvert HtmlToPlainMode { get; set; }
	}

	/// <summary>An e-mail message; it is built into, and read from, a MimeKit message.</summary>
	public partial class MailMessage
	{
		private string bodyPlainText = string.Empty;

		public EmailAddress From { get; } = new EmailAddress();
		public EmailAddressCollection To { get; } = new EmailAddressCollection();
		public EmailAddressCollection Cc { get; } = new EmailAddressCollection();
		public EmailAddressCollection Bcc { get; } = new EmailAddressCollection();
		public string Subject { get; set; } = string.Empty;
		public string BodyHtmlText { get; set; } = string.Empty;
		public DateTime Date { get; set; } = DateTime.Now;
		public AttachmentCollection Attachments { get; } = new AttachmentCollection();
		public MessageParser Parser { get; } = new MessageParser();

		/// <summary>With HtmlToPlainMode IfHtml, an HTML-only message gives its HTML as text.</summary>
		public string BodyPlainText
		{
			get
			{
				if (bodyPlainText.Length == 0 && BodyHtmlText.Length > 0 && Parser.HtmlToPlainMode == HtmlToPlainAutoConvert.IfHtml)
					return HtmlToPlain(BodyHtmlText);
				return bodyPlainText;
			}
			set { bodyPlainText = value ?? string.Empty; }
		}

		private static string HtmlToPlain(string html)
		{
			string text = Regex.Replace(html, @"<(head|script|style)\b.*?</\1>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
			text = Regex.Replace(text, @"<(br|/p|/div|/tr|/h\d|/li)\b[^>]*>", "\r\n", RegexOptions.IgnoreCase);
			return WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", "")).Trim();
		}

		/// <summary>The MIME message this one was read from, as it came.</summary>
		internal MimeMessage Source { get; private set; }

		internal MimeMessage ToMimeMessage()
		{
			var message = new MimeMessage();
			if (From.Email.Length > 0)
				message.From.Add(From.ToMailbox());
			message.To.AddRange(To.ToMailboxes());
			message.Cc.AddRange(Cc.ToMailboxes());
			message.Bcc.AddRange(Bcc.ToMailboxes());
			message.Subject = Subject;
			message.Date = Date;
			var builder = new BodyBuilder();
			if (bodyPlainText.Length > 0 || BodyHtmlText.Length == 0)
				builder.TextBody = bodyPlainText;
			if (BodyHtmlText.Length > 0)
				builder.HtmlBody = BodyHtmlText;
			foreach (Attachment a in Attachments)
			{
				MimeEntity part = a.ContentId != null
					? builder.LinkedResources.Add(a.Filename, a.Data, ContentType.Parse(a.ContentType))
					: builder.Attachments.Add(a.Filename, a.Data, ContentType.Parse(a.ContentType));
				if (a.ContentId != null)
					part.ContentId = a.ContentId;
			}
			message.Body = builder.ToMessageBody();
			return message;
		}

		internal static MailMessage FromMimeMessage(MimeMessage message)
		{
			var msg = new MailMessage();
			msg.ReadFrom(message);
			return msg;
		}

		/// <summary>Takes the fields, bodies and attachments of the MIME message.</summary>
		internal void ReadFrom(MimeMessage message)
		{
			Source = message;
			From.SetFrom(message.From.Mailboxes.FirstOrDefault());
			To.SetFrom(message.To);
			Cc.SetFrom(message.Cc);
			Subject = message.Subject ?? string.Empty;
			Date = message.Date.LocalDateTime;
			BodyPlainText = message.TextBody ?? string.Empty;
			BodyHtmlText = message.HtmlBody ?? string.Empty;
			Attachments.Clear();
			foreach (MimePart part in message.BodyParts.OfType<MimePart>())
			{
				if (part is TextPart && !part.IsAttachment)
					continue;
				using (var data = new MemoryStream())
				{
					part.Content.DecodeTo(data);
					Attachments.Add(new Attachment(part.FileName ?? part.ContentId ?? "attachment", data.ToArray(),
						part.ContentType.MimeType, part.IsAttachment ? null : part.ContentId));
				}
			}
		}

		internal static MailMessage Load(Stream stream)
		{
			return FromMimeMessage(MimeMessage.Load(stream));
		}

		internal void Save(Stream stream)
		{
			(Source ?? ToMimeMessage()).WriteTo(stream);
		}
	}
}
