/*
 * Keeps a list of subscribed news feeds in the "RSS NEWS SITES" preference list and scans them for
 * new items through RssScanner, either on a repeating timer or when a caller asks. The
 * constructors open a database and build the MetaDataManager that every scan and folder operation
 * shares, along with the preference object that holds each feed's name, link, ETag, last-modified
 * text and RDF flag. Start creates a System.Timers.Timer whose Elapsed handler runs CheckNewsSites
 * and then DeleteOldNews. After a feed is scanned, its preference entry is rewritten from its
 * RssFeedInfo. The static methods let callers subscribe and unsubscribe with a given preference
 * object and manager, without a watcher instance.
 */
using System;
using System.Collections;
using MetaDataServices;
using MetaDataExceptionManagement;



namespace RssScannerLibraries
{
	/// <summary>
	/// Summary description for RSSWatcher.
	/// </summary>
	public class RssWatcher
	{
		/// <summary>
		/// Preference store for the feed list and the news options; set by the constructors and
		/// cleared by Dispose.
		/// </summary>
		private MetaDataPref mdPref = null;
		/// <summary>
		/// Shared by every scanner and by the folder work in SubscribeToRssFeed; Dispose closes its
		/// database.
		/// </summary>
		private MetaDataManager dataMgr = null;
		/// <summary>
		/// Null until Start, and set back to null by Stop and Dispose, so Start only builds a timer
		/// when none exists.
		/// </summary>
		private System.Timers.Timer processTimer = null;
		/// <summary>
		/// Set while an Elapsed handler runs, so a tick that arrives during a long pass does
		/// nothing instead of starting a second pass.
		/// </summary>
		private bool timerLocked = false;
		/// <summary>
		/// Read only by Start, so a change takes effect after Stop and Start; zero or less keeps
		/// Start from making a timer. Example: 30 gives an interval of 30*60*1000 = 1,800,000 ms.
		/// </summary>
		private int intervalMins = 30;
		/// <summary>
		/// Guards CheckNewsSites against a second pass while one runs; cleared both on success and
		/// in its catch.
		/// </summary>
		private bool checkingNews = false;
		/// <summary>
		/// Stop sets it and Start clears it; a watcher that was never started checks its sites
		/// when asked, as the scan wizard's right after subscribing.
		/// </summary>
		private bool stopped = false;


		public int MinsBetweenChecks
		{
			get
			{
				return this.intervalMins;
			}
			set
			{
				this.intervalMins = value;
			}
		}
		
		/// <summary>
		/// Raised by HandleError for failures in Start, Stop and timer ticks; with no subscriber
		/// the error goes to ExceptionHandler instead.
		/// </summary>
		public event RssWatcherErrorEventHandler ErrorEvent;
		/// <summary>
		/// Raised once per site as a CheckNewsSites scan begins, relayed from the scanner's
		/// StartSiteScan.
		/// </summary>
		public event RssWatcherCheckSiteEventHandler CheckSiteEvent;
		/// <summary>
		/// Raised after a single-site check or a full pass ends without an exception.
		/// </summary>
		public event RssWatcherFinishedCheckEventHandler FinishedEvent;
		
		/// <summary>
		/// Uses a caller-supplied database and opens it if it is closed; the rule server and
		/// preferences come from their shared getters. Any failure is logged and rethrown, so no
		/// half-built watcher is returned.
		/// </summary>
		public RssWatcher(MetaDatabase database)
		{
			try
			{
				if (database == null)
					throw new ArgumentNullException("database");
				if (!database.IsDbOpen())
					database.Open();

				MetaDataRuleServer ruleServer = MetaDataRuleServer.GetRuleServer();
				this.mdPref = MetaDataPref.GetMetaDataPref();
				this.dataMgr = new MetaDataManager(database,ruleServer,0);
				this.dataMgr.QueryDatabaseForData = true;
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss watcher",errorEx);
				throw errorEx;
			}

		}

