using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using MetaDataExceptionManagement;
using MetaDataServices;
using Xunit;

namespace MetaDataServices.Tests
{
	/// <summary>
	/// The database jobs of MetaDataServices, each on a SQL Server stand-in of its own.
	/// </summary>
	public class DatabaseJobTests
	{
		private static MetaDatabase Open(string server)
		{
			MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
			db.Open();
			return db;
		}

		private static List<string> Names(ICollection folders)
		{
			List<string> names = new List<string>();
			foreach (MetaDataFolder folder in folders)
			{
				names.Add(folder.FolderName);
			}
			return names;
		}

		private static MetaDataFolder Named(ICollection folders, string name)
		{
			foreach (MetaDataFolder folder in folders)
			{
				if (folder.FolderName == name)
				{
					return folder;
				}
			}
			return null;
		}

		private static List<string> ItemNames(ICollection items)
		{
			List<string> names = new List<string>();
			foreach (MetaDataItem item in items)
			{
				names.Add(item.ItemName);
			}
			return names;
		}

		// The first open finds no database on the server, and the code's own create path
		// builds the tables, indexes and view; a second open finds the current version.
		[Fact]
		public void FirstOpenCreatesTheDatabase()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				MetaDatabase db = new MetaDatabase(sql.Server, "MetaDataDB", "MSDE");
				db.Open();
				db.Close();

