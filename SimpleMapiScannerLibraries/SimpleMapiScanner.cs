/*
 * Builds a browsable metadata tree from the messages in the default MAPI mail store. A root folder
 * named after the mail client holds a calendar branch that files each message by year, month and
 * day, and an inbox branch with one contact folder per sender. Scan reads message headers through
 * SimpleMapiReader, turns each message into a MetaDataItem, groups items under a reconciled sender
 * name, and hands each item to AssignToDateIndex, which fills a year cache kept in a field. Once
 * reading ends, sender groups become contact folders, the data manager is flushed, and progress,
 * completion and errors are reported through the three events.
 */
using System;
using System.Threading;
using System.Collections;
using System.Globalization;

using MetaDataExceptionManagement;
using MetaDataServices;
using Win32Library;

using SimpleMapiLibrary;

namespace SimpleMapiScannerLibraries
{
	public class SimpleMapiScanner
	{
		#region Event Handlers
		/// <summary>
		/// Raised for each message turned into an item, on the thread running Scan, with the item's
		/// name and description joined by a colon.
		/// </summary>
		public event MapiItemScanStartHandler MapiItemScanStart;
		/// <summary>
		/// Raised once when Scan completes, and also from AbortScan when the scanning thread is
		/// aborted, carrying the count of items created so far.
		/// </summary>
		public event MapiFinishedScanHandler MapiFinishedScan;
		/// <summary>
		/// Raised by HandleThreadError for any other exception that escapes Scan, after it has been
		/// logged.
		/// </summary>
		public event ThreadErrorHandler ThreadError;
		#endregion Event Handlers

		#region Private Members

		SimpleMapiConnection mapiConn				= null;
		MetaDataManager dataMgr						= null;
		/// <summary>
		/// Year cache shared by Scan and AssignToDateIndex, mapping a year string or "No Date" to
		/// its DateFolderObject. Scan replaces it before reading, so AssignToDateIndex only works
		/// once a scan has started.
		/// </summary>
		Hashtable dateList							= null;

		/// <summary>
		/// Reset by each Scan and read by AbortScan, so an aborted scan still reports how many
		/// items were created.
		/// </summary>
		int itemCount								= 0;

		/// <summary>
		/// One node of the date tree: a label with its attribute, index and folder, plus a table of
		/// child nodes keyed by label (months under a year, days under a month). As a struct it is
		/// copied on assignment, but SubItems stays a shared Hashtable reference.
		/// </summary>
		struct DateFolderObject
		{
			public string				DateValue;
			public MetaDataAttr			DateAttr;
			public MetaDataAttrIndex	DateIndex;
			public MetaDataFolder		DateFolder;
			public Hashtable			SubItems;
		};

		#endregion Private Members

		#region Public Class Extensions

		/// <summary>
		/// Event data for MapiItemScanStart, holding the text Scan builds from the item's name and
		/// description.
		/// </summary>
		public class MapiItemScanStartArgs: EventArgs
		{
			private string itemName;

			public MapiItemScanStartArgs(string name)
			{
				try
				{
					itemName = name;
				}
				catch(Exception ex)
				{
					ExceptionHandler.HandleMethodException("Error creating Mapi item scan args", ex);
				}
			}

			public string ItemName
			{
				get {return itemName;}
			}
		}

		/// <summary>
		/// Event data for MapiFinishedScan, holding the count of items created.
		/// </summary>
		public class MapiFinishedScanArgs: EventArgs
		{
			private int itemProcessedCount;

			public MapiFinishedScanArgs(int itemsProcessed)
			{
				itemProcessedCount = itemsProcessed;
			}

			public int ItemsProcessed
			{
				get {return itemProcessedCount;}
			}
		}

		#endregion Public Class Extensions

		#region Public Methods

		/// <summary>
		/// Both arguments are required. A null argument is logged through ExceptionHandler and the
		/// exception is rethrown to the caller.
		/// </summary>
		public SimpleMapiScanner(SimpleMapiConnection mapiConnection, MetaDataManager dataManager)
		{
			try
			{
				if(mapiConnection == null) throw new ArgumentNullException("mapiConnection");
				if(dataManager == null) throw new ArgumentNullException("dataManager");
				mapiConn = mapiConnection;
				dataMgr = dataManager;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating simple mapi scanner",ex);
				throw ex;
			}
		}