		public RssWatcher(string serverName, string databaseName) 
			: this(serverName,databaseName,string.Empty )
		{
		}

		/// <summary>
		/// Builds its own MetaDatabase from the server, name and type, then sets up the same state
		/// as the database constructor; null names are rejected before any connection is tried.
		/// </summary>
		public RssWatcher(string serverName, string databaseName, string dbtype)
		{
			try
			{
				if (databaseName == null)
					throw new ArgumentNullException("databaseName");
				if (serverName == null)
					throw new ArgumentNullException("serverName");
				MetaDatabase db = new MetaDatabase(serverName,databaseName,dbtype);
				if (!db.IsDbOpen())
					db.Open();
				MetaDataRuleServer ruleServer = MetaDataRuleServer.GetRuleServer();
				this.mdPref = MetaDataPref.GetMetaDataPref();
				this.dataMgr = new MetaDataManager(db,ruleServer,0);
				this.dataMgr.QueryDatabaseForData = true;
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss watcher",errorEx);
				throw errorEx;
			}

		}
		
		/// <summary>
		/// Closes the manager's database, disposes the timer and drops the references; errors are
		/// logged here and not rethrown.
		/// </summary>
		public void Dispose()
		{
			try
			{
				if (this.dataMgr != null)
				{
					this.dataMgr.Database.Close();
				}
				this.dataMgr = null;
				if (this.processTimer != null)
					this.processTimer.Dispose();
				this.processTimer = null;
				this.mdPref = null;
			}			
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error disposing of rsswatcher",errorEx);
			}



		}

		
		/// <summary>
		/// Does nothing while a timer exists or when the interval is not positive. The first check
		/// comes only after one full interval, because a System.Timers.Timer does not fire on
		/// Start. Clearing stopped lets the scan loop run again after an earlier Stop.
		/// </summary>
		public void Start()
		{
			try
			{
				if (this.processTimer == null && this.intervalMins > 0)
				{
					this.processTimer = new System.Timers.Timer();
					this.processTimer.Interval = this.intervalMins*60*1000;
					this.processTimer.Elapsed += new System.Timers.ElapsedEventHandler(this.processTimer_Elapsed);
					this.stopped = false;
					this.processTimer.Start();
				}
			}
			catch (Exception errorEx)
			{
				this.HandleError(errorEx);
			}
		}
		

		/// <summary>
		/// Sets stopped before stopping the timer, so a CheckNewsSites loop that is already running
		/// breaks before its next feed; a tick in progress is not waited for. Dropping the timer
		/// lets Start build a new one.
		/// </summary>
		public void Stop()
		{
			try
			{
				if (this.processTimer != null)
				{
					this.stopped = true;
					this.processTimer.Stop();
					this.processTimer = null;
				}
			}
			catch (Exception errorEx)
			{
				this.HandleError(errorEx);
			}
		}
		
		/// <summary>
		/// Adds the feed through the static overload with this watcher's preferences and manager;
		/// the feed is not scanned here.
		/// </summary>
		public void SubscribeToRssFeed(RssFeedInfo feedInfo)
		{
			try
			{
				RssWatcher.SubscribeToRssFeed(feedInfo, this.mdPref, this.dataMgr);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error subscribing to rss feed",errorEx);
				throw errorEx;
			}


		}

		/// <summary>
		/// Looks the site up in the preference list by key, and entries are stored under the
		/// lowercased feed name. When no entry has a link, the call returns without scanning or
		/// raising FinishedEvent.
		/// </summary>
		public void CheckNewsSite(string newsSite)
		{

			try
			{
				RssFeedInfo feedInfo = this.GetRssInfoFromPrefsByName(newsSite);
				if (feedInfo != null)
					this.CheckNewsSite(feedInfo,false);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error checking news site with news site name",errorEx);
				throw errorEx;
			}

		}

