namespace MetaDataForms
{
	/// <summary>
	/// Names the Outlook list reads and writes: the default item types of Outlook folders, the
	/// item types stored for Outlook items, the attachment row columns and the list's columns.
	/// </summary>
	public class OutlookConstants
	{
		public const string MAIL_ITEM = "MailItem";
		public const string CONTACT_ITEM = "ContactItem";
		public const string TASK_ITEM = "TaskItem";
		public const string NOTE_ITEM = "NoteItem";
		public const string APPOINTMENT_ITEM = "AppointmentItem";
		public const string JOURNAL_ITEM = "JournalItem";

		public const string PUBLIC_OUTLOOK_MAIL_ITEM = "Outlook Mail";
		public const string PUBLIC_OUTLOOK_APPOINTMENT_ITEM = "Outlook Appt";
		public const string PUBLIC_OUTLOOK_CONTACT_ITEM = "Outlook Contact";
		public const string PUBLIC_OUTLOOK_TASK_ITEM = "Outlook Task";
		public const string PUBLIC_OUTLOOK_NOTE_ITEM = "Outlook Note";
		public const string PUBLIC_OUTLOOK_JOURNAL_ITEM = "Outlook Journal";
		public const string PUBLIC_OUTLOOK_ATTACHMENT_ITEM = "Outlook Attachment";

		public const string ATTACHMENT = "Attachment";
		public const string DISPLAY_NAME = "DisplayName";
		public const string FILE_NAME = "FileName";

		public const string ITEM_NAME = "ItemName";
		public const string ITEM_DESCRIPTION = "ItemDescription";
		public const string ITEM_DATE = "ItemDate";
		public const string ITEM_NUMERIC = "ItemNumeric";
	}
}
