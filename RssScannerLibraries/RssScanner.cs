using MetaDataServices;
using MetaDataExceptionManagement;
using Win32Library;
using System;
using System.Collections;
using System.Xml;

namespace RssScannerLibraries
{
	/// <summary>
	/// Class that retrieves and parses rss feed xml
	/// </summary>
	public class RssScanner
	{
		/// <summary>
		/// Holds one or more feeds. The single-feed constructor wraps its argument in a one-element
		/// array, so ScanFeeds can always loop.
		/// </summary>
		private RssFeedInfo [] rssFeeds;
		/// <summary>
		/// Set by rssReader_Error while a feed is retrieved, and reset before each feed. A feed
		/// that raised any reader error files no items, even if a feed object came back.
		/// </summary>
		private bool errorLoading = false;
		private bool addToCalendar = true;
		private MetaDataServices.MetaDataManager dataMgr;
		/// <summary>
		/// Looked up lazily on the first ScanFeeds and reused after that. If the lookup finds
		/// nothing, the scan returns without doing any work.
		/// </summary>
		private MetaDataServices.MetaDataFolder jalrolioFolder = null;
		private MetaDataServices.MetaDataFolder newsFolder = null;
		private System.Collections.Hashtable timeZoneHash = null;

		public bool AddNewItemsToCalendar
		{
			get { return addToCalendar; }
			set { addToCalendar = value; }
		}

		public RssScanner(MetaDataManager dataManager, RssFeedInfo rssFeedDetail, bool addItemsToCalendar)
		{
			try
			{
				if (rssFeedDetail == null)
				{
					throw new ArgumentNullException("rssFeedDetail");
				}
				if (dataManager == null)
				{
					throw new ArgumentNullException("dataManager");
				}

				this.rssFeeds = new RssFeedInfo[1];
                this.rssFeeds[0] = rssFeedDetail;
				this.addToCalendar = addItemsToCalendar;
				
				this.dataMgr = dataManager;
				// Both constructors set these two manager options before anything is filed, so a
				// manager passed in is changed for every other user of it too.
				dataMgr.InsertBatchSize = 0;
				dataMgr.QueryDatabaseForData = true;

				// Built once per scanner from the system time zones. It can be null, and
				// ParseRssDate then skips its zone correction.
				this.timeZoneHash = this.GetTimeZoneHash();
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss scanner class", ex);
				throw ex;
			}
		}

		public RssScanner(MetaDataManager dataManager, RssFeedInfo [] rssFeedDetails, bool addItemsToCalendar)
		{
			try
			{
				if (rssFeedDetails == null)
				{
					throw new ArgumentNullException("rssFeedDetails");
				}
				if (dataManager == null)
				{
					throw new ArgumentNullException("dataManager");
				}
				this.rssFeeds = rssFeedDetails;
				this.addToCalendar = addItemsToCalendar;

				this.dataMgr = dataManager;
				dataMgr.InsertBatchSize = 0;
				dataMgr.QueryDatabaseForData = true;

				this.timeZoneHash = this.GetTimeZoneHash();
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating new rss scanner class", ex);
				throw ex;
			}
		}


		public event RssScannerScanSiteEventHandler StartSiteScan;


