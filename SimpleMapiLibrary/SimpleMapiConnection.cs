using System;
using SimpleMapiLibrary;
using System.IO;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using MetaDataExceptionManagement;
using Win32Library;

namespace SimpleMapiLibrary
{
	/// <summary>
	/// The connection that exists with the mail provider
	/// </summary>
	public class SimpleMapiConnection
	{
		/// <summary>
		/// The session created by the mail provider
		/// </summary>
		internal IntPtr sessionId;

		/// <summary>
		/// A handle for the Mapi session
		/// </summary>
		internal IntPtr handle;

		/// <summary>
		/// The Flags to use during login
		/// </summary>
		private int logonFlags = 0;

		/// <summary>
		/// Creates a new Simple Mapi Connection.
		/// </summary>
		/// <param name="windowHandle">Used as the parent for interface windows.</param>
		/// <param name="logonConnectionFlags">Connection flags passed to MapiLogon (see LogonFlags).</param>
		public SimpleMapiConnection(IntPtr windowHandle, int logonConnectionFlags)
		{
			try
			{
				// A zero handle is refused here, so every later logon, logoff, read and send call
				// receives a real parent window.
				if(windowHandle == IntPtr.Zero)
					throw new ArgumentNullException("windowHandle");

				this.handle = windowHandle;
				logonFlags = logonConnectionFlags;

			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating new simple mapi connection", exc);
				// Rethrowing the caught object resets its stack trace, so the trace starts in this
				// method after the handler has logged it.
				throw exc;
			}
		}

		/// <summary>
		/// Checks if the connection is currently open
		/// </summary>
		public bool IsOpen
		{
			get
			{
				// IsOpen depends only on sessionId, which Open fills in and Close clears; the
				// window handle plays no part.
				if(this.sessionId == IntPtr.Zero)
				{
					return false;
				}
				return true;
			}
		}

		/// <summary>
		/// Determines the logon flags to use when creating a
		/// new mapi session
		/// </summary>
		public int LogonFlags
		{
			get{return logonFlags;}
			set{logonFlags = value;}
		}

		/// <summary>
		/// Opens connection with the mail provider
		/// </summary>
		/// <returns>0 on success, -1 or exception if error</returns>
		public int Open()
		{
			return Open(null, null);
		}

