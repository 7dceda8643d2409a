using System;
using MetaDataExceptionManagement;
using Win32Library;

namespace SimpleMapiLibrary
{
	/// <summary>
	/// Reads the messages and lets you move over them in a sequential
	/// pass
	/// </summary>
	public class SimpleMapiReader
	{
		/// <summary>
		/// The mapi connection on which to operate
		/// </summary>
		private SimpleMapiConnection mapiConn;

		/// <summary>
		/// The current mapi message
		/// </summary>
		private MapiLibrary.MapiMessage currentMessage = null;

		/// <summary>
		/// The flags to use when determining which messages to return etc
		/// </summary>
		private int readerFlags = 0;

		/// <summary>
		/// The flags to use when determining how to read the headers of a
		/// message, plus whether the the attachments should be included etc
		/// </summary>
		private int messageFlags = 0;

		/// <summary>
		/// The current message id to use
		/// </summary>
		private string currentMessageId = null;

		/// <summary>
		/// The current mapi message object
		/// </summary>
		public MapiLibrary.MapiMessage CurrentMessage
		{
			get{return currentMessage;}
		}

		/// <summary>
		/// The flags used to determine the messages to read
		/// </summary>
		public int ReaderFlags
		{
			get{return readerFlags;}
			set{readerFlags = value;}
		}

		/// <summary>
		/// The flags to use for how to extract a message
		/// </summary>
		public int MessageFlags
		{
			get{return messageFlags;}
			set{messageFlags = value;}
		}

		/// <summary>
		/// Creates the Simple Mapi Reader.
		/// </summary>
		/// <param name="mapiConnection">Connection (see SimpleMapiConnection).</param>
		/// <param name="mapiReaderFlags">Connection flags passed to MapiFindNext (see ReaderFlags).</param>
		/// <param name="mapiMessageFlags">Message flags passed to MapiReadMail (see MessageFlags).</param>
		public SimpleMapiReader(SimpleMapiConnection mapiConnection, int mapiReaderFlags, int mapiMessageFlags)
		{
			try
			{
				// The message passed here is used as the exception's parameter name.
				if(mapiConnection == null)
					throw new ArgumentNullException("Null mapiconnection passed to mapi rader");
				mapiConn = mapiConnection;
				readerFlags = mapiReaderFlags;
				messageFlags = mapiMessageFlags;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating simpel mapi reader", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Moves to the message specified by the given id
		/// </summary>
		/// <param name="messageId">message id</param>
		/// <returns>true on success, exception otherwise</returns>
		public bool MoveTo(string messageId)
		{
			try{
				MapiLibrary.MapiMessage message = new MapiLibrary.MapiMessage();

				// Open the connection first if needed, as MoveNext does.
				if(!mapiConn.IsOpen)
				{
					mapiConn.Open();
				}
				int readOutcome = MapiLibrary.MapiReadMail(this.mapiConn.sessionId, this.mapiConn.handle, messageId, messageFlags, ref message);
				if(readOutcome != 0)
				{
					throw new ApplicationException("Error reading next mail message: " + Win32Library.MapiLibrary.GetMapiErrorMessage(readOutcome));
				}

				// Recording the id makes the next MoveNext continue searching from this message.
				currentMessageId = messageId;
				this.currentMessage = message;

				return true;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error moving to message", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Moves to the first message in the message bank
		/// </summary>
		/// <returns>true if moved, exception otherwise</returns>
		public bool MoveFirst()
		{
			try
			{
				// Clearing the seed id makes MapiFindNext start again from the first message.
				currentMessageId = null;
				return MoveNext();
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing move first", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Moves to the next message
		/// </summary>
		/// <returns>true if moved, exception otherwise</returns>
		public bool MoveNext()
		{
			try
			{
				//Reset current message
				currentMessage = null;

				//First connect to the Mapi Session if not already done so
				if(!mapiConn.IsOpen)
				{
					mapiConn.Open();
				}

				//Retrieve the next message
				string nextMessageId = null;
				int findOutcome = MapiLibrary.MapiFindNext(mapiConn.sessionId, mapiConn.handle, null, currentMessageId, readerFlags, ref nextMessageId);
				// Code 16 is passed through as the end-of-list case, and it reaches the "return
				// false" line below.
				if(findOutcome != 0 && findOutcome != 16)
				{
					throw new ApplicationException("Error finding next mail message: " + Win32Library.MapiLibrary.GetMapiErrorMessage(findOutcome));
				}
				else if(findOutcome <= 0)
				{
					MapiLibrary.MapiMessage message = null;

					int readOutcome = MapiLibrary.MapiReadMail(mapiConn.sessionId, mapiConn.handle, nextMessageId.ToString(), messageFlags, ref message);
					if(readOutcome != 0)
					{
						throw new ApplicationException("Error reading next mail message: " + Win32Library.MapiLibrary.GetMapiErrorMessage(readOutcome));
					}

					currentMessageId = nextMessageId.ToString();
					currentMessage = message;
					if(message == null)
						return false;
					return true;
				}
				return false;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error moving to next message", exc);
				throw exc;
			}
		}
	}
}
