namespace MetaDataForms
{
	/// <summary>
	/// Kinds of Outlook items as the list shows them: each value is the item's icon index in
	/// FileImageHandler.StandardIcons, the index the list reads the kind back from.
	/// </summary>
	public enum OutlookItemTypes
	{
		AppointmentItem = 11,
		Contact = 12,
		FailedMessage = 14,
		JournalItem = 15,
		Message = 16,
		NoteItem = 17,
		UnsentMessage = 18,
		SentMessage = 19,
		TaskItem = 20,
		MailItem = 22,
	}
}