		/// <summary>
		/// Scans one feed at once, whatever the state of the timer or stopped. With subscribeToSite
		/// true the entry is written through SetPrefListValue, otherwise through
		/// UpdatePrefListValue. No CheckSiteEvent is raised here, because no handler is attached to
		/// this scanner.
		/// </summary>
		public void CheckNewsSite(RssFeedInfo rssFeedInfo, bool subscribeToSite)
		{

			try
			{
				// Defaults to true when the preference is absent; the value is passed to each
				// scanner.
				bool addToCal = this.mdPref.GetPrefBool(@"ADD NEWS TO CALENDAR",true);
				RssScanner scanner = new RssScanner(this.dataMgr,new RssFeedInfo[]{rssFeedInfo},addToCal);
				scanner.ScanFeeds();
				if (subscribeToSite == true)
					this.SetPrefsWithRssInfo(rssFeedInfo);
				else
					this.UpdatePrefWithRssInfo(rssFeedInfo);

				if (this.FinishedEvent != null)
					this.FinishedEvent(this,EventArgs.Empty);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error checking news site",errorEx);
				throw errorEx;
			}

		}

			
		/// <summary>
		/// Scans the stored feeds one after another and rewrites each feed's entry right after its
		/// scan, so feeds already done keep their new values if a later one fails. A call made
		/// while a pass runs returns at once, without FinishedEvent. An exception resets the flag
		/// and is rethrown, which skips FinishedEvent and the remaining feeds.
		/// </summary>
		public void CheckNewsSites()
		{
			try
			{
				if (this.checkingNews == false)
				{
					this.checkingNews = true;
					bool addToCal = this.mdPref.GetPrefBool(@"ADD NEWS TO CALENDAR",true);
					
					RssFeedInfo[] feedInfo = this.GetRssInfoFromPrefs();
					// Null means no feeds are stored; the pass still raises FinishedEvent.
					if (feedInfo != null)
					{
						foreach(RssFeedInfo feedInfoItem in feedInfo)
						{
							// Checked before each feed, so Stop ends the loop between feeds; a
							// pass cut short this way still raises FinishedEvent.
							if (this.stopped)
								break;
							RssScanner scanner = new RssScanner(this.dataMgr,feedInfoItem,addToCal);
							scanner.StartSiteScan +=new RssScannerScanSiteEventHandler(scanner_StartSiteScan);
							scanner.ScanFeeds();
							this.UpdatePrefWithRssInfo(feedInfoItem);
							scanner = null;

						}
					}
					feedInfo = null;
					if (this.FinishedEvent != null)
						this.FinishedEvent(this,EventArgs.Empty);
					this.checkingNews = false;
				}
			}
			catch (Exception errorEx)
			{
				this.checkingNews = false;
				ExceptionHandler.HandleMethodException("Error checking new sites",errorEx);
				throw errorEx;
			}




		}

