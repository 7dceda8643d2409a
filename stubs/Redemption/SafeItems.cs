// Stand-in for Redemption, a COM library that no package registry serves: its "safe" item wrappers
// over the items of the Outlook stand-in. Each reads the wrapped item's properties; the recipients
// are those its To, CC and BCC lines (an appointment's attendee and resource lines) name.
using System;
using System.Globalization;
using System.Reflection;
using System.Text;

namespace Redemption
{
	public abstract class SafeItem
	{
		public object Item { get; set; }
		public string Body { get { return Read("Body"); } }
		public string Version { get { return typeof(SafeItem).Assembly.GetName().Version.ToString(); } }
		public SafeRecipients Recipients { get { return new SafeRecipients(Item); } }
		public Attachments Attachments { get { return new Attachments(Item); } }

		/// <summary>The body as RTF.</summary>
		public string RTFBody
		{
			get
			{
				StringBuilder rtf = new StringBuilder(@"{\rtf1\ansi ");
				foreach (char c in Body)
				{
					rtf.Append(c == '\\' || c == '{' || c == '}' ? "\\" + c : c == '\n' ? @"\par " : c > 127 ? @"\u" + (int)c + "?" : c.ToString());
				}
				return rtf.Append("}").ToString();
			}
		}

		protected string Read(string name)
		{
			return Read(Item, name);
		}

		internal static string Read(object item, string name)
		{
			PropertyInfo property = item.GetType().GetProperty(name);
			return property == null ? null : Convert.ToString(property.GetValue(item, null), CultureInfo.InvariantCulture);
		}
	}

	public interface SafeMailItem
	{
		object Item { get; set; }
		SafeRecipients Recipients { get; }
	}

	public class SafeMailItemClass : SafeItem, SafeMailItem
	{
		private const int PR_SENDER_ADDRTYPE = 0x0C1E001E;

		public string To { get { return Read("To"); } }
		public string CC { get { return Read("CC"); } }
		public string BCC { get { return Read("BCC"); } }
		public string SenderName { get { return Read("SenderName"); } }
		public string SentOnBehalfOfName { get { return Read("SentOnBehalfOfName"); } }
		public string ReceivedByName { get { return Read("ReceivedByName"); } }
		public string ReceivedOnBehalfOfName { get { return Read("ReceivedOnBehalfOfName"); } }
		public string ReplyRecipientNames { get { return Read("ReplyRecipientNames"); } }

		/// <summary>The sender, or null where the item names none.</summary>
		public AddressEntry Sender
		{
			get
			{
				string address = Read("SenderEmailAddress");
				return string.IsNullOrEmpty(address) ? null : new AddressEntry(SenderName, address);
			}
		}

		/// <summary>The item's MAPI properties by tag: the sender's address type, SMTP or EX.</summary>
		public Fields Fields
		{
			get
			{
				return new Fields(tag => tag != PR_SENDER_ADDRTYPE || Sender == null ? null : Sender.Address.Contains("@") ? "SMTP" : "EX");
			}
		}
	}

	public class SafeAppointmentItemClass : SafeItem
	{
		public string Organizer { get { return Read("Organizer"); } }
		public string RequiredAttendees { get { return Read("RequiredAttendees"); } }
		public string OptionalAttendees { get { return Read("OptionalAttendees"); } }
		public string Resources { get { return Read("Resources"); } }
		public string NetMeetingOrganizerAlias { get { return Read("NetMeetingOrganizerAlias"); } }
	}

	public class SafeContactItemClass : SafeItem
	{
		public string Email1Address { get { return Read("Email1Address"); } }
		public string Email1AddressType { get { return Read("Email1AddressType"); } }
		public string Email1DisplayName { get { return Read("Email1DisplayName"); } }
		public string Email1EntryID { get { return Read("Email1EntryID"); } }
		public string Email2Address { get { return Read("Email2Address"); } }
		public string Email2AddressType { get { return Read("Email2AddressType"); } }
		public string Email2DisplayName { get { return Read("Email2DisplayName"); } }
		public string Email2EntryID { get { return Read("Email2EntryID"); } }
		public string Email3Address { get { return Read("Email3Address"); } }
		public string Email3AddressType { get { return Read("Email3AddressType"); } }
		public string Email3DisplayName { get { return Read("Email3DisplayName"); } }
		public string Email3EntryID { get { return Read("Email3EntryID"); } }
		public string NetMeetingAlias { get { return Read("NetMeetingAlias"); } }
		public string ReferredBy { get { return Read("ReferredBy"); } }
	}

	public class SafeJournalItemClass : SafeItem
	{
		public string ContactNames { get { return Read("ContactNames"); } }
	}

	public class SafeTaskItemClass : SafeItem
	{
		public string ContactNames { get { return Read("ContactNames"); } }
		public string Contacts { get { return Read("Contacts"); } }
		public string Delegator { get { return Read("Delegator"); } }
		public string Owner { get { return Read("Owner"); } }
		public string StatusOnCompletionRecipients { get { return Read("StatusOnCompletionRecipients"); } }
		public string StatusUpdateRecipients { get { return Read("StatusUpdateRecipients"); } }
	}

	/// <summary>MAPI properties by tag.</summary>
	public class Fields
	{
		private readonly Func<int, object> lookup;

		internal Fields(Func<int, object> lookup)
		{
			this.lookup = lookup;
		}

		public object this[int tag] { get { return lookup(tag); } }
	}
}
