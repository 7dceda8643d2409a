using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Text;
using MetaDataServices;
using Microsoft.Office.Interop.Outlook;
using OutlookLibraries;
using OutlookScannerLibraries;
using Xunit;

namespace OutlookScannerLibraries.Tests
{
	// Inside the namespace, so that it wins over the stand-in program's namespace of that name.
	using MetaDataServices.Tests;

	/// <summary>
	/// The jobs of OutlookScannerLibraries: an Outlook store filled through the stand-in's object
	/// model, filed through the SQL Server stand-in into the program's standard folder tree. One
	/// class, so that no two tests share the store setting at once.
	/// </summary>
	public class OutlookScanJobTests
	{
		/// <summary>A fresh store with a contact, a mail from her, and an appointment.</summary>
		private static void FillStore()
		{
			Environment.SetEnvironmentVariable("OUTLOOK_STORE", Path.Combine(Path.GetTempPath(), "outlook-store-" + Guid.NewGuid().ToString("N")));
			ApplicationClass outlook = new ApplicationClass();
			ContactItemClass contact = (ContactItemClass)outlook.CreateItem(OlItemType.olContactItem);
			contact.FirstName = "Ann";
			contact.LastName = "Lee";
			contact.FullName = "Ann Lee";
			contact.Email1Address = "ann@example.org";
			contact.CompanyName = "Lee Ltd";
			contact.Save();
			MailItemClass mail = (MailItemClass)outlook.CreateItem(OlItemType.olMailItem);
			mail.Subject = "Quarterly report";
			mail.SenderName = "Ann Lee";
			mail.SenderEmailAddress = "ann@example.org";
			mail.To = "Bob Stone <bob@example.org>";
			mail.ReceivedTime = new DateTime(2005, 3, 14, 9, 30, 0);
			mail.Save();
			AppointmentItemClass appointment = (AppointmentItemClass)outlook.CreateItem(OlItemType.olAppointmentItem);
			appointment.Subject = "Dentist";
			appointment.Start = new DateTime(2005, 4, 2, 10, 0, 0);
			appointment.End = new DateTime(2005, 4, 2, 11, 0, 0);
			appointment.Save();
		}

		private static MetaDataManager OpenTree(string server)
		{
			MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
			db.Open();
			MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
			new MetaDataFolderCreate(db, manager).CreateMetaDataFolders();
			return manager;
		}

		private static void Dump(MetaDatabase db, MetaDataFolder folder, string indent, StringBuilder text)
		{
			text.Append(indent + folder.FolderName + " (" + folder.FolderType + "):");
			foreach (MetaDataItem item in db.GetAllIndexItems(folder.IndexId))
			{
				text.Append(" [" + item.ItemName + "]");
			}
			text.Append("\n");
			foreach (MetaDataFolder sub in db.GetSubFolders(folder.FolderId))
			{
				Dump(db, sub, indent + "  ", text);
			}
		}

		/// <summary>The scanner as the Add Content wizard drives it, over the store's folders of the given names.</summary>
		private static void Scan(MetaDataManager manager, params string[] names)
		{
			Scan(manager, DateTime.MinValue, names);
		}

		/// <summary>The same, in Quick mode from the date given (none for DateTime.MinValue).</summary>
		private static void Scan(MetaDataManager manager, DateTime since, params string[] names)
		{
			OutlookConnection connection = new OutlookConnection();
			connection.Open();
			OutlookFolderInfo store = connection.GetFolderNameList()[0];
			ArrayList folders = new ArrayList();
			foreach (OutlookFolderInfo info in connection.GetSubFolderInfo(store.EntryId, store.StoreId))
			{
				if (Array.IndexOf(names, info.FolderName) >= 0)
				{
					OutlookScanner.OutlookScannerFolder folder = new OutlookScanner.OutlookScannerFolder();
					folder.FolderPath = info.FolderPath;
					folder.EntryId = info.EntryId;
					folder.StoreId = info.StoreId;
					folder.SynchronizationMode = OutlookSynchronizationMode.OneWay;
					folder.ItemCount = info.ItemCount;
					folders.Add(folder);
				}
			}
			OutlookScanner.OutlookScannerFolder[] list = (OutlookScanner.OutlookScannerFolder[])folders.ToArray(typeof(OutlookScanner.OutlookScannerFolder));
			OutlookScanner scanner = since == DateTime.MinValue ? new OutlookScanner(connection, manager, list) : new OutlookScanner(connection, manager, list, since);
			scanner.ThreadError += delegate(object sender, MetaDataExceptionManagement.ThreadErrorArgs e) { throw new System.Exception(e.ErrorMessage, e.ErrorException); };
			scanner.Scan();
			scanner.Dispose();
		}

