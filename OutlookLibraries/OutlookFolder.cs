/*
 * Wraps one Outlook folder, giving cursor-style and 1-based indexed access to its items, date
 * restriction of the collection those calls read, and tracking of changes since a last-sync time.
 * The constructor reads the folder's Items twice: folderItems stays as taken, and queryItems is
 * the collection that Restrict and UnRestrict replace and that every count, index and cursor
 * method reads. Change detection uses lastSync and folderItemsCount: date queries take items whose
 * LastModificationTime is at or after lastSync and move lastSync to now, while HasPendingChanges
 * and FolderOutOfSync compare the stored count with the live one. StartWatchingEvents has to run
 * before any method that locks changes.SyncRoot, since it creates that queue and the one-minute
 * timer that fills it. GetPendingChanges drains the queue, and Dispose stops the timer and
 * releases the two collections.
 */
using System;
using System.Data;
using System.Timers;
using System.Reflection;
using System.Collections;
using MetaDataExceptionManagement;
using Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
	/// <summary>
	/// Instances are made only inside this assembly, since the constructor is internal, and each
	/// one holds a single MAPIFolder for its whole life.
	/// </summary>
	public class OutlookFolder
	{
		// class variables
		private MAPIFolder folder;
		/// <summary>
		/// Built by GetFolderSchema; a later call reuses this table and clears its rows.
		/// </summary>
		private DataTable folderTable;
		/// <summary>
		/// Runtime class of a scratch item created for the folder's default item kind; GetItem
		/// passes it to OutlookItem.
		/// </summary>
		private Type defaultItemType;
		/// <summary>
		/// Null until StartWatchingEvents runs; holds OutlookItemsEventArgs added by the timer, the
		/// Post methods and the item handlers, and is emptied by GetPendingChanges. Every write
		/// locks its SyncRoot.
		/// </summary>
		private Queue changes;
		/// <summary>
		/// Lower bound for LastModificationTime queries; starts at construction time and moves to
		/// now each time a change query is taken from it.
		/// </summary>
		private DateTime lastSync;
		private bool eventsStarted = false;
		/// <summary>
		/// Item count recorded at the last sync; a difference from GetCount is read as items added
		/// or removed. GetCount reads queryItems, so after a restriction the live side is the
		/// restricted count.
		/// </summary>
		private int folderItemsCount = 0;
		/// <summary>
		/// Set while a timer tick runs its query, so a tick that fires before the previous one ends
		/// returns without querying.
		/// </summary>
		private bool timerLocked = false;
		/// <summary>
		/// The Items collection taken at construction; only Dispose releases it.
		/// </summary>
		private Items folderItems = null;
		/// <summary>
		/// The collection that all counting, indexing and cursor calls use; RestrictFolderByDate
		/// and UnRestrictFolder release it and replace it.
		/// </summary>
		private Items queryItems = null;
		private OutlookSynchronizationMode syncMode;
		/// <summary>
		/// Created by StartWatchingEvents; its Elapsed handler is TimerElapsed.
		/// </summary>
		private Timer watchTimer = null;

		// property variables
		public int SynchronizationCount
		{
			get
			{
				return folderItemsCount;
			}
			set
			{
				folderItemsCount = value;
			}
		}
		public Type DefaultItemType
		{
			get
			{
				return defaultItemType;
			}
		}
		public string FolderName
		{
			get
			{
				return folder.Name;
			}
		}
		public int SubFolderCount
		{
			get
			{
				return folder.Folders.Count;
			}
		}
		/// <summary>
		/// The Fast, FullStart and Full modes always report changes. In other modes, a missing
		/// queue means no changes, a count different from the stored one means changes, and
		/// otherwise the answer is whether the queue holds anything. GetCount can throw here, which
		/// this property passes on.
		/// </summary>
		public bool HasPendingChanges
		{
			get
			{
				// if we are in a full synchronization mode, yeah we have changes
				if((syncMode == OutlookSynchronizationMode.Full) ||
					(syncMode == OutlookSynchronizationMode.FullStart) || 
					(syncMode == OutlookSynchronizationMode.Fast))
				{
					return true;
				}

				// else we have to find out
				if(changes == null)
				{
					return false;
				}
				Queue checkChanges = Queue.Synchronized(changes);
				// compare the information about the folder items
				if(folderItemsCount != GetCount())
				{
					return true;
				}
				// compare the queue
				if((checkChanges == null) || (checkChanges.Count <= 0))
				{
					return false;
				}
				return true;
			}
		}
		/// <summary>
		/// Any failure while counting, for example when the folder can no longer be reached, is
		/// reported as out of sync rather than thrown.
		/// </summary>
		public bool FolderOutOfSync
		{
			get
			{
				try
				{
					if(folderItemsCount != GetCount())
					{
						return true;
					}
					return false;
				}
				catch
				{
					return true;
				}
			}
		}
		public string FolderStoreId
		{
			get
			{
				return folder.StoreID;
			}
		}
		public string FolderEntryId
		{
			get
			{
				return folder.EntryID;
			}
		}
		public DateTime LastSynced
		{
			get
			{
				return lastSync;
			}
			set
			{
				lastSync = value;
			}
		}
		public OutlookSynchronizationMode SynchronizationMode
		{
			get
			{
				return syncMode;
			}
			set
			{
				syncMode = value;
			}
		}

		// delegate objects
		public event OutlookItemsEventHandler FolderItemsEvent;

		// constructors
		internal OutlookFolder(MAPIFolder baseFolder)
		{
			// A null folder is rejected before any COM member is touched.
			if(baseFolder == null)
			{
				throw new ArgumentNullException("Null folder passed to OutlookFolder");
			}
			try
			{
				folder = baseFolder;
				// Needs folder to be set first, because the type is found by creating a scratch
				// item through folder.Application.
				defaultItemType = this.GetTypeFromDefaultType(folder.DefaultItemType);
				lastSync = System.DateTime.Now;
				folderItems = folder.Items;
				// Read separately from folderItems, so the restrict methods can release and
				// replace this one while folderItems stays as taken.
				queryItems = folder.Items;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error creating OutlookFolder object", err);
				throw err;
			}
		}
		/// <summary>
		/// Only the folder is released here; the two item collections are left to Dispose.
		/// </summary>
		~OutlookFolder()
		{
			try
			{
				if(folder != null)
				{
					// The finalizer runs on the finalizer thread, where a throw would end the
					// process, so the catch below only logs.
					OutlookUtilityLibrary.ReleaseComObject(folder);
					folder = null;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error destroying OutlookFolder", err);
			}
		}
		
		// public methods
		/// <summary>
		/// Releases the item collections this object took from the folder and stops watching it;
		/// the folder itself belongs to the caller that handed it in.
		/// </summary>
		public void Dispose()
		{
			// The timer is stopped before the collections are released, so no later tick starts; a
			// tick already running still finishes. After this, GetCount and every method built on
			// it fail because queryItems is null.
			try
			{
				if(watchTimer != null)
				{
					watchTimer.Stop();
					watchTimer = null;
				}
				OutlookUtilityLibrary.ReleaseComObject(queryItems);
				queryItems = null;
				OutlookUtilityLibrary.ReleaseComObject(folderItems);
				folderItems = null;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error disposing OutlookFolder", err);
				throw err;
			}
		}
		/// <summary>
		/// Starts the queue of changes and a timer that every minute posts the items changed since
		/// the last synchronization to it.
		/// </summary>
		public void StartWatchingEvents()
		{
			// A second call returns early, so the queue and its contents are kept and no second
			// timer is made.
			try
			{
				if(eventsStarted)
					return;
				changes = new Queue();
				// 60000 milliseconds is one minute between ticks.
				watchTimer = new Timer(60000);
				watchTimer.Elapsed += new ElapsedEventHandler(TimerElapsed);
				watchTimer.Start();
				eventsStarted = true;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error starting to watch folder events", err);
				throw err;
			}
		}
		/// <summary>
		/// Replacing the collection drops any date filter and also the cursor position that
		/// GetFirst, GetNext, GetPrevious and GetLast rely on.
		/// </summary>
		public void UnRestrictFolder()
		{
			// sets the folder to unrestricted
			try
			{
				if(queryItems != null)
				{
					OutlookUtilityLibrary.ReleaseComObject(queryItems);
					queryItems = null;
				}
				queryItems = folder.Items;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error unrestricting folder",err);
				throw err;
			}
		}
		/// <summary>
		/// The date is formatted with month name, two-digit day, year and 12-hour time with AM or
		/// PM, using the current culture, and compared with an item field that depends on the
		/// folder's kind. For a mail folder the filter becomes "[ReceivedTime] &gt;= '&lt;formatted
		/// date&gt;'". Tasks compare DueDate on the date part only. Calendar and journal folders
		/// compare Start, and any other kind compares LastModificationTime.
		/// </summary>
		public void RestrictFolderByDate(DateTime restrictDate)
		{
			// sets the folder to restrict by changes date
			try
			{
				// restrict the folder to only >= restrictDate
				string restrictTime = restrictDate.ToString("MMMM dd, yyyy hh:mm tt");
				// Gives null for kinds outside the six handled, and a null string goes to the
				// default branch.
				string restrictType = GetDefaultItemTypeString();
				string restrictOn = "[LastModificationTime]";
				switch(restrictType)
				{
					case "MailItem":
						restrictOn = "[ReceivedTime]";
						break;
					case "AppointmentItem":
					case "JournalItem":
						restrictOn = "[Start]";
						break;
					case "TaskItem":
						restrictOn = "[DueDate]";
						restrictTime = restrictDate.ToString("MMMM dd, yyyy");
						break;
					case "ContactItem":
					case "NoteItem":
					default:
						restrictOn = "[LastModificationTime]";
						break;
				}
				// The old filtered collection is released before its replacement is taken, and the
				// cursor starts over on the new one.
				if(queryItems != null)
				{
					OutlookUtilityLibrary.ReleaseComObject(queryItems);
					queryItems = null;
				}
				queryItems = folder.Items.Restrict(restrictOn + " >= '" + restrictTime + "'");
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error restricing items by date",err);
				throw err;
			}
		}
		/// <summary>
		/// An empty query collection returns null before the cursor is touched. Items of any class
		/// outside the six accepted by IsValidType are stepped over, so the result is the first
		/// item of an accepted class. It is wrapped with its own runtime type and the folder's
		/// store id.
		/// </summary>
		public OutlookItem GetFirst()
		{
			// check for zero
			if(GetCount() == 0)
				return null;

			try
			{
				object item = queryItems.GetFirst();
				if(item == null)
				{
					return null;
				}
				// skip items of another type; the end of the list gives null
				while(!this.IsValidType(item))
				{
					item = queryItems.GetNext();
					if(item == null)
					{
						return null;
					}
				}
				OutlookItem realItem = new OutlookItem(item, item.GetType(), folder.StoreID);
				if(realItem == null)
				{
					return null;
				}
				return realItem;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting first item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Moves on from the position the query collection already holds, so GetFirst or GetLast
		/// should come first. Items of other classes are skipped forward, and null means the end
		/// was reached.
		/// </summary>
		public OutlookItem GetNext()
		{
			// check for zero
			if(GetCount() == 0)
				return null;

			try
			{
				object item = queryItems.GetNext();
				if(item == null)
				{
					return null;
				}
				// skip items of another type; the end of the list gives null
				while(!this.IsValidType(item))
				{
					item = queryItems.GetNext();
					if(item == null)
					{
						return null;
					}
				}
				OutlookItem realItem = new OutlookItem(item, item.GetType(), folder.StoreID);
				if(realItem == null)
				{
					return null;
				}
				return realItem;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting first item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Steps backward from the current cursor position, skipping items of other classes; null
		/// means the start was passed.
		/// </summary>
		public OutlookItem GetPrevious()
		{
			// check for zero
			if(GetCount() == 0)
				return null;

			try
			{
				object item = queryItems.GetPrevious();
				if(item == null)
				{
					return null;
				}
				// skip items of another type; the end of the list gives null
				while(!this.IsValidType(item))
				{
					item = queryItems.GetPrevious();
					if(item == null)
					{
						return null;
					}
				}
				OutlookItem realItem = new OutlookItem(item, item.GetType(), folder.StoreID);
				if(realItem == null)
				{
					return null;
				}
				return realItem;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting first item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Starts at the end and steps backward over items of other classes, so it returns the last
		/// item of an accepted class.
		/// </summary>
		public OutlookItem GetLast()
		{
			// check for zero
			if(GetCount() == 0)
				return null;

			try
			{
				object item = queryItems.GetLast();
				if(item == null)
				{
					return null;
				}
				// skip items of another type; the end of the list gives null
				while(!this.IsValidType(item))
				{
					item = queryItems.GetPrevious();
					if(item == null)
					{
						return null;
					}
				}
				OutlookItem realItem = new OutlookItem(item, item.GetType(), folder.StoreID);
				if(realItem == null)
				{
					return null;
				}
				return realItem;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting first item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Counts queryItems, so after RestrictFolderByDate every caller sees only the matching
		/// items.
		/// </summary>
		public int GetCount()
		{
			try
			{
				// A failed COM call is an error, not an empty folder.
				int count = queryItems.Count;
				return count;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting count of items",err);
				throw err;
			}
		}
		/// <summary>
		/// The index is 1-based, like Outlook collections: 0, negative numbers or anything above
		/// the count give null. An item of another class also gives null instead of being skipped.
		/// Unlike the cursor methods, the wrapper is given defaultItemType rather than the item's
		/// own runtime class.
		/// </summary>
		public OutlookItem GetItem(int index)
		{
			// check for existing index
			if((index < 1)||(GetCount() < index))
				return null;
			try
			{
				object item = queryItems[index];
				if(item == null)
				{
					return null;
				}
				// check if we have a valid item otherwise just return
				if(!this.IsValidType(item))
				{
					return null;
				}
				// set the type for the item
				Type realType = item.GetType();
				// cast to the right type
				item = Convert.ChangeType(item, realType);
				OutlookItem tempItem = new OutlookItem(item, defaultItemType, folder.StoreID);
				if(tempItem != null)
				{
					return tempItem;
				}
				return null;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Same range check as GetItem, but the COM item is returned as it is, with no class filter
		/// and no wrapper.
		/// </summary>
		public object GetRawOutlookItem(int index)
		{
			// check for existing index
			if((index < 1)||(GetCount() < index))
				return null;
			try
			{
				object item = queryItems[index];
				return item;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// The EntryID is read by member name through OutlookUtilityLibrary. Null comes back for an
		/// index out of range, an item of another class, or a failed read, so a null doesn't show
		/// which case happened.
		/// </summary>
		public string GetItemEntryId(int index)
		{
			// check for existing index
			if((index < 1)||(GetCount() < index))
				return null;
			try
			{
				object item = queryItems[index];
				if(item == null)
				{
					return null;
				}
				// check if we have a valid item otherwise just return
				if(!this.IsValidType(item))
				{
					return null;
				}
				string tempString;
				try
				{
					tempString = (string)OutlookUtilityLibrary.GetDataObjectMember(item, "EntryID");
				}
				catch
				{
					return null;
				}
				return tempString;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}

		}
		/// <summary>
		/// An empty query collection gives null rather than an empty list. Items of other classes,
		/// and items whose EntryID can't be read, are left out silently, so the list can be shorter
		/// than the count. The count is read again on each pass of the loop.
		/// </summary>
		public ArrayList GetAllEntryIds()
		{
			try
			{
				if(GetCount() == 0)
					return null;
				ArrayList entryList = new ArrayList();
				for(int index = 1; index <= GetCount() ; index ++)
				{
					object item = queryItems[index];
					if(item != null)
					{
						// check if we have a valid item otherwise just return
						if(this.IsValidType(item))
						{
							try
							{
								entryList.Add((string)OutlookUtilityLibrary.GetDataObjectMember(item, "EntryID"));
							}
							catch
							{
							}
						}
					}
				}
				return entryList;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// lastSync moves to now before the query, so the next call starts where this one began.
		/// For example, a lastSync of 10:00 and a call at 10:05 query from 10:00 and leave lastSync
		/// at 10:05. The stored count is then brought up to date, so the count comparisons see the
		/// folder as in sync.
		/// </summary>
		public Queue GetLatestChanges()
		{
			// latest changes are a queue of OutlookEventItems
			try
			{
				DateTime incomingTime = lastSync;
				lastSync = DateTime.Now;
				Queue latestChanges = GetLatestChanges(incomingTime);
				folderItemsCount = this.GetCount();
				return latestChanges;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting latest changes",err);
				throw err;				
			}
		}
		/// <summary>
		/// Leaves lastSync and the stored count unchanged. The early exit uses the restricted
		/// count, but the date query runs on the unrestricted folder.Items. Items of other classes
		/// are released and skipped. New items are reported as Change, and deleted items can't
		/// appear. The queue returned is new and separate from changes.
		/// </summary>
		public Queue GetLatestChanges(DateTime lastSyncTime)
		{
			// latest changes are a queue of OutlookEventItems
			try
			{
				Queue outQueue = new Queue();
				// get the count from the outlook folder - if it is 0 we are done.
				if(GetCount() <= 0)
				{
					return outQueue;
				}
				string syncTimeString = lastSyncTime.ToString("MMMM dd, yyyy hh:mm tt");
				// This local shadows the folderItems field, so releasing it below leaves the field
				// untouched.
				Items folderItems = folder.Items.Restrict("[LastModificationTime] >= '" + syncTimeString + "'");
				// process the change items and produce and OutlookItemsEventArgs
				if((folderItems != null) && (folderItems.Count > 0))
				{
					for(int index = 1; index <= folderItems.Count; index ++)
					{
						object tempItem = folderItems[index];
						if(tempItem != null)
						{
							if(!this.IsValidType(tempItem))
							{
								OutlookUtilityLibrary.ReleaseComObject(tempItem);
								tempItem = null;
								continue;
							}
							// otherwise cast and continue
							OutlookItemsEventArgs tempOutlookItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, tempItem, OutlookChangeType.Change);
							outQueue.Enqueue(tempOutlookItem);
						}
					}
					// unrestrict the query
					if(folderItems != null)
					{
						OutlookUtilityLibrary.ReleaseComObject(folderItems);
					}
					folderItems = null;

					// return the queue
					return outQueue;
				}
				return outQueue;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting latest changes",err);
				throw err;				
			}
		}
		/// <summary>
		/// Runs the same query as GetLatestChanges(DateTime) but appends to the shared changes
		/// queue under its lock, so StartWatchingEvents must come first. lastSync isn't moved here;
		/// GetPendingChanges does that before calling it.
		/// </summary>
		public void PostLatestChanges(DateTime lastSyncTime)
		{
			try
			{
				// get the count from the outlook folder - if it is 0 we are done.
				if(GetCount() <= 0)
				{
					return;
				}
				string syncTimeString = lastSyncTime.ToString("MMMM dd, yyyy hh:mm tt");
				Items folderItems = folder.Items.Restrict("[LastModificationTime] >= '" + syncTimeString + "'");
				// process the change items and produce and OutlookItemsEventArgs
				if((folderItems != null) && (folderItems.Count > 0))
				{
					for(int index = 1; index <= folderItems.Count; index ++)
					{
						object tempItem = folderItems[index];
						if(tempItem != null)
						{
							if(!this.IsValidType(tempItem))
							{
								OutlookUtilityLibrary.ReleaseComObject(tempItem);
								tempItem = null;
								continue;
							}
							OutlookItemsEventArgs tempOutlookItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, tempItem, OutlookChangeType.Change);
							lock(changes.SyncRoot)
							{
								changes.Enqueue(tempOutlookItem);
							}
						}
					}
					// unrestrict the query
					if(folderItems != null)
					{
						OutlookUtilityLibrary.ReleaseComObject(folderItems);
					}
					folderItems = null;
					return;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// The zero check counts the restricted collection, while itemIndex indexes the
		/// unrestricted folder.Items; the index isn't checked against either count here. Items of
		/// other classes are ignored without queuing, and a queued item is marked Change.
		/// </summary>
		public void PostItemToChanges(int itemIndex)
		{
			try
			{
				// get the count from the outlook folder - if it is 0 we are done.
				if(GetCount() <= 0)
				{
					return;
				}
				object tempItem = folder.Items[itemIndex];
				if(tempItem == null)
				{
					return;
				}
				// check if we have a valid item otherwise just return
				if(!this.IsValidType(tempItem))
				{
					return;
				}
				OutlookItemsEventArgs tempOutlookItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, tempItem, OutlookChangeType.Change);
				lock(changes.SyncRoot)
				{
					changes.Enqueue(tempOutlookItem);
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting next item from folder",err);
				throw err;
			}
		}
		/// <summary>
		/// Sets both values as given; unlike SetFolderItemCount, a negative count is accepted here.
		/// </summary>
		public void SetFolderSynced(int itemCount, DateTime lastSyncTime)
		{
			try
			{
				folderItemsCount = itemCount;
				lastSync = lastSyncTime;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error setting folder synced",err);
				throw err;
			}
		}
		/// <summary>
		/// Records the current count of the query collection and the present time.
		/// </summary>
		public void SetFolderSynced()
		{
			// get the different and set the folder on it's way
			try
			{
				SetFolderSynced(this.GetCount(), System.DateTime.Now);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error setting folder in sync",err);
				throw err;
			}
		}
		/// <summary>
		/// Null when there are no subfolders. Outlook's 1-based Folders map to the 0-based array,
		/// so subfolder 1 goes to slot 0.
		/// </summary>
		public string[] GetSubFolderNames()
		{
			try
			{
				// get the subfolder array
				if(folder.Folders.Count == 0)
					return null;
				string[] subFolders = new string[folder.Folders.Count];
				// put the names into it's respective holder
				for(int index = 1; index <= folder.Folders.Count; index ++)
				{
					subFolders[index-1] = folder.Folders[index].Name;
				}
				return subFolders;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folder names",err);
				throw err;
			}
		}
		/// <summary>
		/// Walks up through Parent, putting each name in front with a backslash, so a folder Inbox
		/// under a folder Mailbox gives "Mailbox\Inbox". The walk ends when a parent is null or the
		/// cast to MAPIFolder throws, and the path built so far is returned.
		/// </summary>
		public string GetPath()
		{
			try
			{
				object thisParent = folder.Parent;
				string tempPath = folder.Name;
				while(thisParent != null)
				{
					try
					{
						MAPIFolder thisFolder = (MAPIFolder)thisParent;
						
						if(thisFolder != null)
						{
							tempPath = thisFolder.Name + "\\" + tempPath;
							thisParent = thisFolder.Parent;
						}
						else
						{
							thisParent = null;
						}
					}
					catch
					{
						return tempPath;
					}
				}
				return tempPath;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting path for folder", err);
				throw err;
			}
		}
		/// <summary>
		/// Returns null only when the mode isn't Fast, FullStart or Full and the queue was never
		/// created. Otherwise lastSync moves to now in every case, and the date query runs always
		/// in the full modes but only on a count difference in other modes. The queue is then moved
		/// into a new one under its lock, leaving changes empty.
		/// </summary>
		public Queue GetPendingChanges()
		{
			// return changes
			try
			{
				// if we are syncing everything then default the queue
				if((syncMode == OutlookSynchronizationMode.Fast) ||
					(syncMode == OutlookSynchronizationMode.FullStart) ||
					(syncMode == OutlookSynchronizationMode.Full) ||
					(changes != null))
				{

					DateTime incomingTime = lastSync;
					lastSync = System.DateTime.Now;
					if((syncMode == OutlookSynchronizationMode.Fast) ||
						(syncMode == OutlookSynchronizationMode.FullStart) ||
						(syncMode == OutlookSynchronizationMode.Full))
					{
						PostLatestChanges(incomingTime);
					}
					else
					{
						// For example, a stored count of 10 and a live count of 12 queue the items
						// changed since the last sync, and the stored count becomes 12.
						if(folderItemsCount != this.GetCount())
						{
							PostLatestChanges(incomingTime);
							folderItemsCount = this.GetCount();
						}
					}
					// In the full modes this lock needs the queue that StartWatchingEvents
					// creates.
					lock(changes.SyncRoot)
					{
						Queue tempQueue = new Queue(changes.Count);
						while(changes.Count>0)
						{
							tempQueue.Enqueue(changes.Dequeue());
						}
						return tempQueue;
					}
				}
				return null;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting pending changes from folder queue",err);
				throw err;
			}
		}
		/// <summary>
		/// Reading Count is used as a probe; any failure gives false. A failure whose message
		/// starts with the RPC-unavailable text is not logged.
		/// </summary>
		public bool IsValid()
		{
			try
			{
				int checkCount = queryItems.Count;
				return true;
			}
			catch(Exception err)
			{
				if(!err.Message.StartsWith("The RPC server is unavailable"))
				{
					ExceptionHandler.HandleMethodException("Error checking valid state",err);
				}
				return false;
			}
		}
		/// <summary>
		/// Each field is filled in its own try, so one failed COM read leaves only that field at
		/// its default. The path falls back to the folder name.
		/// </summary>
		public OutlookFolderInfo GetFolderInfo()
		{
			try
			{
				OutlookFolderInfo returnValues = new OutlookFolderInfo();
				try
				{
					returnValues.DefaultItemType = defaultItemType.ToString();
				}
				catch{}
				try
				{
					returnValues.EntryId = folder.EntryID;
				}
				catch{}
				try
				{
					returnValues.StoreId = folder.StoreID;
				}
				catch{}
				try
				{
					returnValues.FolderName = folder.Name;
				}
				catch{}
				try
				{
					returnValues.ItemCount = folderItemsCount;
				}
				catch{}
				try
				{
					returnValues.LastSync = lastSync;
				}
				catch{}
				try
				{
					returnValues.SubFolderCount = folder.Folders.Count;
				}
				catch{}
				try
				{
					returnValues.FolderPath = GetPath();
				}
				catch
				{
					returnValues.FolderPath = folder.Name;
				}
				return returnValues;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting folder info for folder", err);
				throw err;
			}
		}

		// internal methods
		internal string GetDefaultItemTypeString()
		{
			// Maps the six handled OlItemType values to the names RestrictFolderByDate switches
			// on; any other kind gives null.
			try
			{
				switch(folder.DefaultItemType)
				{
					case OlItemType.olAppointmentItem:
						return "AppointmentItem";
					case OlItemType.olContactItem:
						return "ContactItem";
					case OlItemType.olJournalItem:
						return "JournalItem";
					case OlItemType.olMailItem:
						return "MailItem";
					case OlItemType.olNoteItem:
						return "NoteItem";
					case OlItemType.olTaskItem:
						return "TaskItem";
					default:
						return null;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting string default item type", err);
				throw err;
			}
		}
		internal void SetFolderItemCount(int itemCount)
		{
			try
			{
				// A negative count is ignored and the stored value is kept.
				if(itemCount >= 0)
				{
					folderItemsCount = itemCount;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error setting folder item count", err);
				throw err;
			}
		}
		internal void SetFolderLastSyncDateTime(DateTime lastSynced)
		{
			try
			{
				lastSync = lastSynced;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error setting folder last sync date time", err);
				throw err;
			}
		}

		// private methods
		private Type GetTypeFromDefaultType(OlItemType oItemType)
		{
			// Creates a new item of the given kind through the folder's Application only to read
			// its runtime class. The casts only check that the class matches, and a mismatch
			// throws and is logged. Both the item and the Application object are released before
			// returning, and the item isn't saved here.
			try
			{
				Microsoft.Office.Interop.Outlook.Application newApplication = folder.Application;
				object newOutlookItem = newApplication.CreateItem(oItemType);
				switch(oItemType)
				{
					case OlItemType.olAppointmentItem:
					{
						newOutlookItem = (AppointmentItemClass)newOutlookItem;
						break;
					}
					case OlItemType.olContactItem:
					{
						newOutlookItem = (ContactItemClass)newOutlookItem;
						break;
					}
					case OlItemType.olJournalItem:
					{
						newOutlookItem = (JournalItemClass)newOutlookItem;
						break;
					}
					case OlItemType.olMailItem:
					{
						newOutlookItem = (MailItemClass)newOutlookItem;
						break;
					}
					case OlItemType.olNoteItem:
					{
						newOutlookItem = (NoteItemClass)newOutlookItem;
						break;
					}
					case OlItemType.olTaskItem:
					{
						newOutlookItem = (TaskItemClass)newOutlookItem;
						break;
					}
				}
				Type returnType;
				if(newOutlookItem == null)
				{
					returnType = null;
				}
				else
				{
					returnType = newOutlookItem.GetType();
				}
				// release the COM objects
				OutlookUtilityLibrary.ReleaseComObject(newApplication);
				newApplication = null;
				OutlookUtilityLibrary.ReleaseComObject(newOutlookItem);
				newOutlookItem = null;

				// return the type
				return returnType;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting item type from object",err);
				throw err;
			}
		}
		private bool IsValidType(object item)
		{
			// Compares the full runtime type name, so only the six *ItemClass wrapper classes
			// listed are accepted and any other object is rejected.
			try
			{
				if(item == null)
					return false;
				switch(item.GetType().ToString())
				{
					case "Microsoft.Office.Interop.Outlook.AppointmentItemClass":
					case "Microsoft.Office.Interop.Outlook.ContactItemClass":
					case "Microsoft.Office.Interop.Outlook.JournalItemClass":
					case "Microsoft.Office.Interop.Outlook.MailItemClass":
					case "Microsoft.Office.Interop.Outlook.NoteItemClass":
					case "Microsoft.Office.Interop.Outlook.TaskItemClass":
						return true;
					default:
						return false;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error checking if this is a valid type",err);
				throw err;
			}
		}
		private Type GetItemDefaultType()
		{
			// return the type
			try
			{
				// Reads the first item of the unrestricted folder. An empty folder or a kind
				// outside the six gives null, and a first item whose class doesn't match the
				// folder's kind makes the cast throw.
				object item = folder.Items.GetFirst();
				if(item == null)
				{
					return null;
				}
				switch(folder.DefaultItemType)
				{
					case OlItemType.olAppointmentItem:
					{
						item = (AppointmentItemClass)item;
						break;
					}
					case OlItemType.olContactItem:
					{
						item = (ContactItemClass)item;
						break;
					}
					case OlItemType.olJournalItem:
					{
						item = (JournalItemClass)item;
						break;
					}
					case OlItemType.olMailItem:
					{
						item = (MailItemClass)item;
						break;
					}
					case OlItemType.olNoteItem:
					{
						item = (NoteItemClass)item;
						break;
					}
					case OlItemType.olTaskItem:
					{
						item = (TaskItemClass)item;
						break;
					}
					default:
					{
						item = null;
						break;
					}
				}
				if(item == null)
				{
					return null;
				}
				return item.GetType();
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting default type",err);
				throw err;
			}
		}
		private object CastItemToDefaultType(object outlookItem)
		{
			// When GetItemDefaultType gives null, Convert.ChangeType throws, and the exception is
			// logged and rethrown.
			try
			{
				Type returnType = GetItemDefaultType();
				return Convert.ChangeType(outlookItem, returnType);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error casting item to default type",err);
				throw err;
			}
		}
		private DataTable GetFolderSchema()
		{
			try
			{
				// The empty check counts the query collection, but the sample item below is item 1
				// of the unrestricted folder.
				if(GetCount() == 0)
					return null;
				// instantiate the datatable
				if(folderTable == null)
					folderTable = new DataTable();
				else
					folderTable.Clear();
				// get by the application type
				object item = folder.Items[1];
				// switch on and create a class instance
				switch(folder.DefaultItemType)
				{
					case OlItemType.olAppointmentItem:
					{
						item = (AppointmentItemClass)item;
						break;
					}
					case OlItemType.olContactItem:
					{
						item = (ContactItemClass)item;
						break;
					}
					case OlItemType.olJournalItem:
					{
						item = (JournalItemClass)item;
						break;
					}
					case OlItemType.olMailItem:
					{
						item = (MailItemClass)item;
						break;
					}
					case OlItemType.olNoteItem:
					{
						item = (NoteItemClass)item;
						break;
					}
					case OlItemType.olTaskItem:
					{
						item = (TaskItemClass)item;
						break;
					}
					default:
					{
						item = null;
						break;
					}
				}
				// if the item instance is null then return null
				if(item == null)
					return null;

				// otherwise get the type  of the outlook item
				Type itemType = item.GetType();
				// get the property collection
				PropertyInfo[] propInfo = itemType.GetProperties();
				// One column per public property: types whose name contains "System." are kept,
				// except System.Object, and Outlook Ol enums become int columns. For example,
				// System.String and System.DateTime stay as they are, and
				// Microsoft.Office.Interop.Outlook.OlImportance becomes an int column. Properties
				// of any other type get no column.
				for(int index = 0; index < propInfo.GetLength(0); index ++)
				{
					bool addProp = false;
					// get the property name
					string propName = propInfo[index].Name;
					// get the property type
					Type propType = propInfo[index].PropertyType;
					// check if it is a valid type
					if((propType.ToString().IndexOf("System.") >= 0) && (propType.ToString().IndexOf("System.Object") == -1))
					{
						addProp = true;
					}
						// otherwise see if it is one of our valid Outlook Enumerations
					else if(propType.ToString().IndexOf("Microsoft.Office.Interop.Outlook.Ol") >= 0)
					{
						// if it is then convert to intenum
						propType = (new int()).GetType();
						addProp = true;
					}
					// now add this item to the collection
					if(addProp)
					{
						DataColumn newColumn = new DataColumn(propName, propType);
						folderTable.Columns.Add(newColumn);
					}
				}
				// return the table
				return folderTable;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting data table for folder",err);
				throw err;
			}
		}

		// event methods
		private void OnOutlookItemAdd(object Item)
		{
			// Raising the stored count along with queuing the Add keeps the new item from also
			// showing up as a count difference. Needs the queue from StartWatchingEvents.
			try
			{
				OutlookItemsEventArgs eventItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, Item, OutlookChangeType.Add);
				folderItemsCount ++;
				lock(changes.SyncRoot)
				{
					changes.Enqueue(eventItem);
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing on outlook item add", err);
				throw err;
			}
		}
		private void OnOutlookItemChange(object Item)
		{
			// Queues the item as Change under the queue lock; needs the queue from
			// StartWatchingEvents.
			try
			{
				OutlookItemsEventArgs eventItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, Item, OutlookChangeType.Change);
				lock(changes.SyncRoot)
				{
					changes.Enqueue(eventItem);
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing on outlook item change", err);
				throw err;
			}
		}

		/// <summary>
		/// Only a recount is possible here, and it counts the query collection.
		/// </summary>
		private void OnOutlookItemRemove()
		{
			try
			{
				// this is a weakness in the architecture of the outlook items class - no parameter for what is being taken
				// out of the folder therefore.
				this.folderItemsCount = this.GetCount();
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing on outlook item change", err);
				throw err;
			}
		}

		/// <summary>
		/// Unlike the other date queries, this one doesn't filter by IsValidType: every non-null
		/// item that matches is queued as Change. An item that fails to read is skipped and the
		/// loop goes on.
		/// </summary>
		private void TimerElapsed(object sender, ElapsedEventArgs e)
		{
			// perform an in thread sync of the folder items
			try
			{
				if(timerLocked == false)
				{
					timerLocked = true;
					// The text is taken from the previous lastSync before it is replaced, so each
					// tick covers the time from the last sync or tick up to now.
					string syncTimeString = lastSync.ToString("MMMM dd, yyyy hh:mm tt");
					lastSync = System.DateTime.Now;
					// The format string keeps no seconds, so ">=" also takes an item changed in
					// the same minute as the last sync, as the other date queries do.
					Items folderItems = folder.Items.Restrict("[LastModificationTime] >= '" + syncTimeString + "'");
					if(folderItems != null)
					{
						// The count is read once, so items that start to match during the loop
						// aren't reached by this tick.
						for(int index = 1, totalCount = folderItems.Count; index <= totalCount; index ++)
						{
							lock(changes.SyncRoot)
							{
								try
								{
									object tempItem = folderItems[index];
									if(tempItem != null)
									{
										OutlookItemsEventArgs tempOutlookItem = new OutlookItemsEventArgs(folder.Name, folder.EntryID, folder.StoreID, tempItem, OutlookChangeType.Change);
										changes.Enqueue(tempOutlookItem);
									}
								}
								catch
								{
									continue;
								}
							}
						}
					}
					// free the com object
					if(folderItems != null)
					{
						OutlookUtilityLibrary.ReleaseComObject(folderItems);
					}
					folderItems = null;
					timerLocked = false;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing check items timer", err);
				throw err;
			}
		}
	}
}
