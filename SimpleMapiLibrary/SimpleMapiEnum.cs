using System;

namespace SimpleMapiLibrary
{
	/// <summary>
	/// Used to determine the various parameters to set when logging into
	/// the provider dealing with mapi connections
	/// </summary>
	[Flags]
	public enum LogonFlags
	{
		/// <summary>
		/// These values are bit flags that are combined with OR and passed to MapiLogon as an int.
		/// </summary>
		None = 0x00000000,
		ShowLogonDialog = 0x00000001,
		OpenNewSession = 0x00000002,
		ShowExtendedUserInterface = 0x00000020,
		ForceDownloadofNewMessages = 0x00001000,
		ShowPasswordDialog = 0x00020000
	}

	/// <summary>
	/// The name to assign to a recipient based on what type it is, ie
	/// whether it is cc, to, etc
	/// </summary>
	public enum RecipientTypes
	{
		/// <summary>
		/// These numbers are written into MapiRecipient.RecipientType and compared against it when
		/// building the eml headers.
		/// </summary>
		Originator = 0,
		To = 1,
		CC = 2,
		BCC = 3
	}

	/// <summary>
	/// The types of messages that can be read
	/// </summary>
	[Flags]
	public enum MessageTypes
	{
		Unread = 1,
		ReceiptRequested = 2,
		Sent = 4
	}

	/// <summary>
	/// The mapi flags to use for sending mail
	/// </summary>
	[Flags]
	public enum SendMailFlags
	{
		ShowLogonInterface = 1,
		OpenNewSession = 2,
		ShowDialog = 8
	}

	/// <summary>
	/// The flags to send to the mapi reader telling it how to read
	/// messages (through the message bank in essence)
	/// </summary>
	[Flags]
	public enum ReaderFlags
	{
		/// <summary>
		/// These flags are passed to MapiFindNext; the connection uses ReturnLongMessageIds so that
		/// ids can serve as file names.
		/// </summary>
		ReturnOnlyUnreadMessages = 32,
		ReturnMessagesInOrder = 256,
		ReturnLongMessageIds = 16384
	}

	/// <summary>
	/// When reading messages, the following flags can be provided
	/// to determine what of the message to read
	/// </summary>
	[Flags]
	public enum ReadMessageFlags
	{
		/// <summary>
		/// These flags are passed to MapiReadMail; OR them together to combine behaviours.
		/// </summary>
		OnlyReadHeaderInformation = 64,
		LeaveMessageUnread = 128,
		SaveBodyAsAttachment = 512,
		SuppressAttachments = 2048
	}
}