				MetaDatabase again = new MetaDatabase(sql.Server, "MetaDataDB", "MSDE");
				again.Open();
				Assert.Equal("1.00.0001", again.GetDatabaseVersion());
				again.Close();
			}
		}

		// Preferences and preference lists written through MetaDataPref are read back on
		// a new connection.
		[Fact]
		public void PreferencesSurviveANewConnection()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataPref prefs = MetaDataPref.GetMetaDataPref();
					prefs.SetPref("HOME NODE", "Jalrolio's home");
					prefs.SetPref("FILE INCLUDE GROUPS", new string[] { "Office", "Pictures" });
					prefs.SetPref("HOME NODE", "Workspace");

					Assert.Equal("Workspace", prefs.GetPref("HOME NODE"));
					MetaDatabase other = Open(server);
					Assert.Equal("Workspace", other.GetPreference("HOME NODE").PrefValue);
					MetaDataPrefListValue[] list = other.GetPreference("FILE INCLUDE GROUPS").PrefList;
					Assert.Equal(new string[] { "Office", "Pictures" }, new string[] { list[0].PrefValue1, list[1].PrefValue1 });
					Assert.Equal(new string[] { "Office", "Pictures" }, prefs.GetPrefArray("FILE INCLUDE GROUPS"));
					other.Close();
				});
			}
		}

		// A preference list value whose key holds a quote is found again by that key.
		[Fact]
		public void PreferenceListKeyWithAQuoteIsFound()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataPref prefs = MetaDataPref.GetMetaDataPref();
					prefs.SetPref("RSS NEWS SITES", "on");
					MetaDataPrefListValue site = new MetaDataPrefListValue();
					site.PrefKey = "jalrolio's news";
					site.PrefValue1 = "Jalrolio's News";
					prefs.SetPrefListValue("RSS NEWS SITES", site);

					Assert.Equal("Jalrolio's News", prefs.GetPrefListValue("RSS NEWS SITES", "jalrolio's news").PrefValue1);
				});
			}
		}

		// The standard folder tree is built with the wizard's file groups, its sub-folders listed, and an item attached
		// to a folder's index is found there until it is deleted.
		[Fact]
		public void FolderTreeHoldsItemsUntilTheyAreDeleted()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = Open(server);
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
					// The file groups as the scan wizard stores them.
					MetaDataPref.GetMetaDataPref().SetPref("FILE INCLUDE GROUPS", new string[] { "Documents", "Office", "Pictures" });
					new MetaDataFolderCreate(db, manager).CreateMetaDataFolders();

					MetaDataFolder start = Named(db.GetRootFolders(), "Jalrolio");
					Assert.NotNull(start);
					ArrayList top = db.GetSubFolders(start.FolderId);
					List<string> types = Names(db.GetSubFolders(Named(top, "Types").FolderId));
					types.Sort();
					Assert.Equal(new string[] { "Document Files", "Image Files", "Microsoft Office Files" }, types);
					Assert.Contains("Keywords", Names(top));
					Assert.Contains("Workspace", Names(top));
					MetaDataFolder keywords = Named(top, "Keywords");
					Assert.Equal(26, db.GetSubFolders(keywords.FolderId).Count);

					MetaDataFolder workspace = Named(top, "Workspace");
					// a folder of the start folder is found by its name on a connection not yet open
					Assert.Equal(workspace.FolderId, new MetaDatabase(server, "MetaDataDB", "MSDE").GetRootMetaDataFolderByName("Workspace").FolderId);
					MetaDataItem item = manager.CreateItem("/tmp/plan.txt", "plan.txt", 12, DateTime.Now, "FILE", ".txt");
					manager.AttachItemToIndex(workspace.IndexId, item);
					Assert.Contains("plan.txt", ItemNames(db.GetIndexItems(workspace.IndexId)));

					db.DeleteItemFromDatabase(item.ItemId);
					Assert.DoesNotContain("plan.txt", ItemNames(db.GetIndexItems(workspace.IndexId)));
					db.Close();
				});
			}
		}

		// A scan of a folder files its files into the database, listed under the folders
		// made for the folder and its sub-folder.
		[Fact]
		public void ScannedFilesAreListedUnderTheirFolders()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					string dir = Path.Combine(Path.GetTempPath(), "scan-" + Guid.NewGuid().ToString("N"));
					Directory.CreateDirectory(Path.Combine(dir, "letters"));
					File.WriteAllText(Path.Combine(dir, "budget.txt"), "numbers");
					File.WriteAllText(Path.Combine(dir, "notes.txt"), "words");
					File.WriteAllText(Path.Combine(dir, "letters", "reply.txt"), "dear");
					File.WriteAllText(Path.Combine(dir, "skipped.xyz"), "not a known type");
					try
					{
						MetaDatabase db = Open(server);
						MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer());
						Hashtable extensions = new Hashtable();
						extensions[".TXT"] = "Text";
						MetaFileScanner scanner = new MetaFileScanner(manager, new string[] { dir }, extensions, null, true);
						Exception error = null;
						scanner.ThreadError += delegate(object sender, ThreadErrorArgs e) { error = e.ErrorException; };
						scanner.Scan();
						Assert.Null(error);
						Assert.Equal(3, scanner.ScannedFiles);

						MetaDataFolder folder = Named(db.GetRootFolders(), Path.GetFileName(dir));
						Assert.NotNull(folder);
						List<string> names = ItemNames(db.GetIndexItems(folder.IndexId));
						names.Sort();
						Assert.Equal(new string[] { "budget.txt", "notes.txt" }, names);
						MetaDataFolder letters = Named(db.GetSubFolders(folder.FolderId), "letters");
						Assert.Equal(new string[] { "reply.txt" }, ItemNames(db.GetIndexItems(letters.IndexId)));

						// a scanner given no extension table takes files of every type
						MetaFileScanner all = new MetaFileScanner(manager, dir);
						all.ThreadError += delegate(object sender, ThreadErrorArgs e) { error = e.ErrorException; };
						all.Scan();
						Assert.Null(error);
						Assert.Equal(4, all.ScannedFiles);
						db.Close();
					}
					finally
					{
						Directory.Delete(dir, true);
					}
				});
			}
		}

		// A merge rule is added, read back, applied to the indexes and cleared.
		[Fact]
		public void MergeRuleIsStoredAppliedAndCleared()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = Open(server);
					MetaDataRuleServer rules = MetaDataRuleServer.GetRuleServer();
					MetaDataManager manager = new MetaDataManager(db, rules, 0);
					MetaDataAttr target = manager.CreateAttr("Acme Inc", MetaDataAttr.AttrTypes.Company, AttrIndexRelevance.Normal);
					MetaDataAttr merged = manager.CreateAttr("ACME Corporation", MetaDataAttr.AttrTypes.Company, AttrIndexRelevance.Normal);
					Hashtable targetAttrs = new Hashtable();
					targetAttrs[target.AttrName] = target;
					Hashtable mergedAttrs = new Hashtable();
					mergedAttrs[merged.AttrName] = merged;
					MetaDataAttrIndex targetIndex = manager.CreateIndex(targetAttrs);
					MetaDataAttrIndex mergedIndex = manager.CreateIndex(mergedAttrs);
					MetaDataItem item = manager.CreateItem("/tmp/acme.txt", "acme.txt", 3, DateTime.Now, "FILE", ".txt");
					manager.AttachItemToIndex(mergedIndex, item);
					db.CheckIndexCodesAndCounts();

					MetaDataMergeRule rule = rules.AddMergeRule(target, merged);
					Assert.Equal("Acme Inc", rules.GetAttrByMergeAttr("ACME Corporation").AttrName);

					new MetaDataRuleEnforcer(db, rules).ApplyMergeRule(rule);
					Assert.Contains("acme.txt", ItemNames(db.GetIndexItems(targetIndex.AttrIndexId)));

					rules.ClearRules();
					Assert.Null(rules.GetAttrByMergeAttr("ACME Corporation"));
					db.Close();
				});
			}
		}

		// Maintenance: duplicate indexes are merged, the indexes dropped and made again,
		// and the tables cleared.
		[Fact]
		public void MaintenanceCleansIndexesAndClearsTables()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = Open(server);
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer());
					MetaDataAttr attr = manager.CreateAttr("Quarterly", MetaDataAttr.AttrTypes.Grouping, AttrIndexRelevance.Normal);
					Hashtable attrs = new Hashtable();
					attrs[attr.AttrName] = attr;
					MetaDataAttrIndex first = manager.CreateIndex(attrs);
					MetaDataAttrIndex second = manager.CreateIndex(attrs);
					manager.FlushAll();
					Assert.NotEqual(first.AttrIndexId, second.AttrIndexId);

					Assert.Equal(1, db.CleanUpDuplicateIndexes());
					Assert.Equal(0, db.CleanUpDuplicateIndexes());

					db.DropAllIndexes();
					db.CreateAllIndexes();
					MetaDataItem item = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0)
						.CreateItem("/tmp/q.txt", "q.txt", 1, DateTime.Now, "FILE", ".txt");
					Assert.Throws<System.Data.SqlClient.SqlException>(() => db.InsertObject(item));

					Assert.NotNull(db.GetAttrByName("Quarterly"));
					db.ClearTables();
					Assert.Null(db.GetAttrByName("Quarterly"));
					db.Close();
				});
			}
		}

		// An attribute made again, without buffering, with a type that ranks higher is
		// stored with that type.
		[Fact]
		public void AttributeMadeAgainTakesTheHigherType()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = Open(server);
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
					manager.CreateAttr("Apollo", MetaDataAttr.AttrTypes.Grouping, AttrIndexRelevance.Normal);
					string status = "";
					manager.CreateAttr("apollo", MetaDataAttr.AttrTypes.Project, AttrIndexRelevance.Normal, ref status);
					Assert.Equal("UPDATED", status);
					MetaDataAttr stored = db.GetAttrByName("Apollo");
					Assert.Equal(MetaDataAttr.AttrTypes.Project, stored.AttrType);
					Assert.Equal("Apollo", stored.AttrName);
					db.Close();
				});
			}
		}

		// Duplicate indexes are merged without losing the items filed under either of them.
		[Fact]
		public void CleanUpOfDuplicateIndexesKeepsTheirItems()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDatabase db = Open(server);
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer());
					MetaDataAttr attr = manager.CreateAttr("Quarterly", MetaDataAttr.AttrTypes.Grouping, AttrIndexRelevance.Normal);
					Hashtable attrs = new Hashtable();
					attrs[attr.AttrName] = attr;
					MetaDataAttrIndex first = manager.CreateIndex(attrs);
					MetaDataAttrIndex second = manager.CreateIndex(attrs);
					manager.AttachItemToIndex(first, manager.CreateItem("/tmp/a.txt", "a.txt", 1, DateTime.Now, "FILE", ".txt"));
					manager.AttachItemToIndex(second, manager.CreateItem("/tmp/b.txt", "b.txt", 1, DateTime.Now, "FILE", ".txt"));
					manager.FlushAll();
					// the indexes load with their attribute counts
					Assert.Equal(1, ((MetaDataAttrIndex)db.LoadHashtable("MetaDataAttrIndex")[first.AttrIndexId.ToUpper()]).AttrIndexAttrCount);

					Assert.Equal(1, db.CleanUpDuplicateIndexes());
					List<string> names = ItemNames(db.GetIndexItems(first.AttrIndexId));
					names.AddRange(ItemNames(db.GetIndexItems(second.AttrIndexId)));
					names.Sort();
					Assert.Equal(new string[] { "a.txt", "b.txt" }, names);
					db.Close();
				});
			}
		}

		// Under a culture that writes dates with dots, items of a type older than a date are
		// deleted and newer ones stay.
		[Fact]
		public void OldItemsOfATypeAreDeletedUnderADotDateCulture()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
					MetaDatabase db = Open(server);
					MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
					MetaDataAttr attr = manager.CreateAttr("Headlines", MetaDataAttr.AttrTypes.Grouping, AttrIndexRelevance.Normal);
					Hashtable attrs = new Hashtable();
					attrs[attr.AttrName] = attr;
					MetaDataAttrIndex index = manager.CreateIndex(attrs);
					manager.AttachItemToIndex(index, manager.CreateItem("/tmp/old.txt", "old.txt", 1, DateTime.Now.AddDays(-10), "News Update"));
					manager.AttachItemToIndex(index, manager.CreateItem("/tmp/new.txt", "new.txt", 1, DateTime.Now, "News Update"));
					Assert.Equal(2, db.GetAllIndexItems(index.AttrIndexId).Count);

					db.DeleteItemsWithTypeOlderThanDate("News Update", DateTime.Now.AddDays(-5));
					Assert.Equal(new string[] { "new.txt" }, ItemNames(db.GetAllIndexItems(index.AttrIndexId)));
					db.Close();
				});
			}
		}
	}
}
