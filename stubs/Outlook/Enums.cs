// Stand-in for the enumerations of the Outlook object model (Microsoft.Office.Interop.Outlook): the
// members the program uses, with Outlook's own numbers.
namespace Microsoft.Office.Interop.Outlook
{
	public enum OlItemType
	{
		olMailItem = 0,
		olAppointmentItem = 1,
		olContactItem = 2,
		olTaskItem = 3,
		olJournalItem = 4,
		olNoteItem = 5
	}

	public enum OlDefaultFolders
	{
		olFolderDeletedItems = 3,
		olFolderOutbox = 4,
		olFolderSentMail = 5,
		olFolderInbox = 6,
		olFolderCalendar = 9,
		olFolderContacts = 10,
		olFolderJournal = 11,
		olFolderNotes = 12,
		olFolderTasks = 13,
		olFolderDrafts = 16
	}

	public enum OlObjectClass
	{
		olRecipient = 4,
		olAttachment = 5,
		olAppointment = 26,
		olContact = 40,
		olDocument = 41,
		olJournal = 42,
		olMail = 43,
		olNote = 44,
		olPost = 45,
		olReport = 46,
		olRemote = 47,
		olTask = 48
	}

	public enum OlAttachmentType
	{
		olByValue = 1,
		olEmbeddeditem = 5,
		olOLE = 6
	}

	public enum OlMailRecipientType
	{
		olTo = 1,
		olCC = 2,
		olBCC = 3
	}
}