		/// <summary>
		/// No exception leaves this method. A thread abort reports completion through AbortScan and
		/// anything else goes to HandleThreadError, so callers learn the outcome only through the
		/// events.
		/// </summary>
		public void Scan()
		{
			try
			{
				Hashtable indexesScanned = new Hashtable(500);

				//Create attr and index for mapi folders
				string mapiClientName = MapiLibrary.GetMapiDefaultClientName();
				// Without a registered default client a fixed name is used. The name labels the
				// root folder and keys the attribute that every later attribute list is cloned
				// from.
				if(mapiClientName == null) mapiClientName = "Email";
				Hashtable indexAttrList = new Hashtable();
				indexAttrList.Add(mapiClientName,dataMgr.CreateAttr(mapiClientName, MetaDataAttr.AttrTypes.ValueType, AttrIndexRelevance.HighRelevance));
				MetaDataAttrIndex mapiIndex = dataMgr.CreateIndex(indexAttrList, new ArrayList());
				MetaDataFolder mapiFolder = dataMgr.CreateFolder(mapiClientName, MetaDataFolderType.MetaDataNamedFolder, mapiIndex);
				dataMgr.AttachFolderToRoot(mapiFolder);
				
				//Create calendar attr and sub folder
				
				DateFolderObject calendarDate;
				calendarDate.DateValue = "Mapi Calendar";
				calendarDate.DateAttr = dataMgr.CreateAttr(mapiClientName + " Calendar", MetaDataAttr.AttrTypes.Date, AttrIndexRelevance.HighRelevance);
				// Holds the client attribute plus the calendar date attribute; AssignToDateIndex
				// clones this list and appends year, month and day attributes to it.
				Hashtable calendarList = (Hashtable)indexAttrList.Clone();
				calendarList.Add(calendarDate.DateValue,calendarDate.DateAttr);
				calendarDate.DateIndex = dataMgr.CreateIndex(calendarList, new ArrayList());
				calendarDate.DateFolder = dataMgr.CreateFolder(mapiClientName + " Calendar", MetaDataFolderType.MetaDataMapiCalendar, mapiIndex);
				calendarDate.SubItems = new Hashtable();
				dataMgr.AttachSubFolderToFolder(mapiFolder, calendarDate.DateFolder);

				//Create inbox date and attr and sub folder
				Hashtable inboxDateList = (Hashtable)indexAttrList.Clone();
				inboxDateList.Add(mapiClientName + " Inbox",dataMgr.CreateAttr(mapiClientName + " Inbox", MetaDataAttr.AttrTypes.Date, AttrIndexRelevance.HighRelevance));
				MetaDataAttrIndex inboxIndex = dataMgr.CreateIndex(inboxDateList, new ArrayList());
				MetaDataFolder inboxFolder = dataMgr.CreateFolder(mapiClientName + " Inbox", MetaDataFolderType.MetaDataMapiInbox, mapiIndex);
				dataMgr.AttachSubFolderToFolder(mapiFolder, inboxFolder);

				//Setup scan types for mapi
				int messageType = (int)(ReaderFlags.ReturnMessagesInOrder | ReaderFlags.ReturnLongMessageIds);
				// The reader flags ask for header information only and for messages to stay
				// unread.
				int readType = (int)(ReadMessageFlags.OnlyReadHeaderInformation | ReadMessageFlags.LeaveMessageUnread);
				SimpleMapiReader mapiReader = new SimpleMapiReader(mapiConn,messageType,readType);

				DateTimeFormatInfo dateFormat = new DateTimeFormatInfo();

				// Parse receives this format info, so a received date such as 2004/03/07 14:05:00
				// is read in year/month/day order.
				dateFormat.FullDateTimePattern = "yyyy/MM/dd HH:mm:ss";

				itemCount = 0;

				Hashtable senderNameList				= new Hashtable();
				Hashtable senderAddressList				= new Hashtable();
				Hashtable senderMessageIndexList		= new Hashtable();
				dateList								= new Hashtable();

				while(mapiReader.MoveNext())
				{
					MapiLibrary.MapiMessage mapiMessage = mapiReader.CurrentMessage;
					// Messages with no sender are skipped and not counted.
					if(mapiMessage.Sender == null) continue;

					string senderName = mapiMessage.Sender.Name;
					string senderNameKey = null;
					if(senderName != null)
					{
						senderNameKey = senderName.ToUpper();
					}

					string senderAddress = null;
					senderAddress = mapiMessage.Sender.Address;
					// Assumes a sender name is present whenever the address is missing; a message
					// with neither is skipped.
					if(senderAddress == null && senderName == null) continue;
					if(senderAddress == null && senderName.IndexOf("@")>=0)
						senderAddress = senderName;

					string senderAddressKey = null;
					if(senderAddress != null)
					{
						senderAddressKey = senderAddress.ToUpper();
					}

					// senderNameList keeps the first display name seen for each upper-cased
					// address. A later message from the same address either upgrades that entry,
					// when the stored name was only the address, or is regrouped under the stored
					// name.
					if(senderAddress != null && !senderNameList.Contains(senderAddressKey))
					{
						senderNameList.Add(senderAddressKey,senderName);
					}
					else if(senderAddress != null)
					{
						string currentName = (string)senderNameList[senderAddressKey];
						// Upgrade case: the first message showed the address as its name, so its
						// item list was filed under the address key. That list is moved to the new
						// name key and merged with any list already there.
						if(currentName.ToUpper().Equals(senderAddressKey) && !currentName.ToUpper().Equals(senderNameKey))
						{
							senderNameList[senderAddressKey] = senderName;
							ArrayList nameList = (ArrayList)senderMessageIndexList[senderAddressKey];
							senderMessageIndexList.Remove(senderAddressKey);
							if(senderMessageIndexList.Contains(senderNameKey))
								((ArrayList)senderMessageIndexList[senderNameKey]).AddRange(nameList);
							else
								senderMessageIndexList.Add(senderNameKey,nameList);
						}
						else
						{
							// Otherwise the message takes the stored name, so name variants from
							// one address share one group.
							senderName = currentName;
							senderNameKey = currentName.ToUpper();
						}
					}

					ArrayList senderMessageList;
					if(senderMessageIndexList.Contains(senderNameKey))
					{
						senderMessageList = (ArrayList)senderMessageIndexList[senderNameKey];
					}
					else
					{
						senderMessageList = new ArrayList();
						senderMessageIndexList.Add(senderNameKey,senderMessageList);
					}

					DateTime itemDate = DateTime.Now;
					// A missing or unparseable date becomes 1 January 1900. Such messages land in
					// a year 1900 branch, not in the No Date branch.
					if(mapiMessage.DateReceived == null) itemDate = new DateTime(1900,1,1);
					else
					{
						try
						{
							itemDate = DateTime.Parse(mapiMessage.DateReceived, dateFormat);
							System.String dateString = itemDate.ToString("ddd, d MMM yyyy, HH:mm:ss");
						}
						catch
						{
							itemDate = new DateTime(1900,1,1);
						}
					}

					MetaDataItem messageItem = dataMgr.CreateItem(mapiMessage.Subject, senderName, 1, itemDate, "Mapi Mail", mapiMessage.MessageId);
					// The count rises only after CreateItem returns, so the figure reported on
					// completion or abort matches the items actually created.
					itemCount += 1;
					
					senderMessageList.Add(messageItem);

					if(MapiItemScanStart != null)
					{
						MapiItemScanStartArgs scanArgs = new MapiItemScanStartArgs(messageItem.ItemName + ": " + messageItem.ItemDescription);
						MapiItemScanStart(this, scanArgs);
					}

					senderMessageIndexList[senderNameKey] = senderMessageList;

					// Files the item under calendar year, month and day nodes, creating folders as
					// needed.
					AssignToDateIndex(calendarDate, messageItem, calendarList, messageItem.ItemDate ,true);
					
					//Create sender-message index
					if(senderAddressKey != null && senderAddressKey.Trim().Length > 0 && !indexesScanned.Contains(senderAddressKey))
					{
						// Runs once per non-blank address, using the first message from it. The
						// index gets the client attribute plus a sub-name and an address
						// attribute, or only an address attribute when the item's name equals the
						// address. indexesScanned keeps later messages from that address from
						// adding another index.
						Hashtable addAttrList = (Hashtable)indexAttrList.Clone();
						if(!messageItem.ItemName.ToUpper().Equals(senderAddressKey))
						{
							addAttrList.Add(senderNameKey,dataMgr.CreateAttr(messageItem.ItemName, MetaDataAttr.AttrTypes.SubName, AttrIndexRelevance.MinimalRelevance));
							addAttrList.Add(senderAddressKey,dataMgr.CreateAttr(senderAddress, MetaDataAttr.AttrTypes.Address, AttrIndexRelevance.LowRelevance));
						}
						else
						{
							addAttrList.Add(senderNameKey,dataMgr.CreateAttr(messageItem.ItemName, MetaDataAttr.AttrTypes.Address, AttrIndexRelevance.LowRelevance));
						}

						MetaDataAttrIndex messageIndex = dataMgr.CreateIndex(addAttrList);
						dataMgr.AttachItemToIndex(messageIndex,messageItem);
						indexesScanned.Add(senderAddressKey,senderAddress);
					}
				}

				//Map upper case sender names to actual names
				Hashtable senderAddressRelation = new Hashtable();
				// Maps each upper-cased stored display name to its first stored spelling, so the
				// upper-cased group keys below can be shown in their original case.
				foreach(DictionaryEntry senderAddressEntry in senderNameList) 
				{
					string senderAddress = (string)senderAddressEntry.Value;

					if(!senderAddressRelation.Contains(senderAddress.ToUpper()))
					{
						senderAddressRelation.Add(senderAddress.ToUpper(),senderAddress);
					}
				}

				//Create contact actual name to upper case as key
				//Create attribute for actual name
				//Create index for name and messages
				Hashtable messageIndexList				= new Hashtable();
				// Each sender group becomes a contact folder under the inbox, indexed by the
				// client attribute and a sub-name attribute and holding the group's items.
				foreach(DictionaryEntry senderNameEntry in senderMessageIndexList) 
				{
					string senderNameListKey	= (string)senderNameEntry.Key;
					string senderName			= senderNameListKey;
					ArrayList nameList			= (ArrayList)senderNameEntry.Value;

					Hashtable messageAttrList	= (Hashtable)indexAttrList.Clone();

					if(senderAddressRelation.Contains(senderNameListKey))
					{
						senderName = (string)senderAddressRelation[senderNameListKey];
					}

					MetaDataAttr nameAttr = dataMgr.CreateAttr(senderName, MetaDataAttr.AttrTypes.SubName, AttrIndexRelevance.MinimalRelevance);
					// The key is taken from the attribute's own name, so two groups whose
					// attributes share a name map to the same key.
					senderNameListKey = nameAttr.AttrName.ToUpper();

					if(!messageAttrList.Contains(senderNameListKey))
					{
						messageAttrList.Add(senderNameListKey,nameAttr);
					}

					object currentMessageItem = messageIndexList[senderNameListKey];

					// The first group for a key gets a new index and contact folder. A later group
					// with the same key gets no folder, and its items are attached to the
					// client-level index instead.
					if(currentMessageItem == null)
					{
						MetaDataAttrIndex nameAttrList = dataMgr.CreateIndex(messageAttrList, nameList);
						messageIndexList.Add(senderNameListKey,mapiIndex);

						MetaDataFolder nameFolder = dataMgr.CreateFolder(senderName, MetaDataFolderType.MetaDataMapiContact, nameAttrList);
						dataMgr.AttachSubFolderToFolder(inboxFolder, nameFolder);
					}
					else
					{
						MetaDataAttrIndex nameAttrList = (MetaDataAttrIndex)currentMessageItem;
						foreach(MetaDataItem addNameItem in nameList)
						{
							dataMgr.AttachItemToIndex(mapiIndex,addNameItem);
						}
					}
				}

				// Runs only after every folder has been built, and before completion is announced.
				dataMgr.FlushAll();

				if(MapiFinishedScan != null)
				{
					MapiFinishedScanArgs scanArgs = new MapiFinishedScanArgs(itemCount);
					MapiFinishedScan(this, scanArgs);
				}
			}
			catch(ThreadAbortException thdex)
			{
				AbortScan(thdex);
			}
			catch(Exception scanEx)
			{
				HandleThreadError("Error scanning simple mapi folders", scanEx);
			}
		}

