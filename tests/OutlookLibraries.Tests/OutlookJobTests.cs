using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Microsoft.Office.Interop.Outlook;
using OutlookLibraries;
using Xunit;

namespace OutlookLibraries.Tests
{
	/// <summary>
	/// The jobs of OutlookLibraries against the Outlook stand-in, each on a fresh store that the
	/// test fills through the stand-in's object model. One class, so that no two tests share the
	/// store setting at once.
	/// </summary>
	public class OutlookJobTests
	{
		private readonly ApplicationClass outlook;

		public OutlookJobTests()
		{
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			outlook = new ApplicationClass();
		}

		private OutlookFolderInfo Folder(OutlookConnection connection, string name)
		{
			OutlookFolderInfo store = connection.GetFolderNameList()[0];
			foreach (OutlookFolderInfo folder in connection.GetSubFolderInfo(store.EntryId, store.StoreId))
			{
				if (folder.FolderName == name)
				{
					return folder;
				}
			}
			throw new ArgumentException("No folder " + name);
		}

		private static DataRow ReadOnly(OutlookConnection connection, OutlookFolderInfo folder, string[] columns)
		{
			OutlookReader reader = new OutlookReader(connection, folder.EntryId, folder.StoreId, columns);
			Assert.True(reader.MoveNext());
			DataRow row = reader.CurrentRow;
			Assert.False(reader.MoveNext());
			reader.Close();
			return row;
		}

		[Fact]
		public void ConnectListsTheFolderTreeAndReadsEachKindOfItemAsSchemaRows()
		{
			MailItemClass mail = (MailItemClass)outlook.CreateItem(OlItemType.olMailItem);
			mail.Subject = "Quarterly report";
			mail.To = "Ann Lee <ann@example.org>; carl@example.org";
			mail.SenderName = "Bob Stone";
			mail.SenderEmailAddress = "bob@example.org";
			mail.ReceivedTime = new DateTime(2005, 3, 14, 9, 30, 0);
			mail.Save();
			AppointmentItemClass appointment = (AppointmentItemClass)outlook.CreateItem(OlItemType.olAppointmentItem);
			appointment.Subject = "Dentist";
			appointment.Start = new DateTime(2005, 4, 2, 10, 0, 0);
			appointment.Save();
			ContactItemClass contact = (ContactItemClass)outlook.CreateItem(OlItemType.olContactItem);
			contact.FullName = "Ann Lee";
			contact.Email1Address = "ann@example.org";
			contact.CompanyName = "Lee Ltd";
			contact.Save();
			TaskItemClass task = (TaskItemClass)outlook.CreateItem(OlItemType.olTaskItem);
			task.Subject = "File taxes";
			task.DueDate = new DateTime(2005, 4, 15);
			task.Save();
			NoteItemClass note = (NoteItemClass)outlook.CreateItem(OlItemType.olNoteItem);
			note.Body = "Call Ann";
			note.Save();

			OutlookConnection connection = new OutlookConnection();
			connection.Open();
			Assert.True(connection.IsOpen());
			OutlookFolderInfo[] stores = connection.GetFolderNameList();
			Assert.Equal("Personal Folders", stores[0].FolderName);
			Assert.Equal(10, stores[0].SubFolderCount);
			OutlookFolderInfo drafts = Folder(connection, "Drafts");
			Assert.Equal(@"Personal Folders\Drafts", drafts.FolderPath);
			Assert.Equal("MailItem", drafts.DefaultItemType);
			Assert.Equal(1, drafts.ItemCount);

			OutlookReader mailReader = new OutlookReader(connection, drafts.EntryId, drafts.StoreId, new string[] { "Subject", "SenderName", "SenderAddress", "ReceivedTime", "Recipients" });
			Assert.True(mailReader.MoveNext());
			Assert.Equal("Quarterly report", mailReader.CurrentRow["Subject"]);
			Assert.Equal("Bob Stone", mailReader.CurrentRow["SenderName"]);
			Assert.Equal("bob@example.org", mailReader.CurrentRow["SenderAddress"]);
			Assert.Equal(new DateTime(2005, 3, 14, 9, 30, 0), mailReader.CurrentRow["ReceivedTime"]);
			Assert.Equal(mail.EntryID, mailReader.CurrentRow["EntryID"]);
			DataRow[] recipients = mailReader.CurrentRecipients;
			Assert.Equal(2, recipients.Length);
			Assert.Equal("Ann Lee", recipients[0]["Name"]);
			Assert.Equal("ann@example.org", recipients[0]["Address"]);
			Assert.Equal("carl@example.org", recipients[1]["Address"]);
			// a data set filled twice from a folder keeps one table of each kind
			DataSet filled = new DataSet();
			OutlookAdapter adapter = new OutlookAdapter(connection, drafts.EntryId, drafts.StoreId);
			adapter.Fill(filled, "Drafts", null, null);
			adapter.Fill(filled, "Drafts", null, null);
			Assert.Equal(3, filled.Tables.Count);

			DataRow appointmentRow = ReadOnly(connection, Folder(connection, "Calendar"), null);
			Assert.Equal("Dentist", appointmentRow["Subject"]);
			Assert.Equal(new DateTime(2005, 4, 2, 10, 0, 0), appointmentRow["Start"]);
			DataRow contactRow = ReadOnly(connection, Folder(connection, "Contacts"), null);
			Assert.Equal("Ann Lee", contactRow["FullName"]);
			Assert.Equal("ann@example.org", contactRow["Email1Address"]);
			Assert.Equal("Lee Ltd", contactRow["CompanyName"]);
			DataRow taskRow = ReadOnly(connection, Folder(connection, "Tasks"), new string[] { "Subject", "Complete", "DueDate" });
			Assert.Equal("File taxes", taskRow["Subject"]);
			Assert.Equal(new DateTime(2005, 4, 15), taskRow["DueDate"]);
			DataRow noteRow = ReadOnly(connection, Folder(connection, "Notes"), new string[] { "Body" });
			Assert.Equal("Call Ann", noteRow["Body"]);
		}

