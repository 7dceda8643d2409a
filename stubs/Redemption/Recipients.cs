// Stand-in for Redemption (see SafeItems.cs): recipients, address entries, attachments, the current
// user and the MAPI session's profile.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace Redemption
{
	public class SafeRecipients
	{
		private static readonly string[][] lines = { new string[] { "To", "CC", "BCC" }, new string[] { "RequiredAttendees", "OptionalAttendees", "Resources" } };
		private readonly object item;
		private readonly List<SafeRecipientClass> recipients = new List<SafeRecipientClass>();

		internal SafeRecipients(object item)
		{
			this.item = item;
			string[] names = item.GetType().GetProperty("To") != null ? lines[0] : lines[1];
			for (int type = 1; type <= 3; type++)
			{
				foreach (string recipient in (SafeItem.Read(item, names[type - 1]) ?? "").Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
				{
					if (recipient.Trim().Length > 0)
					{
						recipients.Add(new SafeRecipientClass(item, recipient.Trim(), type, recipients.Count + 1));
					}
				}
			}
		}

		public int Count { get { return recipients.Count; } }

		public object Item(int index)
		{
			return recipients[index - 1];
		}

		/// <summary>Adds a To recipient to the item.</summary>
		public SafeRecipientClass Add(string name)
		{
			string to = SafeItem.Read(item, "To");
			item.GetType().GetProperty("To").SetValue(item, string.IsNullOrEmpty(to) ? name : to + "; " + name, null);
			SafeRecipientClass recipient = new SafeRecipientClass(item, name, (int)Outlook.OlMailRecipientType.olTo, recipients.Count + 1);
			recipients.Add(recipient);
			return recipient;
		}
	}

	public interface SafeRecipient
	{
	}

	/// <summary>A recipient written "Name &lt;address&gt;" or as a bare address; resolved when it has an SMTP address.</summary>
	public class SafeRecipientClass : SafeRecipient
	{
		internal SafeRecipientClass(object parent, string text, int type, int index)
		{
			Parent = parent;
			Type = type;
			Index = index;
			int open = text.IndexOf('<');
			Name = open > 0 ? text.Substring(0, open).Trim().Trim('"') : text;
			Address = open >= 0 ? text.Substring(open + 1).TrimEnd('>').Trim() : text;
		}

		public string Name { get; private set; }
		public string Address { get; private set; }
		public int Type { get; private set; }
		public int Index { get; private set; }
		public object Parent { get; private set; }
		public int Class { get { return (int)Outlook.OlObjectClass.olRecipient; } }
		public int DisplayType { get { return 0; } }
		public bool Resolved { get { return Address.Contains("@"); } }
		public string EntryID { get { return BitConverter.ToString(Encoding.UTF8.GetBytes(Address)).Replace("-", ""); } }
		public AddressEntry AddressEntry { get { return new AddressEntry(Name, Address); } }
	}

	public class AddressEntry
	{
		private const int PR_SMTP_ADDRESS = 0x39FE001E;

		internal AddressEntry(string name, string address)
		{
			Name = name;
			Address = address;
		}

		public string Name { get; private set; }
		public string Address { get; private set; }
		public Fields Fields { get { return new Fields(tag => tag == PR_SMTP_ADDRESS ? Address : null); } }

		public void Cleanup()
		{
		}
	}

	public class Attachments
	{
		private readonly Outlook.Attachments attachments;

		internal Attachments(object item)
		{
			attachments = (Outlook.Attachments)item.GetType().GetProperty("Attachments").GetValue(item, null);
			Parent = item;
		}

		internal object Parent { get; private set; }
		public int Count { get { return attachments.Count; } }

		public object Item(int index)
		{
			return new Attachment(attachments.Item(index), Parent);
		}
	}

	public class Attachment
	{
		private readonly Outlook.Attachment attachment;

		internal Attachment(Outlook.Attachment attachment, object parent)
		{
			this.attachment = attachment;
			Parent = parent;
		}

		public object Parent { get; private set; }
		public int Class { get { return (int)Outlook.OlObjectClass.olAttachment; } }
		public string DisplayName { get { return attachment.DisplayName; } }
		public string FileName { get { return attachment.FileName; } }
		public string PathName { get { return attachment.PathName; } }
		public int Index { get { return attachment.Index; } }
		public int Position { get { return attachment.Position; } }
		public int Type { get { return (int)attachment.Type; } }
		public int Size { get { return File.Exists(PathName) ? (int)new FileInfo(PathName).Length : 0; } }

		public void SaveAsFile(string path)
		{
			File.Copy(PathName, path, true);
		}
	}

	public interface SafeCurrentUser
	{
		string Name { get; }
		string Address { get; }
		void Cleanup();
	}

	/// <summary>The user of this machine.</summary>
	public class SafeCurrentUserClass : SafeCurrentUser
	{
		public string Name { get { return Environment.UserName; } }
		public string Address { get { return Environment.UserName + "@" + Environment.MachineName; } }

		public void Cleanup()
		{
		}
	}

	public interface MAPIUtils
	{
		string CurrentProfileName { get; }
	}

	public class MAPIUtilsClass : MAPIUtils
	{
		public string CurrentProfileName { get { return new Outlook.ApplicationClass().Session.CurrentProfileName; } }
	}
}