		[Fact]
		public void ScanFilesCalendarSendersAndContactsOnce()
		{
			FillStore();
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = OpenTree(server).Database;
					Scan(new MetaDataManager(db, MetaDataRuleServer.GetRuleServer()), "Contacts", "Drafts", "Calendar");
					StringBuilder text = new StringBuilder();
					Dump(db, db.GetFolderByPath("ROOT", "Outlook Items"), "", text);
					// Adding data again, the wizard's manager looks for what is there.
					MetaDataManager adding = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer());
					adding.QueryDatabaseForData = true;
					adding.InsertBatchSize = 0;
					Scan(adding, "Contacts", "Drafts", "Calendar");
					Dump(db, db.GetFolderByPath("ROOT", "Outlook Items"), "", text);
					string filed = "Outlook Items (Outlook): [Ann Lee] [Dentist] [Lee, Ann]\n"
						+ "  Contacts (Contact): [Ann Lee] [Lee, Ann]\n"
						+ "    Lee, Ann (ContactList): [Ann Lee] [Lee, Ann]\n"
						+ "  Drafts (MailFolder): [Ann Lee] [Lee, Ann]\n"
						+ "    Lee, Ann (ContactList): [Ann Lee]\n"
						+ "  Outlook Calendar (Calendar): [Ann Lee] [Dentist] [Lee, Ann]\n"
						+ "    2005 (CalendarYear): [Dentist]\n"
						+ "      April (CalendarMonth): [Dentist]\n"
						+ "        02 (CalendarDay): [Dentist]\n"
						+ "      March (CalendarMonth): [Ann Lee]\n"
						+ "        14 (CalendarDay): [Ann Lee]\n";
					Assert.Equal(filed + filed, text.ToString());
				});
			}
		}

		// A Quick mode scan limits mail by date, and still reads every contact, however long ago changed.
		[Fact]
		public void QuickScanReadsContactsChangedBeforeItsDate()
		{
			FillStore();
			foreach (string item in Directory.GetFiles(Environment.GetEnvironmentVariable("OUTLOOK_STORE"), "*.item", SearchOption.AllDirectories))
			{
				File.WriteAllText(item, System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(item), "LastModificationTime=.*", "LastModificationTime=2005-01-01T00:00:00"));
			}
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = OpenTree(server).Database;
					Scan(new MetaDataManager(db, MetaDataRuleServer.GetRuleServer()), new DateTime(2005, 3, 1), "Contacts", "Drafts");
					StringBuilder text = new StringBuilder();
					Dump(db, db.GetFolderByPath("ROOT", "Outlook Items"), "", text);
					Assert.Contains("  Contacts (Contact): [Ann Lee] [Lee, Ann]\n", text.ToString());
					Assert.Contains("  Drafts (MailFolder): [Ann Lee] [Lee, Ann]\n", text.ToString());
				});
			}
		}

		// As a mail dropped from the desktop search pane is filed: the mail is looked up by
		// its entry ID and filed from its parent folder's information.
		[Fact]
		public void DroppedMailIsFiled()
		{
			FillStore();
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = OpenTree(server).Database;
					OutlookConnection connection = new OutlookConnection();
					connection.Open();
					OutlookFolderInfo drafts = connection.GetSpecialFolder(OutlookSpecialFolders.Drafts);
					OutlookReader reader = new OutlookReader(connection, drafts.EntryId, drafts.StoreId, new string[] { "Subject" });
					reader.MoveNext();
					OutlookItem mail = connection.GetOutlookItem((string)reader.CurrentRow["EntryID"], null);

					DataTable table = mail.CreateTableFromSchema();
					DataRow row = table.NewRow();
					mail.FillDataRow(row);
					OutlookFolderInfo parent = mail.GetParentFolderInfo();
					OutlookItemChangedInfo info = new OutlookItemChangedInfo();
					info.FolderStoreId = (string)row["StoreID"];
					info.ItemChangeType = OutlookChangeType.Added;
					info.ItemEntryId = (string)row["EntryID"];
					info.ItemType = typeof(MailItem);
					info.FolderName = parent.FolderName;
					info.FolderEntryId = parent.EntryId;
					OutlookSynchronizer synchronizer = new OutlookSynchronizer(connection, new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0));
					synchronizer.LimitEmailsToContacts = false;
					synchronizer.IncludeAttachments = true;
					synchronizer.IncludeAllAddresses = false;
					MetaDataItem[] filed = synchronizer.ProcessOutlookMailAdd(info);

					Assert.Equal("Drafts", parent.FolderName);
					StringBuilder text = new StringBuilder();
					foreach (MetaDataItem item in filed)
					{
						text.Append("[" + item.ItemName + "]");
					}
					Assert.Equal("[Ann Lee]", text.ToString());
					// Filed under its sender among the contacts, and under the sender's mail domain among the companies.
					foreach (string path in new string[] { @"Jalrolio\Contacts\Lee, Ann", @"Jalrolio\Companies\Example\Contacts\Lee, Ann" })
					{
						text = new StringBuilder();
						Dump(db, db.GetFolderByPath("ROOT", path), "", text);
						Assert.StartsWith("Lee, Ann (MDFolder_OrganizationContacts): [Ann Lee]\n", text.ToString());
					}
				});
			}
		}
	}
}
