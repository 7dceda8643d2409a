using System;
using System.Collections;
using System.IO;
using MetaDataExceptionManagement;
using MetaDataServices;
using RssScannerLibraries;
using Xunit;

namespace RssScannerLibraries.Tests
{
	// Inside the namespace, so that it wins over the stand-in program's namespace of that name.
	using MetaDataServices.Tests;

	/// <summary>
	/// The news jobs: feeds written to files and read through file URLs, filed through the SQL
	/// Server stand-in into the standard folder tree.
	/// </summary>
	public class NewsJobTests
	{
		private const string Rss = "<?xml version=\"1.0\"?><rss version=\"2.0\"><channel><title>Loopback News</title>"
			+ "<link>http://news.invalid/</link><lastBuildDate>Wed, 11 Jun 2003 12:00:00 GMT</lastBuildDate>"
			+ "<item><title>First</title><link>http://news.invalid/1</link><description>&lt;p&gt;One &amp;amp; only&lt;/p&gt;</description><pubDate>Tue, 10 Jun 2003 04:00:00 GMT</pubDate></item>"
			+ "<item><title>Second</title><link>http://news.invalid/2</link><pubDate>Tue, 10 Jun 2003 04:00:00 EST</pubDate></item>"
			+ "<item><title>Third</title><guid>http://news.invalid/3</guid><pubDate>Wed, 11 Jun 2003 10:00:00 GMT</pubDate></item>"
			+ "</channel></rss>";

		private const string Rdf = "<?xml version=\"1.0\"?><rdf:RDF xmlns:rdf=\"http://www.w3.org/1999/02/22-rdf-syntax-ns#\""
			+ " xmlns=\"http://purl.org/rss/1.0/\" xmlns:dc=\"http://purl.org/dc/elements/1.1/\">"
			+ "<channel rdf:about=\"http://rdf.invalid/\"><title>RDF News</title><link>http://rdf.invalid/</link></channel>"
			+ "<item rdf:about=\"http://rdf.invalid/1\"><title>Alpha</title><link>http://rdf.invalid/1</link><dc:date>2003-06-10T04:00:00Z</dc:date></item>"
			+ "<item rdf:about=\"http://rdf.invalid/2\"><title>Beta</title><link>http://rdf.invalid/2</link><dc:date>2003-06-12T04:00:00Z</dc:date></item>"
			+ "</rdf:RDF>";

		private static ArrayList events = new ArrayList();

		private static string WriteFeed(string text)
		{
			string path = Path.Combine(Path.GetTempPath(), "feed-" + Guid.NewGuid().ToString("N") + ".xml");
			File.WriteAllText(path, text);
			return new Uri(path).AbsoluteUri;
		}

		/// <summary>The database with the program's standard folder tree, and its manager.</summary>
		private static MetaDataManager OpenTree(string server)
		{
			MetaDatabase db = new MetaDatabase(server, "MetaDataDB", "MSDE");
			db.Open();
			MetaDataManager manager = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
			new MetaDataFolderCreate(db, manager).CreateMetaDataFolders();
			return manager;
		}

		/// <summary>The items listed under a feed's folder in the main window's News Sites folder.</summary>
		private static ArrayList SiteItems(MetaDatabase db, string site)
		{
			MetaDataFolder newsSites = db.GetSubFolderByName(db.GetFolderByPath("ROOT", "Jalrolio").FolderId, "News Sites");
			MetaDataFolder siteFolder = db.GetSubFolderByName(newsSites.FolderId, site);
			ArrayList names = new ArrayList();
			foreach (MetaDataItem item in db.GetAllIndexItems(siteFolder.IndexId))
			{
				names.Add(item.ItemName);
			}
			names.Sort();
			return names;
		}

		// A subscribed feed of three items, one dated with a zone abbreviation, is filed
		// under its folder and the date index once, however often it is scanned.
		[Fact]
		public void SubscribedFeedIsFiledOnce()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataManager manager = OpenTree(server);
					MetaDatabase db = manager.Database;
					RssFeedInfo info = new RssFeedInfo("Loopback News", WriteFeed(Rss), null, null, false);
					RssWatcher.SubscribeToRssFeed(info, MetaDataPref.GetMetaDataPref(), manager);
					new RssScanner(manager, info, true).ScanFeeds();
					new RssScanner(manager, info, true).ScanFeeds();

					Assert.Equal(new string[] { "First", "Second", "Third" }, SiteItems(db, "Loopback News").ToArray());
					MetaDataItem first = db.GetObjectFromApplicationId("http://news.invalid/1");
					Assert.Equal("One & only", first.ItemDescription);
					Assert.Equal("News Update", first.ItemType);
					MetaDataAttrIndex dateIndex = db.GetIndexFromAttrs(new MetaDataAttr[] { db.GetAttrByName("Loopback News"),
						db.GetAttrByName("2003"), db.GetAttrByName("June"), db.GetAttrByName("10") }, false);
					ArrayList dated = new ArrayList();
					foreach (MetaDataItem item in db.GetIndexItems(dateIndex.AttrIndexId))
					{
						dated.Add(item.ItemName);
					}
					dated.Sort();
					Assert.Equal(new string[] { "First", "Second" }, dated.ToArray());