		// A reader over items already open walks those items in their order and reaches the
		// first one again, backwards or by its index 0.
		[Fact]
		public void ReaderOverOpenItemsWalksThemFromTheFirst()
		{
			MailItemClass first = (MailItemClass)outlook.CreateItem(OlItemType.olMailItem);
			first.Subject = "First";
			first.Save();
			MailItemClass second = (MailItemClass)outlook.CreateItem(OlItemType.olMailItem);
			second.Subject = "Second";
			second.Save();
			OutlookConnection connection = new OutlookConnection();
			connection.Open();
			OutlookFolderInfo drafts = Folder(connection, "Drafts");
			OutlookItem[] items = { connection.GetOutlookItem(second.EntryID, drafts.StoreId), connection.GetOutlookItem(first.EntryID, drafts.StoreId) };

			OutlookReader reader = new OutlookReader(connection, items, drafts.EntryId, drafts.StoreId);
			Assert.True(reader.MoveNext());
			Assert.Equal("Second", reader.CurrentRow["Subject"]);
			Assert.True(reader.MoveNext());
			Assert.Equal("First", reader.CurrentRow["Subject"]);
			Assert.True(reader.MovePrevious());
			Assert.Equal("Second", reader.CurrentRow["Subject"]);
			Assert.True(reader.MoveLast());
			Assert.True(reader.MoveTo(0));
			Assert.Equal("Second", reader.CurrentRow["Subject"]);
			reader.Close();
		}
	
		/// <summary>The text of the item window shown last, which is then closed.</summary>
		private static string LastWindow()
		{
			Form window = System.Windows.Forms.Application.OpenForms[System.Windows.Forms.Application.OpenForms.Count - 1];
			string text = window.Text + "\n" + window.Controls[0].Text;
			window.Close();
			return text;
		}

		[Fact]
		public void CreateAndDisplayEachKindOfItemSendMailAndAttachContactsToANewItem()
		{
			OutlookConnection connection = new OutlookConnection();
			foreach (string itemType in new string[] { "Mail", "Appointment", "Contact", "Task", "Note" })
			{
				int open = System.Windows.Forms.Application.OpenForms.Count;
				connection.CreateAndDisplayItem(itemType);
				Assert.Equal(open + 1, System.Windows.Forms.Application.OpenForms.Count);
				Assert.Contains("MessageClass: IPM.", LastWindow());
			}

			string attachment = Path.Combine(Path.GetTempPath(), "agenda-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(attachment, "agenda");
			connection.SendMail("ann@example.org", "Agenda", "See attached.", null, attachment, "carl@example.org", "");
			string window = LastWindow();
			Assert.StartsWith("Agenda\n", window);
			Assert.Contains("To: ann@example.org", window);
			Assert.Contains("CC: carl@example.org", window);
			Assert.Contains("Attachment: " + attachment, window);
			OutlookFolderInfo drafts = connection.GetSpecialFolder(OutlookSpecialFolders.Drafts);
			Assert.Equal(1, drafts.ItemCount);

			ContactItemClass contact = (ContactItemClass)outlook.CreateItem(OlItemType.olContactItem);
			contact.FullName = "Ann Lee";
			contact.Save();
			OutlookItemIds ids = new OutlookItemIds();
			ids.EntryId = contact.EntryID;
			ids.StoreId = connection.GetSpecialFolder(OutlookSpecialFolders.Contacts).StoreId;
			connection.AttachContactItemsToNewItem(new OutlookItemIds[] { ids }, null, "Appointment");
			window = LastWindow();
			Assert.Contains("MessageClass: IPM.Appointment", window);
			Assert.Contains("Link: Ann Lee", window);
		}
	}
}
