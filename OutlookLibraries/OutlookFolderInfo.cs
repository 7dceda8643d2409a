// Custom libraries
using OutlookLibraries;

// Miscellaneous system libraries
using System;

// Miscellaneous Microsoft libraries
using Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
	/// <summary>
	/// OutlookFolderInfo:	Represents Interesting Outlook folder information
	/// </summary>
	public struct OutlookFolderInfo
	{
		/// <summary>
		/// Stores a snapshot of the folder; the counts and the sync time are not refreshed when
		/// Outlook changes.
		/// </summary>
		public string					FolderName;			// The name of the Outlook folder
		public string					FolderPath;			// The Outlook folders fully qualified path
		public string					DefaultItemType;	// Outlook ItemType for folder items
		public int						SubFolderCount;		// The number of sub folders
		public int						ItemCount;			// The number of items in the folder
		public DateTime					LastSync;			// The Outlook folders last sync date/time
		/// <summary>
		/// EntryId with StoreId is what locates the folder again later through the Outlook session.
		/// </summary>
		public string					EntryId;			// The Outlook folder EntryId
		public string					StoreId;			// The Outlook folder StoreId
		/// <summary>
		/// Tells the sync code how this folder should be synchronised next.
		/// </summary>
		public OutlookSynchronizationMode	SynchronizationMode;// The Outlook folder synchronization mode
	}
}
