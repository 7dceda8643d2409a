/*
 * Named integer codes for Outlook special folders, sync modes, item change kinds and recipient
 * roles, plus two delegate signatures for explorer-close and items events.
 */
using System;
using Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
	public enum OutlookSpecialFolders {
		Inbox		= 6,
		Outbox		= 4,
		Contacts	= 10,
		Journal		= 11,
		Tasks		= 13,
		Calendar	= 9,
		DeletedItems= 3,
		Drafts		= 16,
		Notes		= 12,
		SentMail	= 5,
		/// <summary>
		/// Deleted and SENT_ITEMS reuse the values of DeletedItems and SentMail, so turning 3 or 5
		/// back into a name can give either alias.
		/// </summary>
		Deleted		= 3,
		SENT_ITEMS	= 5
	};

	public enum OutlookSynchronizationMode
	{
		Normal,
		Fast,
		FullStart,
		Full,
		Regular,
		SyncToClient,
		OneWay,
		NoSync
	}

	public enum OutlookChangeType {
		None	= 0,
		Add		= 1,
		Change	= 2,
		Delete	= 3,
		Added	= 1
	};

	public enum RecipientTypes
	{
		BCC			= OlMailRecipientType.olBCC,
		CC			= OlMailRecipientType.olCC,
		To			= OlMailRecipientType.olTo,
		Originator	= 0
	}

	public delegate void OutlookExplorerCloseHandler(object sender, EventArgs e);
	public delegate void OutlookItemsEventHandler(object sender, OutlookItemsEventArgs e);
}