		/// <summary>
		/// Turns one stored entry into an RssFeedInfo. An unreadable date becomes the current time
		/// and an unreadable RDF flag becomes false, so a damaged entry still loads; for example, a
		/// PrefValue4 that DateTime.Parse rejects yields DateTime.Now.
		/// </summary>
		private RssFeedInfo GetRssInfoFromPrefsByName(string newsSite)
		{
			try
			{
				MetaDataPrefListValue prefVal = this.mdPref.GetPrefListValue(@"RSS NEWS SITES",newsSite);
				// An entry without a link is treated as absent, and callers get null.
				if (prefVal.PrefValue2 == null)
					return null;
				string name = prefVal.PrefValue1;
				string rssLink = prefVal.PrefValue2; 
				string etag = prefVal.PrefValue3;
				
				DateTime lastModDate = DateTime.Now;
				try
				{
					lastModDate = DateTime.Parse(prefVal.PrefValue4);
				}
				catch
				{
					lastModDate = DateTime.Now;
				}
				bool isRDF = false;
				try
				{
					isRDF = bool.Parse(prefVal.PrefValue5);
				}
				catch
				{
					isRDF = false;
				}
				RssFeedInfo feedInfo = new RssFeedInfo(name, rssLink,etag,lastModDate.ToString(),isRDF);
				return feedInfo;
			}			
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error getting news site by name",errorEx);
				throw errorEx;
			}

		}
		
		private RssFeedInfo[] GetRssInfoFromPrefs()
		{
			return RssWatcher.GetRssInfoFromPrefs(this.mdPref);
		}		

		/// <summary>
		/// Writes one feed's entry back through UpdatePrefListValue under its lowercased name, and
		/// a feed without a name is skipped. The five values use the layout that the readers parse:
		/// name, link, ETag, last-modified text and RDF flag.
		/// </summary>
		private void UpdatePrefWithRssInfo(RssFeedInfo feedInfo)
		{
			try
			{
				if (feedInfo.Name == null)
					return;
				
				MetaDataPrefListValue prefCheck;

				prefCheck = new MetaDataPrefListValue();
				prefCheck.PrefKey = feedInfo.Name.ToLower();
				prefCheck.PrefValue1 = feedInfo.Name;
				prefCheck.PrefValue2 = feedInfo.RssLink;
				prefCheck.PrefValue3 = feedInfo.ETag;
				prefCheck.PrefValue4 = feedInfo.LastModified.ToString();
				prefCheck.PrefValue5 = feedInfo.RDF.ToString();
				this.mdPref.UpdatePrefListValue(@"RSS NEWS SITES",prefCheck);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error setting prefs with rss info",errorEx);
				throw errorEx;
			}
			
		}		
			
		/// <summary>
		/// Same entry layout as UpdatePrefWithRssInfo, but stored through SetPrefListValue; used
		/// when a single-site check also subscribes.
		/// </summary>
		private void SetPrefsWithRssInfo(RssFeedInfo feedInfo)
		{
			try
			{
				if (feedInfo.Name == null)
					return;
				
				MetaDataPrefListValue prefCheck;

				prefCheck = new MetaDataPrefListValue();
				prefCheck.PrefKey = feedInfo.Name.ToLower();
				prefCheck.PrefValue1 = feedInfo.Name;
				prefCheck.PrefValue2 = feedInfo.RssLink;
				prefCheck.PrefValue3 = feedInfo.ETag;
				prefCheck.PrefValue4 = feedInfo.LastModified.ToString();
				prefCheck.PrefValue5 = feedInfo.RDF.ToString();
				this.mdPref.SetPrefListValue(@"RSS NEWS SITES",prefCheck);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error setting prefs with rss info",errorEx);
				throw errorEx;
			}
			
		}		
		
		private void SetPrefsWithRssInfo(RssFeedInfo[] feedInfoArray)
		{
			RssWatcher.SetPrefsWithRssInfo(feedInfoArray,this.mdPref);
		}		
		

		/// <summary>
		/// Sends an error to ErrorEvent subscribers, or to ExceptionHandler when there are none. A
		/// failure inside a handler is logged here, so it does not escape from Start, Stop or the
		/// timer handler.
		/// </summary>
		private void HandleError(Exception err)
		{
			try
			{
				if (this.ErrorEvent != null)
				{
					RssWatcherErrorEventArgs errorArgs = new RssWatcherErrorEventArgs(err,err.Message);
					this.ErrorEvent(this,errorArgs);
				}
				else
					ExceptionHandler.HandleMethodException(err.Message,err);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error handling event for rss watcher",errorEx);
			}


		}


		/// <summary>
		/// Runs after each timer pass. When DELETE OLD NEWS ITEMS is on, it removes "News Update"
		/// items older than the configured number of days, and a stored 0 means 30. Example: 7
		/// gives a cutoff of DateTime.Now.AddDays(-7).
		/// </summary>
		private void DeleteOldNews()
		{
			try
			{
				bool deleteOldTasks = this.mdPref.GetPrefBool(@"DELETE OLD NEWS ITEMS",false);
				if (deleteOldTasks == true)
				{
					int days = this.mdPref.GetPrefInt(@"NUMBER OF DAYS BEFORE DELETE NEWS");
					if (days == 0)
						days = 30;
					DateTime compDate = DateTime.Now.AddDays(days*-1);
					this.dataMgr.Database.DeleteItemsWithTypeOlderThanDate("News Update",compDate);
				}
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error deleting old news from Jalrolio",errorEx);
				throw errorEx;
			}



		}
		
		#region Static Methods
		
		/// <summary>
		/// Appends the feed to the stored list and then rewrites the whole list, so the new entry
		/// goes last. If its lowercased name already exists, the earlier entry is kept, because
		/// SetPrefsWithRssInfo adds only the first feed for each key. With no stored feeds, the
		/// list holds only the new one.
		/// </summary>
		public static void SubscribeToRssFeed(RssFeedInfo feedInfo, MetaDataPref mdPref, MetaDataManager dataMgr)
		{

			try
			{
				RssFeedInfo[] currFeedInfo = RssWatcher.GetRssInfoFromPrefs(mdPref);
				RssFeedInfo[] setFeedInfo = null;
				if (feedInfo == null || currFeedInfo == null)
				{
					setFeedInfo = new RssFeedInfo[]{feedInfo};
				}
				else
				{
					setFeedInfo = new RssFeedInfo[currFeedInfo.GetLength(0)+1];
					currFeedInfo.CopyTo(setFeedInfo,0);
					setFeedInfo[currFeedInfo.GetLength(0)] = feedInfo;
				}
				
				// Folders are made only when the root "Jalrolio" folder exists; the preferences
				// are updated either way.
				MetaDataFolder jalrolioRootFolder = dataMgr.Database.GetFolderByPath("ROOT","Jalrolio");
				if (jalrolioRootFolder != null)
				{
					string feedName = feedInfo.Name;
					MetaDataFolder newsSitesFolder = dataMgr.Database.GetSubFolderByName(jalrolioRootFolder.FolderId,"News Sites");
					if (newsSitesFolder == null)
					{
						string folderPath = Enum.GetName(typeof(MetaDataAttr.AttrTypes),MetaDataAttr.AttrTypes.News);
						folderPath = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.News);
						newsSitesFolder = dataMgr.CreateFolder(folderPath,MetaDataFolderType.ENUMERATED_LIST,"ROOT");
						dataMgr.AttachSubFolderToFolder(jalrolioRootFolder.FolderId, newsSitesFolder.FolderId);
					}
					MetaDataAttr newsAttr = dataMgr.CreateAttr(feedName,MetaDataAttr.AttrTypes.News,AttrIndexRelevance.AlwaysUse);
					// An existing attribute with a lower type is raised to News, so its
					// items land in the news folder.
					if (newsAttr.AttrType < MetaDataAttr.AttrTypes.News)
					{
						newsAttr.AttrType = MetaDataAttr.AttrTypes.News;
						dataMgr.Database.UpdateObject(newsAttr);
					}
					// The feed's folder is built on this index's id with the MD_ATTR_INDEX folder
					// type.
					MetaDataAttrIndex newsIndex = dataMgr.Database.GetIndexFromAttrs(newsAttr.AttrId, true);
					// Looked up by feed name first, so subscribing again does not add a second
					// folder.
					MetaDataFolder sFolder = dataMgr.Database.GetSubFolderByName(newsSitesFolder.FolderId,feedName);
					if (sFolder == null)
					{
						sFolder = dataMgr.CreateFolder(feedName,MetaDataFolderType.MD_ATTR_INDEX,newsIndex.AttrIndexId);
						dataMgr.AttachSubFolderToFolder(newsSitesFolder,sFolder);
					}
				}
				RssWatcher.SetPrefsWithRssInfo(setFeedInfo,mdPref);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error subscribing to rss feed",errorEx);
				throw errorEx;
			}


		}

		/// <summary>
		/// Rebuilds the stored list without the entries whose names match case-insensitively;
		/// entries with a null name are kept, and a null feedName keeps every entry. When nothing
		/// is left, the preference is cleared with a null table. Folders made by SubscribeToRssFeed
		/// stay in place.
		/// </summary>
		public static void UnSubscribeToRssFeed(string feedName, MetaDataPref mdPref)
		{
			try
			{
				RssFeedInfo[] currFeedInfo = RssWatcher.GetRssInfoFromPrefs(mdPref);
				ArrayList newFeedList = new ArrayList();
				if (currFeedInfo != null)
				{
					foreach(RssFeedInfo feedInfo in currFeedInfo)
					{
						if (feedInfo.Name == null || feedName == null || feedInfo.Name.ToLower().Equals(feedName.ToLower()) == false)
						{
							newFeedList.Add(feedInfo);
						}
					}
				}
				RssFeedInfo[] setFeedInfo = null;
				if (newFeedList.Count > 0)
				{
					setFeedInfo = new RssFeedInfo[newFeedList.Count];
					newFeedList.CopyTo(setFeedInfo);
				}
				RssWatcher.SetPrefsWithRssInfo(setFeedInfo,mdPref);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error subscribing to rss feed",errorEx);
				throw errorEx;
			}


		}


		
		/// <summary>
		/// Converts each MetaDataPrefListValue in the table with the same fallbacks as
		/// GetRssInfoFromPrefsByName and skips other value types with a debug line. It returns null
		/// rather than an empty array when there is nothing usable, so callers test for null. The
		/// order follows the Hashtable, not the order of subscription.
		/// </summary>
		private static RssFeedInfo[] GetRssInfoFromPrefs(MetaDataPref mdPref)
		{
			try
			{
				Hashtable hashTable = mdPref.GetPrefHashtable(@"RSS NEWS SITES");
				if (hashTable == null || hashTable.Count == 0)
					return null;
				ArrayList feedInfoArray = new ArrayList();
				foreach(object obj in hashTable.Values)
				{
					if (obj.GetType().Equals(typeof(MetaDataPrefListValue)))
					{
						MetaDataPrefListValue prefVal = (MetaDataPrefListValue)obj;
						string name = prefVal.PrefValue1;
						string rssLink = prefVal.PrefValue2; 
						string etag = prefVal.PrefValue3;
						
						DateTime lastModDate = DateTime.Now;
						try
						{
							lastModDate = DateTime.Parse(prefVal.PrefValue4);
						}
						catch
						{
							lastModDate = DateTime.Now;
						}
						bool isRDF = false;
						try
						{
							isRDF = bool.Parse(prefVal.PrefValue5);
						}
						catch
						{
							isRDF = false;
						}
						RssFeedInfo feedInfo = new RssFeedInfo(name, rssLink,etag,lastModDate.ToString(),isRDF);
						feedInfoArray.Add(feedInfo);
					}	
					else
					{
						System.Diagnostics.Debug.WriteLine("Not pref value");
					}			
				}
				if (feedInfoArray != null && feedInfoArray.Count > 0)
					return (RssFeedInfo[])feedInfoArray.ToArray(typeof(RssFeedInfo) );
				else
					return null;
			}			
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error getting rss info from prefs",errorEx);
				throw errorEx;
			}
		}
		
		/// <summary>
		/// Replaces the whole preference with a new table keyed by lowercased feed name, and a null
		/// or empty array stores null instead. When two feeds share a key, the first in the array
		/// wins; for example, "News" followed by "news" leaves only the "News" entry.
		/// </summary>
		private static void SetPrefsWithRssInfo(RssFeedInfo[] feedInfoArray, MetaDataPref mdPref)
		{
			try
			{
				if (feedInfoArray == null || feedInfoArray.GetLength(0) == 0)
				{
					mdPref.SetPref(@"RSS NEWS SITES",(Hashtable)null);
					return;
				}
				Hashtable hashTable = new Hashtable();
				foreach(RssFeedInfo feedInfo in feedInfoArray)
				{
					MetaDataPrefListValue prefCheck = new MetaDataPrefListValue();
					prefCheck.PrefValue1 = feedInfo.Name;
					prefCheck.PrefValue2 = feedInfo.RssLink;
					prefCheck.PrefValue3 = feedInfo.ETag;
					prefCheck.PrefValue4 = feedInfo.LastModified.ToString();
					prefCheck.PrefValue5 = feedInfo.RDF.ToString();
					if (hashTable.Contains(feedInfo.Name.ToLower()) == false)
						hashTable.Add(feedInfo.Name.ToLower(),prefCheck);
				}
				mdPref.SetPref(@"RSS NEWS SITES",hashTable);
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error setting prefs with rss info",errorEx);
				throw errorEx;
			}
			
		}		
		
		#endregion

		
		/// <summary>
		/// Each tick runs a full check and then the old-news cleanup on a thread-pool thread.
		/// timerLocked makes overlapping ticks return at once and is cleared on failure as well, so
		/// later ticks can still run. Errors go to HandleError and do not leave the handler.
		/// </summary>
		private void processTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			try
			{
				if (this.timerLocked == false)
				{
					this.timerLocked = true;
					this.CheckNewsSites();
					this.DeleteOldNews();
					this.timerLocked = false;
				}
			}
			catch(Exception errorEx)
			{
				this.timerLocked = false;
				this.HandleError(errorEx);
			}
		}
		
		/// <summary>
		/// Relays the scanner's site name to CheckSiteEvent; a listener's exception is logged and
		/// swallowed here instead of reaching the scanner.
		/// </summary>
		private void scanner_StartSiteScan(object sender, RssScannerScanSiteEventArgs e)
		{
			try
			{
				if (this.CheckSiteEvent != null)
				{
					RssWatcherCheckSiteArgs args = new RssWatcherCheckSiteArgs(e.NewsSite);
					this.CheckSiteEvent(this,args);
				}
			}
			catch (Exception errorEx)
			{
				ExceptionHandler.HandleMethodException("Error processing rss scanner start site scan event",errorEx);
			}

		}
		

	}

	/// <summary>
	/// Summary description for RSSWatcherErrorEventArgs.
	/// </summary>
	public class RssWatcherErrorEventArgs : EventArgs
	{
		private string message;
		private Exception errorException;
		

		public Exception ErrorException
		{
			get
			{
				return this.errorException;
			}
			set
			{
				this.errorException = value;
			}
		}

		public string Message
		{
			get
			{
				return message;
			}
			set
			{
				message = value;
			}
		}

		/// <summary>
		/// HandleError passes the exception's own Message as errorMessage.
		/// </summary>
		public RssWatcherErrorEventArgs(Exception error, string errorMessage)
		{
			try
			{
				this.errorException = error;
				this.message = errorMessage;
			}
			catch (Exception errorEx)
			{
				this.message = errorEx.Message;
			}
		}
	}

	/// <summary>
	/// Summary description for RSSWatcherCheckSiteArgs.
	/// </summary>
	public class RssWatcherCheckSiteArgs : EventArgs
	{
		private string siteName;

		public string NewsSite
		{
			get
			{
				return this.siteName;
			}
			set
			{
				this.siteName = value;
			}
		}

		/// <summary>
		/// NewsSite carries the site name from the scanner's StartSiteScan arguments.
		/// </summary>
		public RssWatcherCheckSiteArgs(string  newsSiteName)
		{
			try
			{
				this.siteName = newsSiteName;
			}
			catch (Exception exception)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss watcher check site args",exception);
				throw exception;
			}
		}
	}
}