		/// <summary>
		/// Opens a connection with the mail provider
		/// </summary>
		/// <param name="userId">User identification</param>
		/// <param name="password">User authentication</param>
		/// <returns>0 on success, -1 or exception if error</returns>
		public int Open(string userId, string password)
		{
			try{

				//Mapi logon
				int outcome = MapiLibrary.MapiLogon(this.handle, userId, password, this.logonFlags, ref sessionId);
				// Only positive MAPI codes count as errors here; a zero code with no session
				// yields -1 instead of an exception.
				if(outcome > 0)
				{
					throw new ApplicationException("Error logging on to mapi session: " + Win32Library.MapiLibrary.GetMapiErrorMessage(outcome));
				}
				// A zero result from logon can still leave sessionId at zero, and in that case the
				// connection stays closed.
				if(sessionId == IntPtr.Zero)
					return -1;
				return 0;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error opening simple mapi connection", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Closes the current Mapi connection
		/// </summary>
		/// <returns>0 on success, -1 or exception if error</returns>
		public int Close()
		{
			try
			{
				//Mapi log off
				int outcome = MapiLibrary.MapiLogoff(sessionId, handle, 0);
				if(outcome > 0)
				{
					throw new ApplicationException("Error logging off of mapi session: " + Win32Library.MapiLibrary.GetMapiErrorMessage(outcome));
				}

				// The session id is cleared only after a successful logoff, so a failed logoff
				// leaves IsOpen true.
				sessionId = IntPtr.Zero;
				return 0;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error closing simple mapi connection", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Displays a mapi message in the browser by writing the source to
		/// an eml file
		/// </summary>
		/// <param name="messageId">identification of the message</param>
		/// <param name="tempDirectory">directory to which the message will be written</param>
		/// <returns>0 on success, -1 or exception on error</returns>
		public int DisplayMapiMessage(string messageId, string tempDirectory)
		{
			try
			{
				//Build the filename of the eml file from which to read the message
				string emlFileName = tempDirectory + "\\" + messageId + ".eml";
				FileInfo emlFile = new FileInfo(emlFileName);

				//Try read the message from cache first
				if(emlFile.Exists)
				{
					//Found the message in temp cache, no need to download it
					return OpenEmlFile(emlFileName);
				}

				//Cleanup the temp directory if there are more than 100 files in the directory
				DirectoryInfo directory = new DirectoryInfo(tempDirectory);
				if(directory.Exists)
				{
					FileInfo[] fileBank = directory.GetFiles();
					// Cleanup runs only above 100 files and then deletes all but ten, in the order
					// GetFiles returns them, which is not guaranteed to be oldest first. For
					// example, 105 files means 95 deletions.
					if(fileBank.GetLength(0) > 100)
						CleanUpTempDirectory(tempDirectory, fileBank);
				}

				// Long ids are requested, and these are also the ids that become the cached .eml
				// file names.
				int readerFlags = (int)ReaderFlags.ReturnLongMessageIds;
				// Reading is meant to leave the message unread, so showing it does not change its
				// read state in the mail store.
				int messageFlags = (int)ReadMessageFlags.LeaveMessageUnread;
				//Create a Mapi message reader for retrieving file
				SimpleMapiReader reader = new SimpleMapiReader(this, readerFlags, messageFlags);

				//Move to the selected message
				if(reader.MoveTo(messageId))
				{
					MapiLibrary.MapiMessage currentMessage = reader.CurrentMessage;

					//Write the body and attachments of the message to the eml file
					//An eml file is a standard MIME html format file, excellent for
					//displaying and manipulating email messages.
					string filePath = WriteEmlFileFromMessage(currentMessage, tempDirectory);

					//Opens the eml file in the browser or associated viewer
					return OpenEmlFile(filePath);
				}
				else
				{
					//Error finding the selected message
					return -1;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error displaying mapi message", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Sends an email using Mapi
		/// </summary>
		/// <param name="address">email address to send to</param>
		/// <param name="subject">email subject</param>
		/// <param name="body">email body</param>
		/// <param name="attachment">full file path to attachment</param>
		/// <param name="ccString">email address to cc to</param>
		/// <param name="bccString">email address to bcc to</param>
		/// <param name="flags">mapi send mail flags to use</param>
		public void SendMail(string address, string subject, string body, string attachment, string ccString, string bccString, int flags)
		{
			try{

				MapiLibrary.MapiMessage newMessage = new MapiLibrary.MapiMessage();
				newMessage.Subject = subject;
				newMessage.Body = body;

				//Add recipient if supplied
				if(address != null)
				{
					// Splitting on ';' keeps empty entries, so a trailing ';' or ";;" adds a
					// recipient with an empty name and address.
					string[] recipients = Regex.Split(address, ";");
					foreach(string recips in recipients)
					{
						MapiLibrary.MapiRecipient recipient = new MapiLibrary.MapiRecipient();
						recipient.RecipientType = (int)RecipientTypes.To;
						// The same string is used as both the display name and the address.
						recipient.Name = recips;
						recipient.Address = recips;
						newMessage.Recipients.Add(recipient);
					}
				}

				//Add cc if supplied
				if(ccString != null)
				{
					string[] recipients = Regex.Split(ccString, ";");
					foreach(string recips in recipients)
					{
						MapiLibrary.MapiRecipient recipient = new MapiLibrary.MapiRecipient();
						recipient.RecipientType = (int)RecipientTypes.CC;
						recipient.Name = recips;
						recipient.Address = recips;
						newMessage.Recipients.Add(recipient);
					}
				}

				//Add bcc is supplied
				if(bccString != null)
				{
					string[] recipients = Regex.Split(bccString, ";");
					foreach(string recips in recipients)
					{
						MapiLibrary.MapiRecipient recipient = new MapiLibrary.MapiRecipient();
						recipient.RecipientType = (int)RecipientTypes.BCC;
						recipient.Name = recips;
						recipient.Address = recips;
						newMessage.Recipients.Add(recipient);
					}
				}

				//Add attachement if supplied
				if(attachment != null)
				{
					MapiLibrary.MapiAttachment file = new MapiLibrary.MapiAttachment();
					file.Path = attachment;
					newMessage.Attachments.Add(file);
				}

				//Send the email
				MapiLibrary.MapiSendMail(sessionId, handle, newMessage, flags);

			}catch(Exception exception)
			{
				ExceptionHandler.HandleMethodException("Error sending email using simple mapi", exception);
				throw exception;
			}
		}

		/// <summary>
		/// Attempts to open a specified eml file in the browser or assocaited
		/// application.
		/// </summary>
		/// <param name="fileName">eml file name</param>
		/// <returns>0 on success, -1 otherwise (or exception)</returns>
		private int OpenEmlFile(string fileName)
		{
			try{
				FileInfo emlFile = new FileInfo(fileName);

				//Open the eml file in the browser
				if(emlFile.Exists)
				{
					Process procBrowser = new Process();
					try
					{
						ProcessStartInfo procStartInfo = new ProcessStartInfo();
						procStartInfo.UseShellExecute = true;
						procStartInfo.Verb = "open";
						procStartInfo.FileName = fileName;
						procBrowser.StartInfo = procStartInfo;
						procBrowser.Start();
						return 0;
					}
					catch(System.Exception exc)
					{
						// The no-association case is found by matching the exception's English
						// message text, so a localized message takes the error path instead.
						if(exc.Message.Equals("No application is associated with the specified file for this operation"))
						{
							//Show the 'open with' dialog
							try{
								// The Open With dialog's return value becomes this method's
								// result.
								return Win32Library.Win32Functions.ShowOpenWithDialog(fileName);
							}
							catch(System.Exception openWithExc)
							{
								ExceptionHandler.HandleMethodException("Error opening OpenWith dialog for " + fileName, openWithExc);
							}
						}
						else
						{
							ExceptionHandler.HandleMethodException("Error opening file " + fileName, exc);
						}
					}
				}

				// -1 is returned when the file is missing or when opening it failed and the
				// failure was only logged.
				return -1;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error opening eml file", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Tries to clean up the temp directory if it has too many files, by
		/// removing the oldest first
		/// </summary>
		/// <param name="tempDirectory">the temp directory to clean up</param>
		/// <param name="files">the files to remove</param>
		/// <returns>integer specifying number of file NOT removed</returns>
		private int CleanUpTempDirectory(string tempDirectory, FileInfo[] files)
		{
			try
			{
				// The target count leaves ten files. A negative target means nothing is deleted.
				int filesToRemove = files.GetLength(0) - 10;

				for(int i = 0; i < files.GetLength(0); i++)
				{
					if(filesToRemove <= 0)
					{
						break;
					}
					try
					{
						FileInfo fileToRemove = files[i];
						fileToRemove.Delete();
						// The count drops only on a successful delete. Locked files are skipped,
						// so more files further down the list are taken in their place.
						filesToRemove--;
					}
					catch
					{
						//Do nothing
					}
				}

				// The return value is the number of intended deletions that did not happen.
				return filesToRemove;

			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error cleaning up temp mapi directory", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Writes the body and attachments of a Mapi message to an eml file.
		/// 
		/// Eml files are supported by many mail readers and offers a nice flat
		/// file that can be used.
		/// </summary>
		/// <param name="message">The mapi message to write</param>
		/// <param name="tempDirectory">the temp file directory to write to</param>
		/// <returns>string containing the full path of the eml file</returns>
		private string WriteEmlFileFromMessage(MapiLibrary.MapiMessage message, string tempDirectory)
		{
			try
			{
				//Check existence of directory
				DirectoryInfo directory = new DirectoryInfo(tempDirectory);
				if(!directory.Exists)
				{
					directory.Create();
				}

				//This will be the string name of the eml file
				string fileName = tempDirectory + "\\" + message.MessageId + ".eml";

				// The writer is closed only on the success path, so an exception leaves the file
				// open until finalization.
				StreamWriter messageToTempDir = new StreamWriter(fileName);
				// The boundary includes the message id, which keeps it distinct for each message.
				string boundary = "=_mixed_" + message.MessageId + "_=";

				//Write the 'envelope'
				messageToTempDir.WriteLine("Message-Id: " + message.MessageId);

				//Write the 'From' and 'Reply-To' address part
				if(message.Sender.Name != null)
				{
					messageToTempDir.WriteLine("From: \"" + message.Sender.Name + "\"");
				}
				if(message.Sender.Address != null)
				{
					messageToTempDir.WriteLine("\t<" + message.Sender.Address + ">");
				}

				//Write the to address part
				string toString = null;
				string ccString = null;
				string bccString = null;
				for(int r = 0; r < message.Recipients.Count; r ++)
				{
					// This flag marks that a name was written for this recipient, so the address
					// is appended after it as a "<...>" continuation line.
					bool passedFirstCondition = false;

					if(((MapiLibrary.MapiRecipient)message.Recipients[r]).RecipientType == (int)RecipientTypes.To)
					{
						if(toString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							toString += ("To: \"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							toString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						if(toString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							toString += ("To: <" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(passedFirstCondition && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							toString += ("\r\n\t<" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							// When no name was written and the header has already started, this
							// branch appends the name rather than the address.
							toString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
					}
					else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).RecipientType == (int)RecipientTypes.CC)
					{
						if(ccString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							ccString += ("CC: \"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							ccString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						if(ccString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							ccString += ("CC: <" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(passedFirstCondition && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							ccString += ("\r\n\t<" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							ccString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
					}
					else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).RecipientType == (int)RecipientTypes.BCC)
					{
						if(bccString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							bccString += ("BCC: \"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Name != null)
						{
							passedFirstCondition = true;
							bccString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
						if(bccString == null && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							bccString += ("BCC: <" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(passedFirstCondition && ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							bccString += ("\r\n\t<" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Address + ">");
						}
						else if(((MapiLibrary.MapiRecipient)message.Recipients[r]).Address != null)
						{
							bccString += (",\r\n\t\"" + ((MapiLibrary.MapiRecipient)message.Recipients[r]).Name + "\"");
						}
					}
				}
				if(toString != null)
				{
					messageToTempDir.WriteLine(toString);
				}
				if(ccString != null)
				{
					messageToTempDir.WriteLine(ccString);
				}
				if(bccString != null)
				{
					messageToTempDir.WriteLine(bccString);
				}

				//Write the subject and date
				if(message.Subject != null)
				{
					messageToTempDir.WriteLine("Subject: " + message.Subject);
				}
				// The date string is parsed with the "yyyy/MM/dd HH:mm" pattern. If parsing fails,
				// the current time is written so the Date header is still present.
				if(message.DateReceived != null)
				{
					try
					{
						System.Globalization.DateTimeFormatInfo dateFormatInfo = new System.Globalization.DateTimeFormatInfo();
						dateFormatInfo.FullDateTimePattern = "yyyy/MM/dd HH:mm";
						DateTime date = DateTime.Parse(message.DateReceived, dateFormatInfo);
						messageToTempDir.WriteLine("Date: " + date.ToString("ddd, d MMM yyyy, HH:mm:ss"));
					}
					catch
					{
						messageToTempDir.WriteLine("Date: " + DateTime.Now.ToString("ddd, d MMM yyyy, HH:mm:ss"));
					}
				}

				//Needed for an eml file as it uses a standard MIME format.
				if(message.Attachments.Count > 0)
				{
					messageToTempDir.WriteLine("Content-Type: multipart/mixed;");
					messageToTempDir.WriteLine("\tboundary=\"" + boundary + "\"");
					messageToTempDir.WriteLine();
				}
				
				//Write the body
				if(message.Attachments.Count > 0)
				{
					messageToTempDir.WriteLine("--" + boundary);
				}
				messageToTempDir.WriteLine("Content-Type: text/plain;");
				messageToTempDir.WriteLine("\tcharset=\"utf-8\"");
				messageToTempDir.WriteLine();
				
				//Just writes the body text to an eml file
				messageToTempDir.WriteLine(message.Body);
				messageToTempDir.WriteLine();

				//Write each attachment to the eml file in a base 64 encoded format
				for(int j = 0; j < message.Attachments.Count; j ++)
				{
					string filePath = ((MapiLibrary.MapiAttachment)message.Attachments[j]).Path;
					string fileName2 = Path.GetFileName(filePath);
					FileInfo attachment = new FileInfo(filePath);

					// Attachment paths that no longer exist are skipped silently and get no MIME
					// part.
					if(attachment.Exists)
					{
						messageToTempDir.WriteLine("--" + boundary);
						messageToTempDir.WriteLine("Content-Type: application/octet-stream; name=\"" + fileName2 + "\"");
						messageToTempDir.WriteLine("Content-Disposition: attachment; filename=\"" + fileName2 + "\"");
						messageToTempDir.WriteLine("Content-Transfer-Encoding: base64");
						messageToTempDir.WriteLine();

						//Read the file in
						FileStream attachmentFileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read);
						long attachmentFileSize = attachmentFileStream.Length;
						// The whole file is loaded into memory, and the int casts limit attachment
						// size to int.MaxValue bytes.
						byte[] attachmentFileBytes = new byte[attachmentFileSize];
						attachmentFileStream.Read(attachmentFileBytes, 0, (int)attachmentFileSize);
						attachmentFileStream.Close();

						//Base64 encode the attachment
						string base64EncodedAttachmentString = Convert.ToBase64String(attachmentFileBytes, 0, (int)attachmentFileSize);

						//Write it
						messageToTempDir.WriteLine(base64EncodedAttachmentString);
						messageToTempDir.WriteLine();
					}
				}

				//End the eml file
				if(message.Attachments.Count > 0)
				{
					// The closing boundary ends with "--" as MIME requires; without it the last
					// part is left unterminated.
					messageToTempDir.WriteLine("--" + boundary + "--");
				}

				messageToTempDir.Flush();
				messageToTempDir.Close();

				return fileName;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error writing eml file for message", exc);
				throw exc;
			}
		}
	}
}
