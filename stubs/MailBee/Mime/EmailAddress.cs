// Stand-in for the mail component library the Security programs were written against.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using MimeKit;

namespace MailBee.Mime
{
	public class EmailAddress
	{
		public string Email { get; set; } = string.Empty;
		public string DisplayName { get; set; } = string.Empty;

		public static EmailAddress Parse(string address)
		{
			var result = new EmailAddress();
			result.AsString = address;
			return result;
		}

		public string AsString
		{
			get { return Email.Length == 0 ? string.Empty : ToMailbox().ToString(); }
			set
			{
				MailboxAddress mailbox;
				SetFrom(MailboxAddress.TryParse(value ?? string.Empty, out mailbox) ? mailbox : null);
				if (mailbox == null)
					Email = (value ?? string.Empty).Trim();
			}
		}

		internal void SetFrom(MailboxAddress mailbox)
		{
			Email = mailbox?.Address ?? string.Empty;
			DisplayName = mailbox?.Name ?? string.Empty;
		}

		internal MailboxAddress ToMailbox()
		{
			return new MailboxAddress(DisplayName, Email);
		}

		public override string ToString()
		{
			return AsString;
		}
	}

	public class EmailAddressCollection : IEnumerable<EmailAddress>
	{
		private readonly List<EmailAddress> items = new List<EmailAddress>();

		public static EmailAddressCollection Parse(string addresses)
		{
			var result = new EmailAddressCollection();
			result.AsString = addresses;
			return result;
		}

		public int Count { get { return items.Count; } }

		public EmailAddress this[int index] { get { return items[index]; } }

		public void Add(EmailAddress address)
		{
			items.Add(address);
		}

		public string AsString
		{
			get { return string.Join(", ", items.Select(a => a.AsString)); }
			set
			{
				InternetAddressList list;
				items.Clear();
				if (!string.IsNullOrWhiteSpace(value) && InternetAddressList.TryParse(value, out list))
					SetFrom(list);
			}
		}

		internal void SetFrom(InternetAddressList list)
		{
			items.Clear();
			foreach (MailboxAddress mailbox in list.Mailboxes)
			{
				var address = new EmailAddress();
				address.SetFrom(mailbox);
				items.Add(address);
			}
		}

		internal IEnumerable<MailboxAddress> ToMailboxes()
		{
			return items.Select(a => a.ToMailbox());
		}

		public IEnumerator<EmailAddress> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }

		public override string ToString()
		{
			return AsString;
		}
	}
}