		/// <summary>
		/// Reports the partial item count to MapiFinishedScan. Because this is a
		/// ThreadAbortException, the runtime raises it again when Scan's catch block ends, so the
		/// thread still stops.
		/// </summary>
		private void AbortScan(ThreadAbortException threadException)
		{
			try
			{
				if(MapiFinishedScan != null)
				{
					MapiFinishedScanArgs scanArgs = new MapiFinishedScanArgs(itemCount);
					MapiFinishedScan(this, scanArgs);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing abort command " + threadException.Message, ex);
				throw ex;
			}
		}

		/// <summary>
		/// Takes the date from the item itself.
		/// </summary>
		private int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, bool createFolder)
		{
			return AssignToDateIndex(parentFolder, item, attrList, item.ItemDate, createFolder);
		}

		/// <summary>
		/// Returns 1 when the item is attached to a date index, and 0 when the date is null or not
		/// a DateTime. Years are looked up in dateList, and months and days in SubItems tables.
		/// Each missing level gets an attribute, an index and, when createFolder is set, a folder
		/// under its parent level.
		/// </summary>
		private int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, object itemDate, bool createFolder)
		{
			try
			{
				if(itemDate == null) return 0;

				DateTime convertDate;
				
				try
				{
					convertDate = (DateTime)itemDate;
				}
				catch
				{
					return 0;
				}

				string itemYear				= null;
				string itemMonth			= null;
				string itemDay				= null;

				// Dates whose short date string starts with that of the parsed literal 1/1/4501 go
				// to a single No Date node with no month or day. Both strings are formatted in the
				// current culture.
				if(convertDate.ToShortDateString().StartsWith(DateTime.Parse("1/1/4501").ToShortDateString()))
				{
					itemYear = "No Date";
				}
				else
				{
					// For example, 7 March 2004 gives year 2004, the current culture's name for
					// March, and day 07.
					itemYear = convertDate.ToString("yyyy");
					itemMonth = convertDate.ToString("MMMM");
					itemDay = convertDate.ToString("dd");
				}
				
				// Cloned so the caller's list stays unchanged. Each level appends its attribute,
				// so a day index covers the client, calendar, year, month and day attributes.
				Hashtable addAttrList = (Hashtable)attrList.Clone();
				DateFolderObject currentYear;
				
				if(!dateList.Contains(itemYear))
				{
					currentYear = new DateFolderObject();
					currentYear.DateValue = itemYear;
					currentYear.DateAttr = dataMgr.CreateAttr(itemYear, MetaDataAttr.AttrTypes.Year, AttrIndexRelevance.MediumRelevance);
					addAttrList.Add(itemYear,currentYear.DateAttr);
					currentYear.DateIndex = dataMgr.CreateIndex(addAttrList, new ArrayList());
					if(createFolder)
					{
						currentYear.DateFolder = dataMgr.CreateFolder(itemYear, MetaDataFolderType.MetaDataMapiYear, currentYear.DateIndex);
						dataMgr.AttachSubFolderToFolder(parentFolder.DateFolder, currentYear.DateFolder);
					}
					currentYear.SubItems = new Hashtable();
					dateList.Add(itemYear,currentYear);
				}
				else
				{
					currentYear = (DateFolderObject)dateList[itemYear];
					// An existing node still adds its attribute, so a new level created below it
					// gets the full path in its index.
					addAttrList.Add(itemYear,currentYear.DateAttr);
				}

				//Create unknown year folder
				if(itemYear.Equals("No Date"))
				{
					// No Date items are attached directly to the year-level index.
					dataMgr.AttachItemToIndex(currentYear.DateIndex,item);
					parentFolder.SubItems[itemYear] = currentYear;
					return 1;
				}

				//Check for and create year subitem
				Hashtable yearList = currentYear.SubItems;
				DateFolderObject currentMonth;
				if(!yearList.Contains(itemMonth))
				{
					currentMonth = new DateFolderObject();
					currentMonth.DateValue = itemMonth;
					currentMonth.DateAttr = dataMgr.CreateAttr(itemMonth, MetaDataAttr.AttrTypes.Month, AttrIndexRelevance.MediumRelevance);
					addAttrList.Add(itemMonth,currentMonth.DateAttr);
					currentMonth.DateIndex = dataMgr.CreateIndex(addAttrList, new ArrayList());
					if(createFolder)
					{
						currentMonth.DateFolder = dataMgr.CreateFolder(itemMonth, MetaDataFolderType.MetaDataMapiMonth, currentMonth.DateIndex);
						dataMgr.AttachSubFolderToFolder(currentYear.DateFolder, currentMonth.DateFolder);
					}
					currentMonth.SubItems = new Hashtable();
					yearList.Add(itemMonth,currentMonth);
				}
				else
				{
					currentMonth = (DateFolderObject)yearList[itemMonth];
					addAttrList.Add(itemMonth,currentMonth.DateAttr);
				}
				
				//Check for and create month subitem
				Hashtable monthList = currentMonth.SubItems;
				DateFolderObject currentDay;
				if(!monthList.Contains(itemDay))
				{
					currentDay = new DateFolderObject();
					currentDay.DateValue = itemDay;
					currentDay.DateAttr = dataMgr.CreateAttr(itemDay, MetaDataAttr.AttrTypes.Day, AttrIndexRelevance.MediumRelevance);
					addAttrList.Add(itemDay,currentDay.DateAttr);
					currentDay.DateIndex = dataMgr.CreateIndex(addAttrList, new ArrayList());
					if(createFolder)
					{
						currentDay.DateFolder = dataMgr.CreateFolder(itemDay, MetaDataFolderType.MetaDataMapiDay, currentDay.DateIndex);
						dataMgr.AttachSubFolderToFolder(currentMonth.DateFolder, currentDay.DateFolder);
					}
					currentDay.SubItems = new Hashtable();
					monthList.Add(itemDay,currentDay);
				}
				else
				{
					currentDay = (DateFolderObject)monthList[itemDay];
				}

				//Add email for item and push all date indexes back to year
				dataMgr.AttachItemToIndex(currentDay.DateIndex,item);
				// DateFolderObject is a struct, so the updated copies are written back into their
				// parent tables. parentFolder is itself a copy, but its SubItems table is the
				// caller's, so the year entry reaches the caller.
				currentMonth.SubItems[itemDay] = currentDay;
				currentYear.SubItems[itemMonth] = currentMonth;
				parentFolder.SubItems[itemYear] = currentYear;
				return 1;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing datarow scan", ex);
				throw ex;
			}
		}

		#endregion Public Methods

		#region Private Methods

		/// <summary>
		/// Logs the error first, then passes the same message and exception to any ThreadError
		/// subscribers.
		/// </summary>
		private void HandleThreadError(string errorMessage, Exception exception)
		{
			ExceptionHandler.HandleMethodException(errorMessage, exception);
			if(ThreadError != null)
			{
				ThreadErrorArgs errorArgs = new ThreadErrorArgs(errorMessage, exception);
				ThreadError(this, errorArgs);
			}
		}

		#endregion Private Methods

		#region Delegates

		public delegate void MapiItemScanStartHandler(object sender, MapiItemScanStartArgs e);

		public delegate void MapiFinishedScanHandler(object sender, MapiFinishedScanArgs e);

		#endregion Delegates

	}
}