					// 04:00 EST is 09:00 GMT (08:00 while the zone keeps daylight time).
					TimeSpan zoneCorrection = db.GetObjectFromApplicationId("http://news.invalid/2").ItemDate - first.ItemDate;
					Assert.InRange(zoneCorrection.TotalHours, 4, 5);
					db.Close();
				});
			}
		}

		// An item with no title and a date in no known form is filed under the feed's build time, and
		// the items after it are filed too.
		[Fact]
		public void UntitledItemWithAnUnknownDateIsFiled()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataManager manager = OpenTree(server);
					string feed = Rss.Replace("<item><title>First", "<item><link>http://news.invalid/0</link><pubDate>yesterday at noon</pubDate></item><item><title>First");
					RssFeedInfo info = new RssFeedInfo("Loopback News", WriteFeed(feed), null, null, false);
					RssWatcher.SubscribeToRssFeed(info, MetaDataPref.GetMetaDataPref(), manager);
					new RssScanner(manager, info, false).ScanFeeds();

					Assert.Equal(4, SiteItems(manager.Database, "Loopback News").Count);
					Assert.Equal(new DateTime(2003, 6, 11), manager.Database.GetObjectFromApplicationId("http://news.invalid/0").ItemDate.Date);
				});
			}
		}

		// The watcher reads the subscribed sites from the preferences and files their new
		// items, telling of each site and of the end.
		[Fact]
		public void WatcherChecksTheSubscribedSites()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataManager manager = OpenTree(server);
					RssWatcher.SubscribeToRssFeed(new RssFeedInfo("Loopback News", WriteFeed(Rss), null, null, false), MetaDataPref.GetMetaDataPref(), manager);

					RssWatcher watcher = new RssWatcher(manager.Database);
					watcher.CheckSiteEvent += delegate(object sender, RssWatcherCheckSiteArgs e) { events.Add(e.NewsSite); };
					watcher.FinishedEvent += delegate(object sender, EventArgs e) { events.Add("finished"); };
					watcher.Start();
					watcher.CheckNewsSites();
					watcher.Stop();

					Assert.Equal(new string[] { "Loopback News", "finished" }, events.ToArray());
					Assert.Equal(3, SiteItems(manager.Database, "Loopback News").Count);
				});
			}
		}

		// An RDF feed fails the RSS read and is read again as RDF, and so marked.
		[Fact]
		public void RdfFeedIsReadThroughTheRetry()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataManager manager = OpenTree(server);
					string url = WriteFeed(Rdf);
					Assert.Equal("Unable to find root <rss> node", RssReader.GetFeed(url).ErrorMessage);

					RssFeedInfo info = new RssFeedInfo("RDF News", url, null, null, false);
					RssWatcher.SubscribeToRssFeed(info, MetaDataPref.GetMetaDataPref(), manager);
					new RssScanner(manager, info, false).ScanFeeds();

					Assert.True(info.RDF);
					Assert.Equal(new string[] { "Alpha", "Beta" }, SiteItems(manager.Database, "RDF News").ToArray());
				});
			}
		}

		// Plain dates; a date in no known form is refused.
		[Fact]
		public void PlainDatesParseAndUnknownFormsAreRefused()
		{
			Assert.Equal(new DateTime(2003, 6, 10, 4, 0, 0), RssScanner.ParseRssDate("2003-06-10 04:00:00"));
			Assert.Throws<ApplicationException>(() => RssScanner.ParseRssDate("yesterday at noon"));
		}

		// A page that is XML but no feed fails the RSS read and the RDF retry alike.
		[Fact]
		public void PageThatIsNoFeedFailsBothReads()
		{
			string page = WriteFeed("<?xml version=\"1.0\"?><html xmlns=\"http://www.w3.org/1999/xhtml\"><head><title>Home</title></head><body/></html>");
			Assert.Equal("Unable to find root <rss> node", RssReader.GetFeed(page).ErrorMessage);
			Assert.Equal("Unable to find root <rdf:RDF> node", RssReader.GetFeed(page, true).ErrorMessage);
		}

		// A feed that isn't XML, or isn't there, files nothing; the missing one is logged.
		[Fact]
		public void UnreadableFeedsFileNothing()
		{
			using (SqlServerStandIn sql = new SqlServerStandIn())
			{
				sql.Run(server =>
				{
					MetaDataManager manager = OpenTree(server);
					string notXml = WriteFeed("<html><body>Not a feed");
					string missing = new Uri(Path.Combine(Path.GetTempPath(), "missing-" + Guid.NewGuid().ToString("N") + ".xml")).AbsoluteUri;
					Assert.StartsWith("Xml error:", RssReader.GetFeed(notXml).ErrorMessage);
					Assert.NotEmpty(RssReader.GetFeed(missing).ErrorMessage);

					string[] urls = new string[] { notXml, missing };
					string[] names = new string[] { "Not A Feed", "Missing Feed" };
					for (int i = 0; i < urls.Length; i++)
					{
						RssFeedInfo info = new RssFeedInfo(names[i], urls[i], null, null, false);
						RssWatcher.SubscribeToRssFeed(info, MetaDataPref.GetMetaDataPref(), manager);
						new RssScanner(manager, info, true).ScanFeeds();
						Assert.Empty(SiteItems(manager.Database, info.Name));
					}
					Assert.Contains("Rss Error: ", File.ReadAllText(ExceptionHandler.LogFile));
				});
			}
		}
	}
}