		public void ScanFeeds()
		{
			try
			{
				// Without the root folder, the method returns quietly: no listener is told of any
				// scan and no feed is fetched.
				if (this.jalrolioFolder == null)
				{
					this.jalrolioFolder = dataMgr.Database.GetFolderByPath("ROOT", "Jalrolio");
					if (this.jalrolioFolder == null)
					{
						return;
					}
				}

				//check to see of the news sites folder exist
				//if it doesn't, create it
				if (this.newsFolder == null)
				{
					this.newsFolder = dataMgr.Database.GetSubFolderByName(this.jalrolioFolder.FolderId, "News Sites");
					if (this.newsFolder == null)
					{
						string folderOwner = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.News);
						// The new folder is created under ROOT and then attached beneath the root
						// folder. Nothing in this call passes the name "News Sites".
						this.newsFolder = dataMgr.CreateFolder(folderOwner, MetaDataServices.MetaDataFolderType.ManualOrganize, "ROOT");
						dataMgr.AttachSubFolderToFolder(this.jalrolioFolder.FolderId, this.newsFolder.FolderId);
					}
				}

				foreach(RssFeedInfo rssInfo in this.rssFeeds)
				{
					this.errorLoading = false;
					RssReader rssReader = new RssReader();
					rssReader.Error += new RssReaderErrorEventHandler(this.rssReader_Error);
					rssReader.RdfMode = rssInfo.RDF;

					if (this.StartSiteScan != null)
					{
						RssScannerScanSiteEventArgs e = new RssScannerScanSiteEventArgs(rssInfo.Name);
						this.StartSiteScan(this, e);
					}

					RssFeed retrievedFeed = rssReader.Retrieve(rssInfo);
					// A missing feed, or the reader's error for a missing root rss node, triggers
					// one retry in legacy mode. If that retry works, the feed is marked RDF, which
					// changes the reader mode on later scans with the same feed info.
					if (retrievedFeed == null || (retrievedFeed.ErrorMessage != null && retrievedFeed.ErrorMessage.Equals("Unable to find root <rss> node")))
					{
						//try rss legacy
						retrievedFeed = RssReader.GetFeed(rssInfo.RssLink, true);
						if (retrievedFeed != null)
						{
							rssInfo.RDF = true;
						}
					}

					if (retrievedFeed != null)
					{
						//if we are here, then we have a feed,
						//so, create a folder for the feed
						DateTime feedLastUpdateTime = DateTime.Now;
						try
						{
							// If the build date cannot be parsed, the current time is used. Items
							// whose own date fails to parse fall back to this value.
							feedLastUpdateTime = ParseRssDate(retrievedFeed.LastBuildDate, timeZoneHash);
						}
						catch
						{
							feedLastUpdateTime = DateTime.Now;
						}
						if (!errorLoading)
						{
							string newsSiteName = rssInfo.Name;
							// Names that look like a link, or are blank, are replaced by the
							// feed's own title. If that is empty as well, the feed is skipped.
							if (newsSiteName == null || newsSiteName.StartsWith("http") || 
								newsSiteName.StartsWith("www") || newsSiteName.Trim().Length == 0)
							{
								newsSiteName = retrievedFeed.Title;
							}
							if (newsSiteName != null && newsSiteName.Trim().Length > 0)
							{
								MetaDataServices.MetaDataAttr newsSourceAttr = dataMgr.CreateAttr(newsSiteName, MetaDataServices.MetaDataAttr.AttrTypes.News, MetaDataServices.AttrIndexRelevance.High);
								// A source attribute that already exists with a lower type is
								// raised to News and saved, so it stays a news source.
								if ((int)newsSourceAttr.AttrType < (int)MetaDataServices.MetaDataAttr.AttrTypes.News)
								{
									newsSourceAttr.AttrType = MetaDataServices.MetaDataAttr.AttrTypes.News;
									dataMgr.Database.UpdateObject(newsSourceAttr);
								}

								MetaDataServices.MetaDataAttrIndex newsSiteIndex = dataMgr.Database.GetIndexFromAttrs(newsSourceAttr.AttrId, true);
								MetaDataServices.MetaDataFolder newsSiteFolder = dataMgr.Database.GetSubFolderByName(this.newsFolder.FolderId, newsSiteName);
								if (newsSiteFolder == null)
								{
									newsSiteFolder = dataMgr.CreateFolder(newsSiteName, MetaDataServices.MetaDataFolderType.ProgramOrganize, newsSiteIndex.AttrIndexId);
									dataMgr.AttachSubFolderToFolder(this.newsFolder, newsSiteFolder);
								}

								//we got a feed, so loop through the items and save them
								MetaDataServices.MetaDataItem newsItem = null;
								RssItems itemsToLoad = retrievedFeed.Items;
								foreach(RssItem itemToLoad in itemsToLoad)
								{
									bool parsedItemDateSuccessfully = false;
									DateTime itemDate = DateTime.Now;
									//first, correct for the absence of link
									if (itemToLoad.Link == null || itemToLoad.Link.Trim().Length == 0)
									{
										// An item without a link borrows an http: guid or title as
										// its link. The link is the item's application id and is
										// used to find duplicates, so an item with no usable link
										// is skipped.
										if (itemToLoad.Guid != null && itemToLoad.Guid.StartsWith("http:"))
										{
											itemToLoad.Link = itemToLoad.Guid;
										}
										else if (itemToLoad.Title != null && itemToLoad.Title.StartsWith("http:"))
										{
											itemToLoad.Link = itemToLoad.Title;
										}
										else
										{
											continue;
										}
									}
									string itemTitle = itemToLoad.Title;
									if (itemToLoad.Title != null)
									{
										itemTitle = itemToLoad.Title.Replace("&#039", "'");
									}
									else
									{
										// With no title, the item's formatted date becomes the
										// title. A bad pubDate here falls back to the feed's
										// update time.
										try
										{
											itemDate = ParseRssDate(itemToLoad.Pubdate, timeZoneHash);
										}
										catch
										{
											itemDate = feedLastUpdateTime;
										}
										itemTitle = itemDate.ToString("f");
									}
									itemTitle = itemTitle.Replace("&amp;", "&");
									itemTitle = itemTitle.Replace("&nbsp;", " ");
									//then correct for, or otherwise skip, pubDate
									try
									{
										itemDate = RssScanner.ParseRssDate(itemToLoad.Pubdate, timeZoneHash);
										parsedItemDateSuccessfully = true;
									}
									catch
									{
										// Both paths set the success flag, so every item that
										// reaches this point is filed. The flag never blocks an
										// item.
										itemDate = feedLastUpdateTime;
										parsedItemDateSuccessfully = true;
									}

									if (parsedItemDateSuccessfully)
									{
										string itemDescription = itemToLoad.Description;
										if (itemDescription != null)
										{
											itemDescription = itemDescription.Trim();
											// The entity replacements run before the tags are
											// split, so any encoded angle brackets left in the
											// text stay as plain text.
											itemDescription = itemDescription.Replace("&#039", "'");
											itemDescription = itemDescription.Replace("&amp;", "&");
											itemDescription = itemDescription.Replace("&nbsp;", " ");
											itemDescription = itemDescription.Replace("&quot;", "\"");
											try
											{
												string ttReturn = "";
												// The description is split on '>'. Pieces that start
												// with '<' are tag-only and are dropped. In the
												// rest, text from the last '<' on is cut, so "Hi <b"
												// becomes "Hi". The surviving pieces are joined with
												// two spaces.
												string[] itemParts = itemDescription.Split('>');
												if (itemParts != null && itemParts.GetLength(0) > 0)
												{
													foreach(string itemPart in itemParts)
													{
														if (!itemPart.StartsWith("<"))
														{
															string stripMetaTags = itemPart;
															int tagIndex = stripMetaTags.LastIndexOf("<");
															// The check is greater than zero, not zero or more.
															// A piece that begins with '<' was already dropped
															// above.
															if(tagIndex > 0)
																stripMetaTags = stripMetaTags.Substring(0, tagIndex);

															ttReturn = ttReturn + stripMetaTags.Trim() + "  ";
														}
													}
												}
												else
													ttReturn = itemDescription;
												itemDescription = ttReturn.Trim();
											}
											catch
											{
												itemDescription = itemToLoad.Description;
											}
										}

										// Items are matched by link. An item already stored is
										// left as it is, even if its title or text has changed.
										newsItem = dataMgr.Database.GetObjectFromApplicationId(itemToLoad.Link);
										if (newsItem == null)
										{
											newsItem = dataMgr.CreateItem(itemDescription, itemTitle, 0, itemDate, "News Update", itemToLoad.Link, retrievedFeed.Title);								
											string indexId = newsSiteFolder.IndexId;
											if (this.addToCalendar)
											{
												// With calendar indexing on, the item goes into an
												// index keyed by the source plus its year, month and
												// day attributes, not into the site folder's index.
												// The TODAY index is marked for refresh only for
												// items dated today.
												MetaDataServices.MetaDataAttr [] feedParentAttrs = this.AssignToDateIndex(newsItem, new MetaDataServices.MetaDataAttr[]{newsSourceAttr});
												MetaDataServices.MetaDataAttrIndex feedAppIndex = dataMgr.Database.GetIndexFromAttrs(feedParentAttrs, true);
												indexId = feedAppIndex.AttrIndexId;

												DateTime compareDate = newsItem.ItemDate;
												compareDate = compareDate.Date;
												if (compareDate.Equals(DateTime.Now.Date))
												{
													dataMgr.Database.AddRefreshIndex("TODAY");
												}
											}

											dataMgr.AttachItemToIndex(indexId, newsItem);
										}
									}
								}
							}
						}
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error scanning rss feeds", ex);
				throw ex;
			}
		}

		private System.Collections.Hashtable GetTimeZoneHash()
		{
			try
			{

				Win32Library.TimeZones winTimeZones = new Win32Library.TimeZones();
				Win32Library.Win32TimeZone [] timeZones = winTimeZones.GetTimeZones();
				if (timeZones != null)
				{
					// The table maps both standard and daylight abbreviations to a zone. If two
					// zones share an abbreviation, the first one listed wins.
					System.Collections.Hashtable timeZoneHash = new Hashtable(timeZones.GetLength(0));
					foreach(Win32Library.Win32TimeZone timeZone in timeZones)
					{
						if (timeZone.StandardAbbreviation != null && !timeZoneHash.Contains(timeZone.StandardAbbreviation))
						{
							timeZoneHash.Add(timeZone.StandardAbbreviation, timeZone);
						}
						if (timeZone.DaylightAbbreviation != null && !timeZoneHash.Contains(timeZone.DaylightAbbreviation))
						{
							timeZoneHash.Add(timeZone.DaylightAbbreviation, timeZone);
						}
					}
					return timeZoneHash;
				}
				else
				{
					return null;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting time zone hash", ex);
				throw ex;
			}
		}

		public static DateTime ParseRssDate(string rssDate)
		{
			return RssScanner.ParseRssDate(rssDate, null);
		}

		public static DateTime ParseRssDate(string rssDate, System.Collections.Hashtable timeZoneHash)
		{
			try
			{

				DateTime retDate = DateTime.Now;

				// A null or blank date returns the current time rather than throwing, so callers
				// cannot tell it apart from a real date.
				if (rssDate == null || rssDate.Trim().Length == 0)
				{
					return retDate;
				}

				try
				{
					//don't mess with the local time, just return it
					retDate = DateTime.Parse(rssDate);
					return retDate;
				}
				catch
				{
					//standard date only worked for regular dates,
					//not days of week
				}

				string [] parts = rssDate.Split(' ');
				// The manual path needs at least six space-separated parts, for example "Tue, 10
				// Jun 2003 04:00:00 GMT". Parts 1 to 4 are the date, and part 5 is the zone
				// abbreviation.
				if (parts == null || parts.GetLength(0) < 6)
				{
					throw new System.ApplicationException("Unexpected date format passed to ParseRssDate");
				}

				//decide on how to parse date based on number of
				//digits in month
				string datePart = "d MMM yyyy HH:mm:ss";
				if (parts[0].Length == 1)
				{
					datePart = "d MMM yyyy HH:mm:ss";
				}

				//decide where the date values start
				int partOffset = 1;
				// Two spaces after the day name leave an empty part, which pushes the date fields
				// one place later.
				if (parts[1].Equals(""))
				{
					//there was an empty space after the comma,
					//so there are now two spaces to account for
					partOffset++;
				}
				string datePiece = parts[partOffset] + " " + parts[partOffset + 1] + " " + parts[partOffset + 2] + " " + parts[partOffset + 3];
				retDate = DateTime.ParseExact(datePiece, datePart, null);

				string sortPart = parts[partOffset + 4];
				if (timeZoneHash != null && timeZoneHash.Contains(sortPart))
				{
					Win32Library.Win32TimeZone foundTimeZone = (Win32Library.Win32TimeZone)timeZoneHash[sortPart];
					// This is the server's offset to UTC, taken at the current moment rather than
					// at the parsed date. For a server at UTC-5, it gives 5 hours, so 5 hours are
					// subtracted.
					TimeSpan offset = DateTime.UtcNow.Subtract(DateTime.Now);
					TimeSpan timeZoneOffset = foundTimeZone.GetUtcOffset(DateTime.UtcNow);
					// Only whole hours are applied. The minutes of zones such as UTC+5:30 are
					// ignored. An EST date, with an offset of -5, gets 5 hours added to reach UTC,
					// before the local adjustment.
					int hours = timeZoneOffset.Hours * -1;
					retDate = retDate.AddHours(hours);

					//adjust for the time zone the server we are on is in
					int localOffsetHours = offset.Hours * -1;
					retDate = retDate.AddHours(localOffsetHours);
				}

				return retDate;
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}


		#region helper methods

		/// <summary>
		/// Event handler attached to the RssReader. If the RssReader encounters a situation it doesn't like, this is called. In some cases
		/// the exception needs to pass up the chain, in which case it should call ExceptionHandler.HandleMethodException then rethrow it,
		/// assuming the caller will catch it. If a record should be logged externally (debugging), then it should just call
		/// ExceptionHandler.HandleMethodException without rethrowing. Check out HandleMethodException, which does all the logging.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void rssReader_Error(object sender, RssReaderErrorEventArgs e)
		{
			try
			{
				// Any reader error marks the current feed as failed. Messages that start with "Xml
				// error:" are not logged, but they still block the feed.
				this.errorLoading = true;
				if (!e.Message.StartsWith("Xml error:"))
				{
					ExceptionHandler.HandleMethodException("Rss Error: " + e.Message, null);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing feed loaded event", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Assign a metadataitem to the date index for that item
		/// </summary>
		/// <param name="item">The item to be assigned</param>
		MetaDataServices.MetaDataAttr [] AssignToDateIndex(MetaDataServices.MetaDataItem item)
		{
			return this.AssignToDateIndex(item, null);;
		}

		/// <summary>
		/// Assign a metadataitem to the date index for that item
		/// </summary>
		/// <param name="item">The item to be assigned</param>
		MetaDataServices.MetaDataAttr [] AssignToDateIndex(MetaDataServices.MetaDataItem item, MetaDataServices.MetaDataAttr [] parentAttrList)
		{
			try
			{
				// Keyed by attribute name, so a parent attribute with the same name as a date
				// value, such as "2003", hides that date attribute.
				Hashtable attrParents = new Hashtable();
				//if we have a list of attrs to parent all the attrs to, add them first
				if (parentAttrList != null)
				{
					foreach(MetaDataServices.MetaDataAttr attrToAdd in parentAttrList)
					{
						if (!attrParents.Contains(attrToAdd.AttrName))
						{
							attrParents.Add(attrToAdd.AttrName, attrToAdd);
						}
					}
				}

				DateTime itemDate = item.ItemDate;
				string year = itemDate.ToString("yyyy");
				MetaDataServices.MetaDataAttr newYearAttr = dataMgr.CreateAttr(year, MetaDataServices.MetaDataAttr.AttrTypes.Year, MetaDataServices.AttrIndexRelevance.Low);
				if (!attrParents.Contains(newYearAttr.AttrName))
				{
					attrParents.Add(newYearAttr.AttrName, newYearAttr);
				}

				// The month uses its full name in the current culture, and the day is two digits.
				// These strings become attribute names, so a change in format creates new
				// attributes.
				string month = itemDate.ToString("MMMM");
				MetaDataServices.MetaDataAttr newMonthAttr = dataMgr.CreateAttr(month, MetaDataServices.MetaDataAttr.AttrTypes.Month, MetaDataServices.AttrIndexRelevance.Low);
				if (!attrParents.Contains(newMonthAttr.AttrName))
				{
					attrParents.Add(newMonthAttr.AttrName, newMonthAttr);
				}

				string day = itemDate.ToString("dd");
				MetaDataServices.MetaDataAttr newDayAttr = dataMgr.CreateAttr(day, MetaDataServices.MetaDataAttr.AttrTypes.Day, MetaDataServices.AttrIndexRelevance.Low);
				if (!attrParents.Contains(newDayAttr.AttrName))
				{
					attrParents.Add(newDayAttr.AttrName, newDayAttr);
				}

				//convert hashtable into attrarray
				MetaDataServices.MetaDataAttr [] retAttrs = new MetaDataServices.MetaDataAttr[attrParents.Count];
				System.Collections.IDictionaryEnumerator enumerator = attrParents.GetEnumerator();
				int i = 0;
				while(enumerator.MoveNext())
				{
					retAttrs[i++] = (MetaDataServices.MetaDataAttr)enumerator.Value;
				}
				
				return retAttrs;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error assigning object to date index", ex);
				throw ex;
			}
		}

		#endregion
	}
}
