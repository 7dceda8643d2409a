using System;
using System.Collections;
using System.IO;
using System.Xml;
using MetaDataServices;
using Xunit;

namespace ActScannerLibraries.Tests
{
	// Inside the namespace, so that it wins over the stand-in program's namespace of that name.
	using MetaDataServices.Tests;

	/// <summary>
	/// The ACT! scan job: the test's ACT database file (tests/ActDatabaseLibraries.Tests/ActDatabase.xml),
	/// read through the ACT! stand-in, filed through the SQL Server stand-in.
	/// </summary>
	public class ActScanJobTests
	{
		private static ArrayList events = new ArrayList();

		/// <summary>The test's ACT database, its attachment note pointing at a file that exists.</summary>
		private static string ActDatabase()
		{
			string folder = Path.Combine(Path.GetTempPath(), "act-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			string attachment = Path.Combine(folder, "contract.txt");
			File.WriteAllText(attachment, "signed");
			XmlDocument database = new XmlDocument();
			database.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActDatabase.xml"));
			database.SelectSingleNode("//table[@name='NoteHistory']/record/value[@id='28']").InnerText = attachment;
			string path = Path.Combine(folder, "contacts.xml");
			database.Save(path);
			return path;
		}

		private static ArrayList Names(ArrayList items)
		{
			ArrayList names = new ArrayList();
			foreach (MetaDataItem item in items)
			{
				names.Add(item.ItemName + " (" + item.ItemType + ")");
			}
			names.Sort();
			return names;
		}

		// The scan, as the startup scanner drives it, files a folder per company and per
		// named contact under "ACT! Data", with their activities and notes, and dates each of
		// these; it tells of its progress as it goes.
		[Fact]
		public void ScanFilesContactsActivitiesAndNotes()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
					db.Open();
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
					new MetaDataFolderCreate(db, manager).CreateMetaDataFolders();

					MetaActScanner scanner = new MetaActScanner(manager, ActDatabase());
					scanner.ActScanStart += delegate(object s, MetaActScanner.ActScanStartArgs e) { events.Add("start " + e.TotalItemCount); };
					scanner.ActContactScanStart += delegate(object s, MetaActScanner.ActContactScanStartArgs e) { events.Add(e.ContactName); };
					scanner.ActContactItemsScanStart += delegate(object s, MetaActScanner.ActContactItemsScanStartArgs e) { events.Add(e.ItemType + " " + e.ItemCount); };
					scanner.ActItemScanStart += delegate(object s, MetaActScanner.ActItemScanStartArgs e) { events.Add("item"); };
					scanner.ActFinishedScan += delegate(object s, MetaActScanner.ActFinishedScanArgs e) { events.Add("finished " + e.ItemsProcessed); };
					scanner.ThreadError += delegate(object s, MetaDataExceptionManagement.ThreadErrorArgs e) { events.Add(e.ErrorException.ToString()); };
					scanner.ScanAct();

					Assert.Equal(new string[] { "start 3", "John Smith", "Activities 2", "item", "item", "Notes 1", "item",
						"Mary Jones", "Activities 0", "Notes 1", "item", "finished 3" }, events.ToArray());

					MetaDataFolder actData = db.GetFolderByPath("ROOT", "ACT! Data");
					Assert.Equal(MetaDataFolderType.ACT_Directory, actData.FolderType);
					MetaDataFolder john = db.GetFolderByPath(actData.FolderId, "Acme\\Smith, John");
					Assert.Equal(MetaDataFolderType.ACT_Contact, john.FolderType);
					Assert.Equal(new string[] { "Call about the order (ACT! Call)", "Quarterly review (ACT! Meeting)" },
						Names(db.GetAllIndexItems(db.GetSubFolderByName(john.FolderId, "ACT! Activities").IndexId)).ToArray());
					Assert.Equal(new string[] { "Order confirmed by phone (ACT! Note)" },
						Names(db.GetAllIndexItems(db.GetSubFolderByName(john.FolderId, "ACT! Notes").IndexId)).ToArray());
					MetaDataFolder mary = db.GetFolderByPath(actData.FolderId, "Unfiled Contacts\\Jones, Mary");
					Assert.Null(db.GetSubFolderByName(mary.FolderId, "ACT! Activities"));
					Assert.Equal(new string[] { "contract.txt (FILE)" },
						Names(db.GetAllIndexItems(db.GetSubFolderByName(mary.FolderId, "ACT! Notes").IndexId)).ToArray());

					MetaDataItem contact = db.GetObjectFromApplicationId("C1");
					Assert.Equal("ACT! Contact", contact.ItemType);
					Assert.Equal("Smith, John", contact.ItemName);
					Assert.Equal("A1", db.GetObjectFromApplicationIds("A1", "C1").ItemFirstApplicationId);

					MetaDataAttrIndex day = db.GetIndexFromAttrs(new MetaDataAttr[] { db.GetAttrByName("ACT! Data"),
						db.GetAttrByName("2004"), db.GetAttrByName("March"), db.GetAttrByName("15") }, false);
					Assert.Equal(new string[] { "Call about the order (ACT! Call)", "Order confirmed by phone (ACT! Note)" },
						Names(db.GetIndexItems(day.AttrIndexId)).ToArray());
					db.Close();
				});
			}
		}
	}
}
