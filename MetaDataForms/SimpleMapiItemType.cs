namespace MetaDataForms
{
	/// <summary>
	/// Kinds of Simple MAPI items as the list shows them: a value is the item's icon index in
	/// FileImageHandler.StandardIcons, the index the list reads the kind back from. Kinds with no
	/// icon of their own lie below every image index.
	/// </summary>
	public enum SimpleMapiItemType
	{
		MapiAddressEntry = -4,
		MapiFile = -3,
		MapiRecipient = -2,
		MapiSender = 30,
		MapiMessage = 31,
	}
}
