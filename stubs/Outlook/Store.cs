// Stand-in for the Outlook mail store: folders are directories under the store folder, each with a
// file ".type" holding the number of its default item type, and items are files "<EntryID>.item" in
// them. The store folder is named by the environment variable OUTLOOK_STORE (by default
// ~/.local/share/OutlookStore); each directory directly under it is a store, and the first one,
// made with the default folders when there is none, holds the default folders.
using System;
using System.IO;
using System.Text;

namespace Microsoft.Office.Interop.Outlook.StandIn
{
	internal static class Store
	{
		private const OlItemType none = (OlItemType)(-1);
		private static readonly string[] defaultFolderNames = { "", "", "", "Deleted Items", "Outbox", "Sent Items", "Inbox", "", "", "Calendar", "Contacts", "Journal", "Notes", "Tasks", "", "", "Drafts" };
		private static readonly OlItemType[] defaultFolderTypes = { none, none, none, OlItemType.olMailItem, OlItemType.olMailItem, OlItemType.olMailItem, OlItemType.olMailItem, none, none, OlItemType.olAppointmentItem, OlItemType.olContactItem, OlItemType.olJournalItem, OlItemType.olNoteItem, OlItemType.olTaskItem, none, none, OlItemType.olMailItem };
		private static readonly Random random = new Random();

		internal static string Root
		{
			get
			{
				string root = Environment.GetEnvironmentVariable("OUTLOOK_STORE");
				if (root == null || root.Length == 0)
				{
					root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "OutlookStore");
				}
				return Path.GetFullPath(root);
			}
		}

		internal static string[] Stores()
		{
			Directory.CreateDirectory(Root);
			if (Directory.GetDirectories(Root).Length == 0)
			{
				string store = Path.Combine(Root, "Personal Folders");
				for (int i = 0; i < defaultFolderNames.Length; i++)
				{
					if (defaultFolderNames[i].Length > 0)
					{
						Directory.CreateDirectory(Path.Combine(store, defaultFolderNames[i]));
						File.WriteAllText(Path.Combine(store, defaultFolderNames[i], ".type"), ((int)defaultFolderTypes[i]).ToString());
					}
				}
			}
			string[] stores = Directory.GetDirectories(Root);
			Array.Sort(stores, StringComparer.Ordinal);
			return stores;
		}

		internal static string DefaultFolder(OlDefaultFolders folder)
		{
			return Path.Combine(Stores()[0], defaultFolderNames[(int)folder]);
		}

		/// <summary>Where a new item of the type is saved: Drafts for mail.</summary>
		internal static string DefaultFolder(OlItemType itemType)
		{
			return DefaultFolder((OlDefaultFolders)Array.IndexOf(defaultFolderTypes, itemType, (int)OlDefaultFolders.olFolderInbox + 1));
		}

		internal static OlItemType TypeOf(string folder)
		{
			string typeFile = Path.Combine(folder, ".type");
			return File.Exists(typeFile) ? (OlItemType)int.Parse(File.ReadAllText(typeFile).Trim()) : OlItemType.olMailItem;
		}

		/// <summary>The ID of a folder or store: its path below the store folder, in hex.</summary>
		internal static string Id(string path)
		{
			string relative = path.Substring(Root.Length).Trim(Path.DirectorySeparatorChar);
			return BitConverter.ToString(Encoding.UTF8.GetBytes(relative)).Replace("-", "");
		}

		internal static string PathOf(string id)
		{
			byte[] bytes = new byte[id.Length / 2];
			for (int i = 0; i < bytes.Length; i++)
			{
				bytes[i] = Convert.ToByte(id.Substring(i * 2, 2), 16);
			}
			return Path.Combine(Root, Encoding.UTF8.GetString(bytes));
		}

		/// <summary>A new item ID: the time in hex, so that items sort in the order they were made.</summary>
		internal static string NewId()
		{
			lock (random)
			{
				return DateTime.UtcNow.Ticks.ToString("X16") + random.Next().ToString("X8");
			}
		}
	}
}
