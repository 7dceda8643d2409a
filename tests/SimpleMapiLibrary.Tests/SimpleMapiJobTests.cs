using System;
using System.Collections;
using System.IO;
using System.Text;
using MetaDataExceptionManagement;
using MetaDataServices;
using SimpleMapiLibrary;
using SimpleMapiScannerLibraries;
using Win32Library;
using Xunit;

namespace SimpleMapiLibrary.Tests
{
	using MetaDataServices.Tests;

	/// <summary>
	/// The Simple MAPI jobs, through the MAPI32 stand-in (stubs/Mapi32) over a fresh mail folder of
	/// .eml files named by MAPI_MAIL_FOLDER. Run with MONO_IOMAP=all, as the program is.
	/// </summary>
	public class SimpleMapiJobTests
	{
		private const string Budget = "From: \"Ann Smith\" <ann@example.org>\r\nTo: \"Bob Jones\" <bob@example.org>,\r\n\tcarol@example.org\r\n"
			+ "Cc: dave@example.org\r\nSubject: Budget\r\nDate: Tue, 10 Jun 2003 09:15:00 +0000\r\nMIME-Version: 1.0\r\n"
			+ "Content-Type: multipart/mixed; boundary=\"part\"\r\n\r\n--part\r\nContent-Type: text/plain\r\n\r\nFigures attached.\r\n"
			+ "--part\r\nContent-Type: text/plain; name=\"figures.txt\"\r\nContent-Disposition: attachment; filename=\"figures.txt\"\r\n"
			+ "Content-Transfer-Encoding: base64\r\n\r\nMSwyLDMK\r\n--part--\r\n";
		private const string Minutes = "From: ann@example.org\nTo: bob@example.org\nSubject: Minutes\nDate: Wed, 11 Jun 2003 10:00:00 +0000\n\nAs agreed.\n";
		private const string Invoice = "From: Bob <bob@example.org>\nTo: ann@example.org\nSubject: Invoice\nDate: Wed, 2 Jul 2003 16:30:00 +0000\n\nDue soon.\n";

		private static ArrayList errors = new ArrayList();

