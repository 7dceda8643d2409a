// Stand-in for the Outlook application (Microsoft.Office.Interop.Outlook): the application, its MAPI
// namespace over the store (see Store.cs) and its explorer, which has no window: its current folder is
// the Inbox and nothing is selected in it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Office.Interop.Outlook.StandIn;

namespace Microsoft.Office.Interop.Outlook
{
	public interface Application
	{
		NameSpace Session { get; }
		string Version { get; }
		NameSpace GetNamespace(string type);
		Explorer ActiveExplorer();
		object CreateItem(OlItemType itemType);
	}

	public class ApplicationClass : Application
	{
		private readonly NameSpace session;
		private readonly ExplorerClass explorer;

		public ApplicationClass()
		{
			session = new NameSpace(this);
			explorer = new ExplorerClass(new MAPIFolder(this, Store.DefaultFolder(OlDefaultFolders.olFolderInbox)));
		}

		public NameSpace Session { get { return session; } }
		public string Version { get { return "11.0.5510"; } }

		public NameSpace GetNamespace(string type)
		{
			return session;
		}

		public Explorer ActiveExplorer()
		{
			return explorer;
		}

		/// <summary>A new item, not saved yet; Save puts it into the default folder of its type.</summary>
		public object CreateItem(OlItemType itemType)
		{
			StoreItem item;
			switch (itemType)
			{
				case OlItemType.olAppointmentItem: item = new AppointmentItemClass(); break;
				case OlItemType.olContactItem: item = new ContactItemClass(); break;
				case OlItemType.olTaskItem: item = new TaskItemClass(); break;
				case OlItemType.olJournalItem: item = new JournalItemClass(); break;
				case OlItemType.olNoteItem: item = new NoteItemClass(); break;
				default: item = new MailItemClass(); break;
			}
			item.App = this;
			item.FolderPath = Store.DefaultFolder(itemType);
			return item;
		}
	}

	public class NameSpace
	{
		private static string profile = "Outlook";
		private readonly ApplicationClass app;

		internal NameSpace(ApplicationClass app)
		{
			this.app = app;
		}

		public NameSpace Session { get { return this; } }
		public Folders Folders { get { return new Folders(app, Store.Root); } }

		/// <summary>The profile named at the last logon.</summary>
		public string CurrentProfileName { get { return profile; } }

		/// <summary>Opens the store, making it with its default folders when there is none.</summary>
		public void Logon(object profileName, object password, object showDialog, object newSession)
		{
			if (profileName != null)
			{
				profile = (string)profileName;
			}
			Store.Stores();
		}

		public MAPIFolder GetDefaultFolder(OlDefaultFolders folder)
		{
			return new MAPIFolder(app, Store.DefaultFolder(folder));
		}

		public MAPIFolder GetFolderFromID(string entryId, object storeId)
		{
			string path = Store.PathOf(entryId);
			if (!Directory.Exists(path))
			{
				throw new COMException("The folder " + entryId + " could not be found.");
			}
			return new MAPIFolder(app, path);
		}

		public object GetItemFromID(string entryId, object storeId)
		{
			string[] stores = storeId == null ? Store.Stores() : new string[] { Store.PathOf((string)storeId) };
			foreach (string store in stores)
			{
				if (Directory.Exists(store))
				{
					string[] found = Directory.GetFiles(store, entryId + ".item", SearchOption.AllDirectories);
					if (found.Length > 0)
					{
						return StoreItem.Load(app, found[0]);
					}
				}
			}
			throw new COMException("The item " + entryId + " could not be found.");
		}
	}

	public interface Explorer
	{
		MAPIFolder CurrentFolder { get; }
		Selection Selection { get; }
	}

	public class ExplorerClass : Explorer
	{
		private readonly MAPIFolder currentFolder;

		internal ExplorerClass(MAPIFolder currentFolder)
		{
			this.currentFolder = currentFolder;
		}

		public MAPIFolder CurrentFolder { get { return currentFolder; } }
		public Selection Selection { get { return new Selection(new List<object>()); } }
	}

	public class Selection
	{
		private readonly List<object> items;

		internal Selection(List<object> items)
		{
			this.items = items;
		}

		public int Count { get { return items.Count; } }
		public object this[object index] { get { return items[(int)index - 1]; } }
	}
}
