// Stand-in for the mail component library the Security programs were written against.
using System;
using System.IO;
using MailBee.Mime;

namespace MailBee.Outlook
{
	/// <summary>Outlook .msg to and from MIME: MsgReader reads .msg, MsgKit writes it, MimeKit does the .eml.</summary>
	public class MsgConvert
	{
		public MsgConvert()
		{
			Global.CheckLicense(Global.LicenseKey, SaveKeyWinApp.ProductsMask.Outlook);
		}

		public void MsgToEml(string msgFilename, string emlFilename)
		{
			MailMessage msg = MsgToMailMessage(msgFilename);
			Convert(() =>
			{
				using (var stream = File.Create(emlFilename))
					msg.Save(stream);
				return true;
			});
		}

		public MailMessage MsgToMailMessage(string msgFilename)
		{
			return Convert(() =>
			{
				using (var source = new MsgReader.Outlook.Storage.Message(msgFilename))
				{
					var msg = new MailMessage();
					if (source.Sender != null)
					{
						msg.From.Email = source.Sender.Email ?? string.Empty;
						msg.From.DisplayName = source.Sender.DisplayName ?? string.Empty;
					}
					foreach (var r in source.Recipients)
					{
						var address = new EmailAddress { Email = r.Email ?? string.Empty, DisplayName = r.DisplayName ?? string.Empty };
						if (r.Type == MsgReader.Outlook.RecipientType.Cc)
							msg.Cc.Add(address);
						else if (r.Type == MsgReader.Outlook.RecipientType.Bcc)
							msg.Bcc.Add(address);
						else
							msg.To.Add(address);
					}
					msg.Subject = source.Subject ?? string.Empty;
					if (source.SentOn.HasValue)
						msg.Date = source.SentOn.Value.LocalDateTime;
					msg.BodyPlainText = source.BodyText ?? string.Empty;
					msg.BodyHtmlText = source.BodyHtml ?? string.Empty;
					foreach (object item in source.Attachments)
					{
						var a = item as MsgReader.Outlook.Storage.Attachment;
						if (a != null)
							msg.Attachments.Add(new Attachment(a.FileName, a.Data, a.MimeType ?? MimeKit.MimeTypes.GetMimeType(a.FileName),
								a.IsInline ? a.ContentId : null));
					}
					return msg;
				}
			});
		}

		public void EmlToMsg(string emlFilename, string msgFilename)
		{
			Convert(() =>
			{
				MsgKit.Converter.ConvertEmlToMsg(emlFilename, msgFilename);
				return true;
			});
		}

		/// <summary>A file that cannot be read or written, or that holds no message, gives a MailBeeException.</summary>
		private static T Convert<T>(Func<T> step)
		{
			try
			{
				return step();
			}
			catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is FormatException)
			{
				throw new MailBeeException("The message could not be converted: " + ex.Message, ex);
			}
		}
	}
}
