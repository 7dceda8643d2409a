// Custom data type libraries
using OutlookLibraries;

// Miscellaneous system libraries
using System;

// Miscellaneous Microsoft libraries
using Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
	/// <summary>
	/// OutlookItemChangedInfo:	Represents Outlook item changed information
	/// </summary>
	public struct OutlookItemChangedInfo
	{
		/// <summary>
		/// Store and entry ids of the folder let the changed item's folder be found again.
		/// </summary>
		public string				FolderStoreId;
		public string				FolderEntryId;
		public string				FolderName;
		public string				ItemEntryId;
		/// <summary>
		/// None means no change was recorded.
		/// </summary>
		public OutlookChangeType	ItemChangeType;
		public System.Type			ItemType;
	}
}
