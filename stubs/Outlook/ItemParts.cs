// Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook): the item interfaces the
// program casts to, and an item's attachments and links, kept in the item's file.
using System;
using System.IO;
using Microsoft.Office.Interop.Outlook.StandIn;

namespace Microsoft.Office.Interop.Outlook
{
	public interface MailItem
	{
		string CC { get; set; }
		string BCC { get; set; }
		string Subject { get; set; }
		string Body { get; set; }
		string HTMLBody { get; set; }
		string EntryID { get; }
		Attachments Attachments { get; }
		Links Links { get; }
		void Save();
		void Display(object modal);
	}

	public interface AppointmentItem
	{
		Links Links { get; }
		void Display(object modal);
	}

	public interface ContactItem
	{
		Links Links { get; }
		void Display(object modal);
	}

	public interface JournalItem
	{
		Links Links { get; }
		void Display(object modal);
	}

	public interface NoteItem
	{
		Links Links { get; }
		void Display(object modal);
	}

	public interface TaskItem
	{
		Links Links { get; }
		void Display(object modal);
	}

	/// <summary>The items linked to an item, kept as lines "EntryID, tab, name".</summary>
	public class Links
	{
		private readonly StoreItem owner;

		internal Links(StoreItem owner)
		{
			this.owner = owner;
		}

		public void Add(object item)
		{
			StoreItem linked = (StoreItem)item;
			object name = linked.GetType().GetProperty("FullName") != null ? linked.GetType().GetProperty("FullName").GetValue(linked, null) : linked.Subject;
			owner.AddToList("LinkList", linked.EntryID + "\t" + name);
		}
	}

	/// <summary>The files attached to an item, kept as lines "path, display name, position, type" split by tabs.</summary>
	public class Attachments
	{
		private readonly StoreItem owner;

		internal Attachments(StoreItem owner)
		{
			this.owner = owner;
		}

		public int Count
		{
			get { return owner.GetList("AttachmentList").Split(new char[] { '\n' }, StringSplitOptions.RemoveEmptyEntries).Length; }
		}

		public Attachment Add(object source, object type, object position, object displayName)
		{
			string path = Path.GetFullPath((string)source);
			owner.AddToList("AttachmentList", path + "\t" + (displayName ?? Path.GetFileName(path)) + "\t" + Convert.ToInt32(position ?? 1) + "\t" + (int)(type ?? OlAttachmentType.olByValue));
			return Item(Count);
		}

		public Attachment Item(int index)
		{
			string[] fields = owner.GetList("AttachmentList").Split('\n')[index - 1].Split('\t');
			return new Attachment(index, fields[0], fields[1], int.Parse(fields[2]), (OlAttachmentType)int.Parse(fields[3]));
		}
	}

	public class Attachment
	{
		internal Attachment(int index, string pathName, string displayName, int position, OlAttachmentType type)
		{
			Index = index;
			PathName = pathName;
			DisplayName = displayName;
			Position = position;
			Type = type;
		}

		public int Index { get; private set; }
		public string PathName { get; private set; }
		public string DisplayName { get; private set; }
		public string FileName { get { return Path.GetFileName(PathName); } }
		public int Position { get; private set; }
		public OlAttachmentType Type { get; private set; }
	}

	/// <summary>Only a type here: the program reads recipients through Redemption.</summary>
	public interface Recipient
	{
		string Address { get; }
		int DisplayType { get; }
		string EntryID { get; }
		int Index { get; }
		string Name { get; }
		bool Resolved { get; }
		OlMailRecipientType Type { get; }
	}

	/// <summary>Only a type here: the parameter of a handler that nothing subscribes.</summary>
	public interface PropertyPages
	{
	}
}