		/// <summary>A new empty mail folder, named to the stand-in.</summary>
		private static string MailFolder()
		{
			string folder = Path.Combine(Path.GetTempPath(), "mapi-mail-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			Environment.SetEnvironmentVariable("MAPI_MAIL_FOLDER", folder);
			return folder;
		}

		// A message with two recipients, a copy and an attachment, sent as the program's Send
		// Email sends it, arrives in the mail folder.
		[Fact]
		public void SentMailArrivesInTheMailFolder()
		{
			string folder = MailFolder();
			string attachment = Path.Combine(Path.GetTempPath(), "agenda-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(attachment, "Agenda: the budget\n");

			SimpleMapiConnection connection = new SimpleMapiConnection(new IntPtr(1), 2);
			connection.Open();
			connection.SendMail("ann@example.org;bob@example.org", "Meeting", "See the agenda.", attachment, "carol@example.org", null, 8);
			connection.Close();

			string[] sent = Directory.GetFiles(folder, "*.eml");
			Assert.Single(sent);
			string text = File.ReadAllText(sent[0]);
			Assert.Contains("To: <ann@example.org>,\n\t<bob@example.org>\nCc: <carol@example.org>\nSubject: Meeting\n", text);
			Assert.Contains("\n\nSee the agenda.\n", text);
			Assert.Contains("filename=\"" + Path.GetFileName(attachment) + "\"", text);
			Assert.Contains(Convert.ToBase64String(File.ReadAllBytes(attachment)), text);
			Assert.False(connection.IsOpen);
		}

		// The reader lists the folder's messages in order; DisplayMapiMessage writes one out as
		// .eml, attachment included, and hands the file on to the shell (which Mono can't run, so the
		// hand-over is logged), later from its copy even when the message is gone.
		[Fact]
		public void ReaderListsMessagesAndDisplayWritesOneOut()
		{
			string folder = MailFolder();
			File.WriteAllText(Path.Combine(folder, "m1.eml"), Budget);
			File.WriteAllText(Path.Combine(folder, "m2.eml"), Minutes);
			SimpleMapiConnection connection = new SimpleMapiConnection(new IntPtr(1), 0);

			SimpleMapiReader reader = new SimpleMapiReader(connection, (int)ReaderFlags.ReturnLongMessageIds, (int)ReadMessageFlags.LeaveMessageUnread);
			ArrayList listed = new ArrayList();
			while (reader.MoveNext())
			{
				MapiLibrary.MapiMessage message = reader.CurrentMessage;
				listed.Add(message.MessageId + " " + message.Subject + " " + message.Sender.Name + " " + message.DateReceived
					+ " " + message.Recipients.Count + " " + message.Attachments.Count);
			}
			Assert.Equal(new string[] { "m1 Budget Ann Smith 2003/06/10 09:15 3 1", "m2 Minutes ann@example.org 2003/06/11 10:00 1 0" }, listed.ToArray());

			string temp = Path.Combine(folder, "temp");
			int opened = connection.DisplayMapiMessage("m1", temp);
			string written = File.ReadAllText(Path.Combine(temp, "m1.eml"));
			Assert.Contains("From: \"Ann Smith\"\n\t<ann@example.org>\n", written);
			Assert.Contains("To: \"Bob Jones\"\r\n\t<bob@example.org>,\r\n\t\"carol@example.org\"\r\n\t<carol@example.org>\n", written);
			Assert.Contains("CC: \"dave@example.org\"\r\n\t<dave@example.org>\nSubject: Budget\n", written);
			Assert.Contains("\n\nFigures attached.", written);
			Assert.Contains("filename=\"figures.txt\"\nContent-Transfer-Encoding: base64\n\nMSwyLDMK\n", written);
			string handedOn = temp + "\\m1.eml";
			Assert.True(opened == 0 || File.ReadAllText(ExceptionHandler.LogFile).Contains("Error opening file " + handedOn));

			File.Delete(Path.Combine(folder, "m1.eml"));
			Assert.Equal(opened, connection.DisplayMapiMessage("m1", temp));
			ApplicationException gone = Assert.Throws<ApplicationException>(() => reader.MoveTo("m1"));
			Assert.Equal("Error reading next mail message: Invalid message", gone.Message);
		}

		// The scanner files the folder's messages under the mail client's folder, by sender
		// (an address-only message joins its sender's named folder) and by date; a second scan
		// files nothing twice.
		[Fact]
		public void ScannerFilesSendersAndDatesOnce()
		{
			string folder = MailFolder();
			File.WriteAllText(Path.Combine(folder, "m1.eml"), Budget);
			File.WriteAllText(Path.Combine(folder, "m2.eml"), Minutes);
			File.WriteAllText(Path.Combine(folder, "m3.eml"), Invoice);
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
					db.Open();
					for (int scan = 0; scan < 2; scan++)
					{
						// A manager that looks for what is filed already, as the Add Content wizard's does
						// when it adds data (the MAPI Scanner menu's manager doesn't).
						MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer());
						manager.QueryDatabaseForData = true;
						SimpleMapiScanner scanner = new SimpleMapiScanner(new SimpleMapiConnection(new IntPtr(1), 2), manager);
						scanner.ThreadError += delegate(object sender, ThreadErrorArgs e) { errors.Add(e.ErrorException.ToString()); };
						scanner.Scan();
					}
					Assert.Empty(errors);

					string client = MapiLibrary.GetMapiDefaultClientName();
					MetaDataFolder mapiFolder = db.GetFolderByPath("ROOT", client);
					MetaDataFolder inbox = db.GetSubFolderByName(mapiFolder.FolderId, client + " Inbox");
					Assert.Equal(new string[] { "Budget", "Minutes" }, Items(db, db.GetSubFolderByName(inbox.FolderId, "Ann Smith")));
					Assert.Equal(new string[] { "Invoice" }, Items(db, db.GetSubFolderByName(inbox.FolderId, "Bob")));
					MetaDataFolder calendar = db.GetFolderByPath(mapiFolder.FolderId, client + " Calendar\\2003");
					Assert.Equal(new string[] { "Budget", "Invoice", "Minutes" }, Items(db, calendar));
					Assert.Equal(new string[] { "Minutes" }, Items(db, db.GetFolderByPath(calendar.FolderId, "June\\11")));
					Assert.Equal(new string[] { "Invoice" }, Items(db, db.GetFolderByPath(calendar.FolderId, "July\\02")));
					db.Close();
				});
			}
		}

		// A sender first seen by address alone and later named with a name another address has, and
		// a message with no sender, still let the scan file every message of that sender.
		[Fact]
		public void ScannerFilesARenamedSenderAndSkipsAMessageWithNoSender()
		{
			string folder = MailFolder();
			File.WriteAllText(Path.Combine(folder, "m1.eml"), Invoice.Replace("From: Bob <bob@example.org>", "From: Ann <ann@work.org>"));
			File.WriteAllText(Path.Combine(folder, "m2.eml"), Minutes);
			File.WriteAllText(Path.Combine(folder, "m3.eml"), Minutes.Replace("From: ann@example.org", "From: Ann <ann@example.org>").Replace("Minutes", "Agenda"));
			File.WriteAllText(Path.Combine(folder, "m4.eml"), Minutes.Replace("From: ann@example.org\n", "").Replace("Minutes", "Note"));
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
					db.Open();
					ArrayList failed = new ArrayList();
					SimpleMapiScanner scanner = new SimpleMapiScanner(new SimpleMapiConnection(new IntPtr(1), 2), new MetaDataManager(db, MetaDataRuleServer.GetRuleServer()));
					scanner.ThreadError += delegate(object sender, ThreadErrorArgs e) { failed.Add(e.ErrorException.ToString()); };
					scanner.Scan();
					Assert.Empty(failed);

					string client = MapiLibrary.GetMapiDefaultClientName();
					MetaDataFolder inbox = db.GetSubFolderByName(db.GetFolderByPath("ROOT", client).FolderId, client + " Inbox");
					Assert.Equal(new string[] { "Agenda", "Invoice", "Minutes" }, Items(db, db.GetSubFolderByName(inbox.FolderId, "Ann")));
					db.Close();
				});
			}
		}

		/// <summary>The descriptions (the subjects) of the items listed in a folder, sorted.</summary>
		private static string[] Items(MetaDatabase db, MetaDataFolder folder)
		{
			ArrayList paths = new ArrayList();
			foreach (MetaDataItem item in db.GetAllIndexItems(folder.IndexId))
			{
				paths.Add(item.ItemDescription);
			}
			paths.Sort();
			return (string[])paths.ToArray(typeof(string));
		}
	}
}
