namespace OutlookLibraries
{
	/// <summary>
	/// OutlookItemIds:	Represents Outlook identifying item information
	/// </summary>
	public struct OutlookItemIds
	{
		/// <summary>
		/// An item is located again through its EntryId together with the StoreId of its store.
		/// </summary>
		public string	EntryId;
		public string	StoreId;
	}
}
