/*
 * Reads chosen Outlook folders row by row through OutlookReader, turns each row into a
 * MetaDataItem, and files it through MetaDataManager under attribute indexes and folders: a top
 * Outlook Items folder, a shared year/month/day calendar tree, one folder per contact and one per
 * mail sender. Scan pauses a listener service, raises progress events and hands the folders to
 * ScanFolders. ScanFolders puts contact folders first, then Inbox, then Sent Items, because mail
 * filing looks senders and recipients up in contactList. ScanItems picks a per-type loop from each
 * folder's item type. Instance tables carry state between folders, and Scan reports ordinary
 * failures through ThreadError instead of throwing.
 */
using System;
using System.Data;
using MetaDataExceptionManagement;
using MetaDataServices;
using OutlookLibraries;
using System.Collections;
using MetaUtility = MetaDataServices.MetaUtilityLibrary;

namespace OutlookScannerLibraries
{
	/// <summary>
	/// Per-scan tables live in instance fields. Scan recreates dateList and ScanFolders recreates
	/// unassignedEmailList and currentUserHash, but contactList is created only by the
	/// constructors, so a second Scan on the same instance still sees the contacts gathered by the
	/// first.
	/// </summary>
	public class OutlookScanner
	{
		#region Static Internal Data Structures

		// Nested/Private Custom Definitions
		public class OutlookScannerFolder
		{
			/// <summary>
			/// FolderPath, EntryId and StoreId must all be set before scanning, or the scan fails.
			/// The text after the last backslash of FolderPath becomes the folder's name and
			/// attribute, and a path ending in Inbox or Sent Items decides scan order. ItemCount is
			/// overwritten with the reader's row count when the folder has rows.
			/// </summary>
			public string FolderPath;
			public string EntryId;
			public string StoreId;
			public int ItemCount;
			public DateTime LastSynced;
			/// <summary>
			/// Set by ScanFolders only when the scanner was built with a restriction date: true for
			/// mail, appointment and journal folders, false for the rest. Without a restriction
			/// date ScanFolder ignores this flag.
			/// </summary>
			public bool RestrictByDate;
			public OutlookSynchronizationMode SynchronizationMode;
			
			/// <summary>
			/// Leaves the three identifiers null, so a folder built this way must be filled in
			/// before it is passed to a scanner.
			/// </summary>
			public OutlookScannerFolder()
			{
				try
				{
					FolderPath = null;
					EntryId = null;
					StoreId = null;
					ItemCount = 0;
					LastSynced = DateTime.Now;
					RestrictByDate = false;
					SynchronizationMode = OutlookSynchronizationMode.Regular;
				}
				catch(Exception exc)
				{
					ExceptionHandler.HandleMethodException("Error with outlook scanner folder constructor",exc);
					throw exc;
				}
			}
		}
		#endregion


		#region Static Internal data/definitions
		/// <summary>
		/// MAPI recipient type codes compared with a recipient row's Type column. TO recipients are
		/// always considered; CC and BCC only when IncludeAllToCCBcc is set.
		/// </summary>
		private const int MAPI_TO = 1;
		private const int MAPI_CC = 2;
		private const int MAPI_BCC = 3;

		private OutlookScannerFolder[] folderList;
		private OutlookConnection outlookConn;
		/// <summary>
		/// Maps an upper-case year string, or NO DATE, to its DateFolderObject. Each Scan recreates
		/// it and every folder shares it, so items of all types fall into one year/month/day tree.
		/// </summary>
		private Hashtable dateList = null;
		/// <summary>
		/// Maps upper-case contact names and upper-case e-mail addresses to OutlookContact values,
		/// so one contact can sit under two keys. ScanContactItems fills it and mail scanning reads
		/// it to route messages into contact folders, which is why contact folders are scanned
		/// first.
		/// </summary>
		private Hashtable contactList = null;
		/// <summary>
		/// Maps an upper-case address to a table of index id to MetaDataAttrIndex, for mail indexes
		/// built when only an address was known for a sender or recipient. AssignToRecipient later
		/// adds a person attribute to those indexes and removes the entry.
		/// </summary>
		private Hashtable unassignedEmailList = null;
		private bool onlyContactMailItems = false;
		private bool includeAllAddresses = false;
		private bool includeAttachments = true;
		private OutlookScanMode scanMode = OutlookScanMode.Normal;
		/// <summary>
		/// Demo limits: demoItemLimit caps mail items over the whole scan, while
		/// demoFolderItemLimit caps rows per folder and, for mail, the number of distinct sender
		/// keys.
		/// </summary>
		private int demoItemLimit = 50;
		private int demoFolderItemLimit = 25;
		private MetaDataManager dataMgr;
		/// <summary>
		/// Number of mail rows with a sender name processed during this Scan, across all mail
		/// folders. Demo mode compares it with demoItemLimit, and AbortScan reports it.
		/// </summary>
		private int itemCount;
		/// <summary>
		/// Attribute of the folder named exactly Contacts, captured by ScanItems. If no such folder
		/// was scanned, ScanMailItems creates one the first time a sender matches a contact.
		/// </summary>
		private MetaDataAttr contactAttr;
		/// <summary>
		/// Set only by the constructors that take a date. Together with a folder's RestrictByDate
		/// it makes ScanFolder open a date-restricted reader.
		/// </summary>
		private bool restrictDate = false;
		private DateTime restrictionDate = DateTime.Now;
		/// <summary>
		/// Addresses and names of the current Outlook user, filled at the start of ScanFolders.
		/// Lookups use lower-case keys; a match marks mail as sent by the user and drops that
		/// person as a recipient.
		/// </summary>
		private Hashtable currentUserHash;

		#endregion


		#region Outlook Scanner Properties

		/// <summary>
		/// Returns 0 after Dispose, which clears the folder array.
		/// </summary>
		public int NumberOfFoldersToScan
		{
			get
			{
				if(folderList==null)
				{
					return 0;
				}
				else
				{
					return folderList.GetLength(0);
				}
			}
		}

		/// <summary>
		/// Per-folder cap for demo scans. The loops count a row and then stop once the count
		/// exceeds the cap, so a cap of 25 reads 26 rows. The contact loop instead stops when
		/// contactList holds more than twice the cap.
		/// </summary>
		public int DemoFolderItemLimit
		{
			get
			{
				return demoFolderItemLimit;
			}
			set
			{
				demoFolderItemLimit = value;
			}
		}

		/// <summary>
		/// Cap on total mail items in demo mode. A mail folder is skipped outright when earlier
		/// folders already pushed itemCount past it, and the mail loop stops once itemCount exceeds
		/// it.
		/// </summary>
		public int DemoItemLimit
		{
			get
			{
				return demoItemLimit;
			}
			set
			{
				demoItemLimit = value;
			}
		}

		/// <summary>
		/// Demo reads each folder from its last row backward and applies the demo limits. Quick
		/// reports an estimated total at scan start instead of counting items. The constructors
		/// taking a date set Quick.
		/// </summary>
		public OutlookScanMode ScanMode
		{
			get
			{
				return scanMode;
			}
			set
			{
				scanMode = value;
			}
		}

		/// <summary>
		/// When true, the sender pass files a mail item under the date tree and a sender index only
		/// if the sender resolves to a known contact; a recipient that is read and resolves to a
		/// contact can still file it.
		/// </summary>
		public bool OnlyScanContactMailItems
		{
			get
			{
				return onlyContactMailItems;
			}
			set
			{
				onlyContactMailItems = value;
			}
		}

		/// <summary>
		/// Enables CC and BCC recipients and makes recipient rows be read for every mail item, not
		/// only for sent-items folders and mail sent by the current user.
		/// </summary>
		public bool IncludeAllToCCBcc
		{
			get
			{
				return includeAllAddresses;
			}
			set
			{
				includeAllAddresses = value;
			}
		}

		/// <summary>
		/// Also selects the mail column list, so it must be set before Scan. When false, no
		/// attachment rows are read and no attachment items are created.
		/// </summary>
		public bool IncludeAttachments
		{
			get
			{
				return includeAttachments;
			}
			set
			{
				includeAttachments = value;
			}
		}
		#endregion


		#region Outlook Scanner Events
		// Declare the event handler types
		public delegate void OutlookScanStartHandler(Object sender, OutlookScanStartArgs e);
		public delegate void OutlookItemScanStartHandler(Object sender, OutlookItemScanStartArgs e);
		public delegate void OutlookFolderScanStartHandler(Object sender, OutlookFolderScanStartArgs e);
		public delegate void OutlookFolderScanFinishHandler(Object sender, OutlookFolderScanFinishArgs e);
		public delegate void OutlookFinishedScanHandler(Object sender, OutlookFinishedScanArgs e);
		public delegate void OutlookDatabaseInsertHandler(Object sender, EventArgs e);

		// Event delegates
		public event OutlookScanStartHandler OutlookScanStart;
		/// <summary>
		/// Raised synchronously on the scanning thread: OutlookScanStart once; then per folder
		/// OutlookFolderScanStart, OutlookItemScanStart per processed row (never for notes, and for
		/// mail only when a sender name exists), and OutlookFolderScanFinish; then
		/// OutlookDatabaseInsert before the manager is flushed, and OutlookFinishedScan last or on
		/// abort. ThreadError reports a failed Scan or Dispose.
		/// </summary>
		public event OutlookItemScanStartHandler OutlookItemScanStart;
		public event OutlookFolderScanStartHandler OutlookFolderScanStart;
		public event OutlookFolderScanFinishHandler OutlookFolderScanFinish;
		public event OutlookFinishedScanHandler OutlookFinishedScan;
		public event OutlookDatabaseInsertHandler OutlookDatabaseInsert;
		public event ThreadErrorHandler ThreadError;
		#endregion


		#region Custom Outlook Scan Event Args
		public class OutlookItemScanStartArgs:EventArgs
		{			
			private string itemName;
			
			public OutlookItemScanStartArgs(string name)
			{
				try
				{
					itemName=name;
				}
				catch(Exception exc)
				{
					throw new ApplicationException("Error creating outlook item scan args", exc);
				}
			}

			public string ItemName
			{
				get
				{
					return itemName;
				}
			}
		}

		public class OutlookScanStartArgs:EventArgs
		{		
			private int totalCount;
			/// <summary>
			/// TotalItemCount is the sum of the folders' item counts, except in Quick mode, where
			/// Scan passes the number of folders times 10000.
			/// </summary>
			public OutlookScanStartArgs(int itemCount)
			{
				try
				{
					totalCount = itemCount;
				}
				catch(Exception ex)
				{
					throw new ApplicationException("Error creating outlook item scan args", ex);
				}
			}

			public int TotalItemCount
			{
				get
				{
					return totalCount;
				}
			}
		}

		public class OutlookFolderScanStartArgs:EventArgs
		{
			private string folderName;
			private int itemCount;

			/// <summary>
			/// itemsProcessed receives the reader's row count before any row is scanned, so
			/// ItemCount is the number of rows found, not the number of rows added.
			/// </summary>
			public OutlookFolderScanStartArgs(string fldrName, int itemsProcessed)
			{
				try
				{
					folderName=fldrName;
					itemCount=itemsProcessed;
				}
				catch(Exception exc)
				{
					throw new ApplicationException("Error creating new folder scan start args", exc);
				}
			}

			public string FolderName
			{
				get
				{
					return folderName;
				}
			}

			public int ItemCount
			{
				get
				{
					return itemCount;
				}
			}

		}

		public class OutlookFolderScanFinishArgs:EventArgs
		{
			private string folderName;
			private int itemCount;
		
			/// <summary>
			/// itemsProcessed is what ScanItems returned: rows visited for mail, rows attached for
			/// contacts, date assignments for appointments, journal, notes and tasks, and 0 for an
			/// empty or unrecognized folder.
			/// </summary>
			public OutlookFolderScanFinishArgs(string fldrName, int itemsProcessed)
			{
				try
				{
					folderName=fldrName;
					itemCount=itemsProcessed;
				}
				catch(Exception exc)
				{
					throw new ApplicationException("Error creating new folder scan finish args", exc);
				}
			}

			public string FolderName
			{
				get
				{
					return folderName;
				}
			}

			public int AddedItemCount
			{
				get
				{
					return itemCount;
				}
			}
		}

		public class OutlookFinishedScanArgs:EventArgs
		{			
			private int itemProcessedCount;

			/// <summary>
			/// Scan passes the scanned total times 10000, while AbortScan passes the raw itemCount
			/// field.
			/// </summary>
			public OutlookFinishedScanArgs(int itemsProcessed)
			{
				itemProcessedCount=itemsProcessed;
			}

			public int FilesProcessed
			{
				get
				{
					return itemProcessedCount;
				}
			}
		}
		#endregion


		#region Outlook Scanner Constructor
		/// <summary>
		/// Delegates to the array constructor with a one-element array. A null folder therefore
		/// passes the array checks and only fails later, when Scan reads its fields.
		/// </summary>
		public OutlookScanner(OutlookConnection outlookConnection, MetaDataManager dataManager, OutlookScannerFolder folderToScan)
			:this(outlookConnection, dataManager, new OutlookScannerFolder[] {folderToScan})
		{
		}

		public OutlookScanner(OutlookConnection outlookConnection, MetaDataManager dataManager, OutlookScannerFolder[] foldersToScan)
		{
			try
			{
				// The checks run in this order, so an empty folder array is reported before a
				// missing manager or connection. Each failure is logged through ExceptionHandler
				// and then rethrown.
				if((foldersToScan==null)||(foldersToScan.Length==0))
				{
					throw new ArgumentNullException("Null list of folders passed to OutlookScanner");
				}
				else if(dataManager==null)
				{
					throw new ArgumentNullException("Null data manager passed to OutlookScanner");
				}
				else if(outlookConnection==null)
				{
					throw new ArgumentNullException("Null outlook connection passed to OutlookScanner");
				}
				else
				{
					dataMgr = dataManager;
					folderList = foldersToScan;
					outlookConn = outlookConnection;
					contactList = new Hashtable();
					restrictDate = false;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating outlook scanner", exc);
				throw exc;
			}
		}

		public OutlookScanner(OutlookConnection outlookConnection, MetaDataManager dataManager, OutlookScannerFolder folderToScan, DateTime restrictScan)
			:this(outlookConnection, dataManager, new OutlookScannerFolder[] {folderToScan}, restrictScan)
		{
		}

		/// <summary>
		/// Same checks as the unrestricted constructor. It also switches to Quick mode and turns on
		/// the date restriction that ScanFolders later applies to mail, appointment and journal
		/// folders.
		/// </summary>
		public OutlookScanner(OutlookConnection outlookConnection, MetaDataManager dataManager, OutlookScannerFolder[] foldersToScan, DateTime restrictScan)
		{
			try
			{
				if((foldersToScan==null)||(foldersToScan.Length==0))
				{
					throw new ArgumentNullException("Null list of folders passed to OutlookScanner");
				}
				else if(dataManager==null)
				{
					throw new ArgumentNullException("Null data manager passed to OutlookScanner");
				}
				else if(outlookConnection==null)
				{
					throw new ArgumentNullException("Null outlook connection passed to OutlookScanner");
				}
				else
				{
					dataMgr = dataManager;
					folderList = foldersToScan;
					outlookConn = outlookConnection;
					contactList = new Hashtable();
					restrictDate = true;
					restrictionDate = restrictScan;
					scanMode = OutlookScanMode.Quick;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating outlook scanner", exc);
				throw exc;
			}
		}
		#endregion


		#region Outlook Scanner Public Methods
		/// <summary>
		/// Runs one full scan on the calling thread. Ordinary exceptions are logged and reported
		/// through ThreadError instead of propagating. A thread abort raises OutlookFinishedScan
		/// with the partial count.
		/// </summary>
		public void Scan()
		{
			try
			{
				itemCount = 0; // used for number of results retrieved (results found with some filters will be processed more than once)
				dateList = new Hashtable();
				MetaDataServices.MetaDataServiceController service = new MetaDataServices.MetaDataServiceController();

				try
				{
					service.ServiceName = "Jalrolio Outlook Listener";
					// The service is stopped only when it starts automatically, is running and can
					// stop. The code then waits up to five minutes for it to report Stopped.
					if(service.StartMode == System.ServiceProcess.ServiceStartMode.Automatic
						&& service.ServiceName != null
						&& service.CanStop
						&& service.Status == System.ServiceProcess.ServiceControllerStatus.Running)
					{
						service.Stop();
						service.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, new TimeSpan(0,0,5,0,0));
					}
				}
				catch (Exception exc)
				{
					// A stopping failure is tolerated only when the service controller throws
					// NotImplementedException or reports that the service is not found on this
					// computer. Any other error ends the scan through the outer handler.
					if (!(exc is NotImplementedException) && !exc.Message.StartsWith("Service Jalrolio Outlook Listener was not found on computer"))
					{
						ExceptionHandler.HandleMethodException("Error stopping Jalrolio Outlook Listener service", exc);
						throw exc;
					}
				}
				
				if(OutlookScanStart!=null)
				{
					// Quick mode skips counting and reports the number of folders times 10000 as
					// the expected total. The other modes ask the connection for each folder's
					// count, which takes one call per folder.
					if(scanMode==OutlookScanMode.Quick)
					{
						OutlookScanStart(this, new OutlookScanStartArgs(folderList.GetLength(0) * 10000));
					}
					else
					{
						OutlookScanStart(this, new OutlookScanStartArgs(GetTotalItemCount(folderList)));
					}
				}

				
				int numItemsScanned = ScanFolders(folderList);

				// OutlookDatabaseInsert fires after all folders are scanned and before FlushAll is
				// called.
				if(OutlookDatabaseInsert!=null)
				{
					OutlookDatabaseInsert(this, EventArgs.Empty);
				}
				
				dataMgr.FlushAll();			
				
				//Restart Listener
				try
				{
					// The service is restarted only if it starts automatically and is currently
					// stopped, so an automatic service that was already stopped before the scan is
					// also started here.
					if(service.StartMode == System.ServiceProcess.ServiceStartMode.Automatic && service.ServiceName != null && service.Status == System.ServiceProcess.ServiceControllerStatus.Stopped)
					{
						service.Start();
					}
				}
				catch (Exception exc)
				{
					if (!(exc is NotImplementedException) && !exc.Message.StartsWith("Service Jalrolio Outlook Listener was not found on computer"))
					{
						ExceptionHandler.HandleMethodException("Error starting Jalrolio Outlook Listener service", exc);
						throw exc;
					}
				}

				if(OutlookFinishedScan!=null)
				{					
					OutlookFinishedScan(this, new OutlookFinishedScanArgs(numItemsScanned * 10000));
				}
			}
			catch(System.Threading.ThreadAbortException ex)
			{
				// The runtime raises ThreadAbortException again at the end of this catch block, so
				// the thread still ends after listeners learn how many mail items were processed.
				AbortScan(ex);
			}
			catch(Exception exc)
			{
				// Ordinary failures end here: they are logged and passed to ThreadError, and Scan
				// returns normally. On this path the service restart step above is not reached.
				HandleThreadError("Error processing Scan", exc);
			}
		}

		/// <summary>
		/// Closes the connection, ignoring any close error, and drops the folder list, the manager
		/// and the tables. A later Scan on this instance fails inside and is reported through
		/// ThreadError.
		/// </summary>
		public void Dispose()
		{
			try
			{	
				folderList=null;

				try
				{
					outlookConn.Close();
				}
				catch
				{
				}
				outlookConn=null;
				
				dataMgr=null;
				dateList=null;
				contactList=null;
				unassignedEmailList = null;
				currentUserHash = null;
			}
			catch(System.Threading.ThreadAbortException ex)
			{
				AbortScan(ex);
			}
			catch(Exception exc)
			{
				HandleThreadError("Error closing scanner", exc);
			}
		}
		#endregion


		#region Folder Scan Methods
		/// <summary>
		/// Builds the shared top-level folders, orders the scan folders and sums the counts
		/// ScanFolder returns. Throws for a null array; other failures are logged and rethrown to
		/// Scan.
		/// </summary>
		private int ScanFolders(OutlookScannerFolder[] folders)
		{	
			if(folders==null)
			{
				throw new ArgumentNullException("folders");
			}
			
			int rowCount = 0;
			
			try
			{
				unassignedEmailList = new Hashtable();

				// Attribute tables are keyed by upper-case attribute name throughout. This one
				// holds only the Outlook Items attribute, and each folder receives a clone of it
				// as its base list.
				Hashtable topFolderAttrList = new Hashtable();
				topFolderAttrList.Add("Outlook Items".ToUpper(),dataMgr.CreateAttr("Outlook Items", MetaDataAttr.AttrTypes.Folder, AttrIndexRelevance.Index));
				
				MetaDataAttrIndex topIndex = dataMgr.CreateIndex(topFolderAttrList, new ArrayList());
				MetaDataFolder topFolder = dataMgr.CreateFolder("Outlook Items", MetaDataFolderType.Outlook, topIndex);
				dataMgr.AttachFolderToRoot(topFolder);

				currentUserHash = outlookConn.GetAllCurrentUserAddresses();
				
				// DateFolderObject is a struct, so the copy passed down to each scan method shares
				// only the SubItems table and the referenced objects with this one. Year folders
				// registered in SubItems are therefore visible through every copy.
				DateFolderObject dateFolder = new DateFolderObject();
				dateFolder.DateValue = "Outlook Calendar";
				dateFolder.DateAttr = dataMgr.CreateAttr("Outlook Calendar",MetaDataAttr.AttrTypes.ContactsFolder,AttrIndexRelevance.Index);
				Hashtable dateFolderAttrList = (Hashtable)topFolderAttrList.Clone();
				dateFolderAttrList.Add(dateFolder.DateValue.ToUpper(), dateFolder.DateAttr);

				// The calendar's own index carries the top and calendar attributes, while the
				// folder node itself is created on the top index and attached under Outlook Items.
				dateFolder.DateIndex = dataMgr.CreateIndex(dateFolderAttrList, new ArrayList());
				dateFolder.DateFolder = dataMgr.CreateFolder("Outlook Calendar",MetaDataFolderType.Calendar, topIndex);
				dateFolder.SubItems = new Hashtable();
				dataMgr.AttachSubFolderToFolder(topFolder, dateFolder.DateFolder);

				// Reorders in place. Each contact folder moves to the front, the last folder whose
				// path ends in Inbox goes right after the contact folders, and the last ending in
				// Sent Items goes right after that. For Sent Items, Inbox, Tasks, Contacts the
				// loop yields Contacts, Sent Items, Inbox, Tasks with top 1 and middle 2, and the
				// two inserts then give Contacts, Inbox, Sent Items, Tasks.
				ArrayList orderedFolders = new ArrayList(folders);
				OutlookScannerFolder inboxFolder= null;
				OutlookScannerFolder sentFolder = null;
				int top=0;
				int middle=0;
				for(int i=0;i<orderedFolders.Count;i++)
				{
					OutlookScannerFolder scanFolder = (OutlookScannerFolder)orderedFolders[i];
					string folderType = outlookConn.GetDefaultFolderItemType(scanFolder.EntryId,scanFolder.StoreId);
					// With a restriction date, the flag is recomputed from the item type here,
					// overriding whatever the caller set. Without one, the caller's value is left
					// as it is, and ScanFolder ignores it.
					if(restrictDate)
					{
						switch(folderType)
						{
							case "MailItem":
							case "AppointmentItem":
							case "JournalItem":
								scanFolder.RestrictByDate=true;
								break;
							default:
								scanFolder.RestrictByDate=false;
								break;
						}
					}

					if("ContactItem".Equals(folderType))
					{
						// Moving the folder from position i to the front shifts the already
						// visited folders right by one. Position i + 1 still holds the next
						// unvisited folder, so every folder is examined once.
						orderedFolders.Remove(scanFolder);
						
						orderedFolders.Insert(0,scanFolder);
						top++;
						middle++;
					}
					else if(scanFolder.FolderPath.EndsWith("Inbox"))
					{
						inboxFolder = scanFolder;
						middle++;
					}
					else if(scanFolder.FolderPath.EndsWith("Sent Items"))
					{
						sentFolder=scanFolder;
					}
				}
				if(inboxFolder!=null)
				{
					orderedFolders.Remove(inboxFolder);
					orderedFolders.Insert(top, inboxFolder);
				}
				if(sentFolder!=null)
				{
					orderedFolders.Remove(sentFolder);
					orderedFolders.Insert(middle,sentFolder);
				}
				folders = (OutlookScannerFolder[])orderedFolders.ToArray(typeof(OutlookScannerFolder));

				// Each folder starts from its own clone of the top attribute list, so attributes
				// added while scanning one folder do not leak into the next. Hashtable.Clone is
				// shallow, so the attribute objects themselves are still shared.
				for(int i=0; i<folders.Length; i++)
				{
					Hashtable attrList = (Hashtable)topFolderAttrList.Clone();
					rowCount = rowCount + ScanFolder(folders[i], topFolder, dateFolder, attrList);
				}
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error scanning outlook folders", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Opens a reader for one folder, announces its row count, scans the folder when it has
		/// rows and announces the result. A folder with no rows returns 0 and never reaches
		/// ScanItems, so no metadata folder is created for it.
		/// </summary>
		private int ScanFolder(OutlookScannerFolder scannerFolder, MetaDataServices.MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{	
			try
			{
				if((scannerFolder.FolderPath==null)||(scannerFolder.EntryId==null)||(scannerFolder.StoreId==null)) // Folder name is null
				{
					throw new ArgumentNullException("Null folder name passed to scan folder");
				}
				else
				{
					// The column list is chosen from the folder's item type, is null for types
					// without a list, and is handed to the reader unchanged.
					string[] folderColumns = GetFolderColumnList(scannerFolder);
					
					OutlookReader reader = null;
					// The date restriction is applied only to folders marked with
					// RestrictByDate.
					if(restrictDate && scannerFolder.RestrictByDate)
					{
						reader = new OutlookReader(outlookConn, scannerFolder.EntryId, scannerFolder.StoreId, folderColumns, restrictionDate);
					}
					else
					{
						reader = new OutlookReader(outlookConn, scannerFolder.EntryId, scannerFolder.StoreId, folderColumns);
					}

					int rowCount = reader.GetItemCount();
	
					if(OutlookFolderScanStart!=null)
					{
						OutlookFolderScanStartArgs fssa = new OutlookFolderScanStartArgs(scannerFolder.FolderPath,rowCount);
						OutlookFolderScanStart(this, fssa);
					}
					
					// rowCount is reused. Before this point it holds the reader's row count;
					// afterwards it holds the value ScanItems returns, which is what the finish
					// event and the caller receive.
					if(rowCount>0)
					{
						scannerFolder.ItemCount=rowCount;
						rowCount = ScanItems(reader, scannerFolder, parentFolder, dateFolder, attrList);
					}
					
					if(OutlookFolderScanFinish!=null)
					{
						OutlookFolderScanFinishArgs fsf = new OutlookFolderScanFinishArgs(scannerFolder.FolderPath,rowCount);
						OutlookFolderScanFinish(this, fsf);
					}
					return rowCount;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error scanning outlook folder", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Creates the metadata folder for one Outlook folder and hands the reader to the loop for
		/// its item type. Returns that loop's count, or 0 when the type is unknown or missing.
		/// </summary>
		private int ScanItems(OutlookReader outlookReader, OutlookScannerFolder scannerFolder,MetaDataServices.MetaDataFolder parentFolder, DateFolderObject dateFolder,Hashtable attrList)
		{
			// one type of folder per datarow and mapping
			try
			{
				// Cloned so that the folder attribute added below stays local to this folder. The
				// incoming list is also passed separately to ScanMailItems.
				Hashtable itemAttrList = (Hashtable)attrList.Clone();

				// Takes the text after the last backslash, so A\B\Inbox gives Inbox. A path with
				// no backslash is used whole, because LastIndexOf returns -1 and the substring
				// starts at 0.
				string folderName = scannerFolder.FolderPath.Substring(scannerFolder.FolderPath.LastIndexOf("\\")+1);
				// Skipped when the name matches an attribute already in the list, compared
				// upper-case, such as a folder called Outlook Items. A folder named exactly
				// Contacts, compared case-sensitively, also becomes the scanner's contactAttr and
				// is retyped as a contacts folder.
				if(!itemAttrList.Contains(folderName.ToUpper()))
				{
					MetaDataAttr folderAttr = dataMgr.CreateAttr(folderName, MetaDataAttr.AttrTypes.OutlookFolder, AttrIndexRelevance.Secondary);
					if(folderName.Equals("Contacts"))
					{
						contactAttr = folderAttr;
						folderAttr.AttrType=MetaDataAttr.AttrTypes.ContactsFolder;
					}
					itemAttrList.Add(folderName.ToUpper(), folderAttr);
				}
				MetaDataAttrIndex folderIndex = dataMgr.CreateIndex(itemAttrList,new ArrayList());
	
				// The item type decides both the folder type and which loop runs. A null type
				// yields an empty generic folder and a count of 0.
				string itemType = outlookConn.GetDefaultFolderItemType(scannerFolder.EntryId,scannerFolder.StoreId);
				MetaDataFolder mdf;
				if(itemType==null)
				{
					mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.OutlookItem, folderIndex);
					dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
					return 0;
				}
				else
				{
					switch(itemType)
					{
						case "ContactItem":
							mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.Contact, folderIndex);
							dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
							return ScanContactItems(outlookReader, mdf,dateFolder,itemAttrList);
			
						case "MailItem":
							// Only a folder named Inbox, in any letter case, becomes a MailInbox
							// folder. Every other mail folder, including Sent Items, is a plain
							// MailFolder.
							if(folderName.ToUpper().Equals("INBOX"))
							{
								mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.MailInbox, folderIndex);
							}
							else
							{
								mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.MailFolder, folderIndex);
							}
							dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
							return ScanMailItems(outlookReader, mdf,dateFolder,itemAttrList,attrList,onlyContactMailItems);

						case "TaskItem":
							mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.Task, folderIndex);
							dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
							return ScanTaskItems(outlookReader, mdf,dateFolder,itemAttrList);

						case "NoteItem":
							mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.Note, folderIndex);
							dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
							return ScanNoteItems(outlookReader, mdf,dateFolder,itemAttrList);

						// Appointments get no folder of their own here; ScanAppointmentItems files
						// each item under the calendar date tree and the indexes built from it.
						case "AppointmentItem":
							return ScanAppointmentItems(outlookReader, parentFolder,dateFolder,itemAttrList);

						case "JournalItem":
							mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.Journal, folderIndex);
							dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
							return ScanJournalItems(outlookReader, mdf,dateFolder,itemAttrList);
					}
					// Any other item type gets an empty generic folder and a count of 0.
					mdf = dataMgr.CreateFolder(folderName, MetaDataFolderType.OutlookItem, folderIndex);
					dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
					return 0;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error scanning items from datatable", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Files each appointment by its Start date. A row's index list is the folder list plus the
		/// calendar, year, month and day attributes that AssignToDateIndex adds. Rows that land on
		/// the same day reuse one index through the folderList cache, which is keyed by the list's
		/// concept code. Returns how many rows were date-filed.
		/// </summary>
		private int ScanAppointmentItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{
			// all rows have same type and mapping
			try
			{
				// Column mapping: Body goes to the first CreateItem argument, Subject to the name,
				// Start to the date and Size to the size. EntryID and StoreID identify the Outlook
				// item.
				ItemMappings map;
				map.Path = "Body";
				map.Name = "Subject";
				map.Modified = "Start";
				map.Size = "Size";
				map.Type = "Outlook Appt";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";

				int rowCount = 0;
				// Local cache from concept code to index, so each distinct attribute combination
				// calls CreateIndex only once per folder. The capacity is only an initial size.
				Hashtable folderList = new Hashtable(500);

				bool loopStatus = false;
				// Demo mode walks backward from the last row, so the last rows in reader order are
				// taken first; the other modes walk forward.
				if (scanMode == OutlookScanMode.Demo) 
				{
					loopStatus = outlookReader.MoveLast();
				} 
				else 
				{
					loopStatus = outlookReader.MoveNext();
				}
				
				int count = 0;
				while(loopStatus)
				{
					// A fresh clone is needed for each row because AssignToDateIndex adds the date
					// attributes to the list it is given.
					Hashtable indexList = (Hashtable)attrList.Clone();
					DataRow row = outlookReader.CurrentRow;
					if(row!=null)
					{
						MetaDataItem item = CreateItemFromMapping(row,map);

						if(OutlookItemScanStart!=null)
						{
							OutlookItemScanStartArgs isa = null;
							isa = new OutlookItemScanStartArgs("Scanning items for date: "+item.ItemDate.ToShortDateString());
							OutlookItemScanStart(this, isa);
						}
	
						rowCount = rowCount + AssignToDateIndex(dateFolder, item, indexList, true);
						
						string folderConceptCode = MetaDataAttrIndex.GetAttrIndexCodeString(indexList, dataMgr);
						MetaDataAttrIndex folderIndex = null;
						if(folderList.Contains(folderConceptCode))
						{
							folderIndex = (MetaDataAttrIndex)folderList[folderConceptCode];
						}
						else
						{
							folderIndex = dataMgr.CreateIndex(indexList);
							folderList.Add(folderConceptCode, folderIndex);
						}
						dataMgr.AttachItemToIndex(folderIndex, item);
					}
					
					// Demo mode counts rows, including rows whose CurrentRow was null, and stops
					// after demoFolderItemLimit + 1 of them.
					if (scanMode == OutlookScanMode.Demo) 
					{
						count++;
						if (count > demoFolderItemLimit) 
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						loopStatus = outlookReader.MoveNext();
					}
				}
				
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing appt datarow scan", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Builds one contact folder per distinct normalized name and records the contact in
		/// contactList under its name and its e-mail address for later mail routing. Every non-null
		/// row, including duplicates and nameless rows, is also attached to the contacts folder's
		/// index and counted.
		/// </summary>
		private int ScanContactItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{
			// all rows have same type and mapping
			try
			{
				// The rest of this method treats the item's ItemDescription as the contact's
				// e-mail address. Contacts have no date or size column.
				ItemMappings map;
				map.Path = "Email1Address";
				map.Name = "FullName";
				map.Modified = null;
				map.Size = null;
				map.Type = "Outlook Contact";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";

				int rowCount = 0;
			
				bool loopStatus  =false;
				if(scanMode==OutlookScanMode.Demo)
				{
					loopStatus = outlookReader.MoveLast();
				}
				else
				{
					loopStatus = outlookReader.MoveNext();
				}

				
				while(loopStatus)
				{
					DataRow row = outlookReader.CurrentRow;
					if(row !=null)
					{
						MetaDataItem item = CreateItemFromMapping(row,map);
						if(OutlookItemScanStart!=null)
						{
							OutlookItemScanStartArgs isa = new OutlookItemScanStartArgs(item.ItemName);
							OutlookItemScanStart(this, isa);
						}
						
						// The duplicate test uses the raw name, before normalization and merging.
						// The later test on the merged attribute name catches a second spelling
						// that resolves to a contact already seen.
						if(item.ItemName!=null && item.ItemName.Trim().Length>0 && !contactList.Contains(item.ItemName.ToUpper()))
						{
							OutlookContact contactObject = new OutlookContact();
							contactObject.ContactItem=item;

							// NormalizeName rebuilds the name as last name, comma, first name from
							// the utility's parse. The rule server may then replace it with a
							// merge target name.
							item.ItemName = NormalizeName(item.ItemName);
							item.ItemName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(item.ItemName);
							
							Hashtable contactAttrList = (Hashtable)attrList.Clone();
							
							// Keys use the returned attribute's AttrName, upper-cased, rather than
							// the text passed in, both for the contactList lookup and for the
							// attribute list.
							MetaDataAttr mda = dataMgr.CreateAttr(item.ItemName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.High);
							object descriptionObject = contactList[mda.AttrName.ToUpper()];
							if(descriptionObject==null)
							{
								if(!contactAttrList.Contains(mda.AttrName.ToUpper()))
								{
									contactAttrList.Add(mda.AttrName.ToUpper(),mda);
								}
														
								MetaDataAttr descriptionAttr;
								// The address becomes a second attribute only when it is present
								// and differs from the name, compared case-insensitively.
								if((item.ItemDescription!=null)&&(item.ItemDescription.Trim().Length>0)&&(!item.ItemName.ToUpper().Equals(item.ItemDescription.ToUpper())))
								{
									descriptionAttr = dataMgr.CreateAttr(item.ItemDescription,MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.Normal);
									if(!contactAttrList.Contains(descriptionAttr.AttrName.ToUpper()))
									{
										contactAttrList.Add(descriptionAttr.AttrName.ToUpper(),descriptionAttr);
									}
								}

								// A missing CompanyName column or a null value ends in the empty
								// catch and leaves companyName null, so the company is taken from
								// the address domain instead.
								string companyName = null;
								try
								{
									companyName = (string)row["CompanyName"];
								}
								catch
								{
								}
								if((companyName!=null)&&(companyName.Trim().Length>0))
								{
									companyName = companyName.Trim();
									companyName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(companyName);
									if(!contactAttrList.Contains(companyName.ToUpper()))
									{
										MetaDataAttr companyAttr = dataMgr.CreateAttr(companyName,MetaDataAttr.AttrTypes.Company, AttrIndexRelevance.High);
										if(!contactAttrList.Contains(companyAttr.AttrName.ToUpper()))
										{
											contactAttrList.Add(companyAttr.AttrName.ToUpper(),companyAttr);
										}
									}
								}
								else if((item.ItemDescription!=null)&&(item.ItemDescription.Trim().Length>0))
								{
									// Derives a company from the address: the text after the first
									// at sign, cut at its last dot, with the first letter
									// upper-cased and the rest lower-cased. For abc.def after the
									// at sign the company is Abc; for abc.def.ghi it is Abc.def. A
									// domain without a dot adds no company here.
									int index = item.ItemDescription.IndexOf("@");
									if(index>=0)
									{
										index++;
										string domain = item.ItemDescription.Substring(index);
										int suffix = domain.LastIndexOf(".");
										if(suffix>=0)
										{
											domain = domain.Substring(0,suffix);											
											if(domain.Length>1)
											{
												domain = domain.Substring(0,1).ToUpper()+domain.Substring(1).ToLower();
											}											
											domain = dataMgr.RuleServer.GetAttrNameByMergeAttrName(domain);
									
											if(!contactAttrList.Contains(domain.ToUpper()))
											{
												MetaDataAttr companyAttr = dataMgr.CreateAttr(domain, MetaDataAttr.AttrTypes.Company, AttrIndexRelevance.High);
												if(!contactAttrList.Contains(companyAttr.AttrName.ToUpper()))
												{
													contactAttrList.Add(companyAttr.AttrName.ToUpper(),companyAttr);
												}
											}
										}
									}
								}

								
								// The contact gets its own index holding the contact item, plus a
								// ContactList folder named after the merged name and placed under
								// the Outlook contacts folder.
								MetaDataAttrIndex mdai = dataMgr.CreateIndex(contactAttrList);
								dataMgr.AttachItemToIndex(mdai,item);
								MetaDataFolder mdf =  dataMgr.CreateFolder(item.ItemName,MetaDataFolderType.ContactList, mdai);
								if(parentFolder!=null)
								{
									dataMgr.AttachSubFolderToFolder(parentFolder, mdf);
								}
								contactObject.ContactFolder = mdf;
								// The contact is stored under both its merged name and its address
								// so that mail can find it by either. A key that is already
								// present keeps its first owner.
								if(!contactList.Contains( item.ItemName.ToUpper()))
								{
									contactList.Add(item.ItemName.ToUpper(), contactObject);
								}
								if((item.ItemDescription!=null)&&(item.ItemDescription.Trim().Length>0)&&(!contactList.Contains(item.ItemDescription.ToUpper())))
								{
									contactList.Add(item.ItemDescription.ToUpper(),contactObject);
								}

							}
							else
							{									
								// The merged name already belongs to a known contact, so no new
								// folder is made; only this row's address is added as another key
								// for that contact.
								if(item.ItemDescription!=null && item.ItemDescription.Trim().Length>0)
								{
									if(!contactList.Contains(item.ItemDescription.ToUpper()))
									{
										contactObject = (OutlookContact)contactList[item.ItemName.ToUpper()];
										contactList.Add(item.ItemDescription.ToUpper(),contactObject);
									}
								}								
							}
						} 
						else if(item.ItemName!=null && item.ItemName.Trim().Length>0)
						{
							// The raw name was already known, so this row's address, if new, is
							// added as another key that points at the same contact.
							if((item.ItemDescription!=null)&&(item.ItemDescription.Trim().Length>0)&&(!contactList.Contains(item.ItemDescription.ToUpper())))
							{
								OutlookContact oc = (OutlookContact)contactList[item.ItemName.ToUpper()];
								contactList.Add(item.ItemDescription.ToUpper(),oc);								
							}

						}

						dataMgr.AttachItemToIndex(parentFolder.IndexId, item);
						rowCount=rowCount+1;
						
						// An address that is still unknown at this point, as on a row with no
						// name, gets its own e-mail index holding just this item. The address is
						// not added to contactList, so a later row with the same address repeats
						// this step.
						if((item.ItemDescription!=null)&&(item.ItemDescription.Trim().Length>0)&&(!contactList.Contains(item.ItemDescription.ToUpper())))
						{
							MetaDataAttr descriptionAttr = dataMgr.CreateAttr(item.ItemDescription,MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.Normal);
							Hashtable descriptionAttrList = (Hashtable)attrList.Clone();
							
							if(!descriptionAttrList.Contains(descriptionAttr.AttrName.ToUpper()))
							{
								descriptionAttrList.Add(descriptionAttr.AttrName.ToUpper(),descriptionAttr);
							}
							ArrayList descriptionItems = new ArrayList(1);
							descriptionItems.Add(item);
							dataMgr.CreateIndex(descriptionAttrList,descriptionItems);
						}
					}
					
					// Demo mode stops on the size of contactList rather than on rows read. A
					// contact with both a name and an address adds two keys, so a cap of 25 stops
					// once contactList holds more than 50 keys.
					if (scanMode == OutlookScanMode.Demo) 
					{
						if (contactList.Count > (demoFolderItemLimit*2)) 
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						loopStatus = outlookReader.MoveNext();
					}
				}
				
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing journal datarow scan", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Uses the same filing scheme as appointments: Start is the date, Subject the name and the
		/// journal Type column the first CreateItem argument. Returns how many rows were
		/// date-filed.
		/// </summary>
		private int ScanJournalItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{
			//all items have same mapping					
			try
			{	
				ItemMappings map;
				map.Path = "Type";
				map.Name = "Subject";
				map.Modified = "Start";
				map.Size = null;
				map.Type = "Outlook Journal";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";
				
				
				int rowCount = 0;
				Hashtable folderList = new Hashtable(500);
			
				bool loopStatus  =false;
				if(scanMode==OutlookScanMode.Demo)
				{
					loopStatus = outlookReader.MoveLast();
				}
				else
				{
					loopStatus = outlookReader.MoveNext();
				}

				int count=0;
				while(loopStatus)
				{
					Hashtable indexList = (Hashtable)attrList.Clone();
					DataRow row = outlookReader.CurrentRow;
					if(row!=null)
					{
						MetaDataItem item = CreateItemFromMapping(row,map);
						if(OutlookItemScanStart!=null)
						{
							OutlookItemScanStartArgs isa = null;
							isa = new OutlookItemScanStartArgs("Scanning journal items for date: "+item.ItemDate.ToShortDateString());
							OutlookItemScanStart(this, isa);
						}
	
						rowCount = rowCount + AssignToDateIndex(dateFolder, item, indexList, true);
						
						string folderConceptCode = MetaDataAttrIndex.GetAttrIndexCodeString(indexList, dataMgr);
						MetaDataAttrIndex folderIndex = null;
						if(folderList.Contains(folderConceptCode))
						{
							folderIndex = (MetaDataAttrIndex)folderList[folderConceptCode];
						}
						else
						{
							folderIndex = dataMgr.CreateIndex(indexList);
							folderList.Add(folderConceptCode, folderIndex);
						}
						dataMgr.AttachItemToIndex(folderIndex, item);
					}
					
					if (scanMode == OutlookScanMode.Demo) 
					{
						count++;
						if (count > demoFolderItemLimit) 
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						loopStatus = outlookReader.MoveNext();
					}
				}
				
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing journal datarow scan", exc);
				throw exc;
			}
		}

		/// <summary>
		/// For each mail row, resolves the sender's name and address through normalization,
		/// rule-server synonyms and merge names. It files the item and its attachments under the
		/// matching contact folder, the date tree and a sender index. For sent folders, mail from
		/// the current user, or when IncludeAllToCCBcc is set, it repeats this for TO recipients
		/// and, optionally, CC and BCC recipients. After the loop it builds one person index and
		/// one ContactList folder per key gathered in senderAttributes. Returns rows visited, not
		/// items filed.
		/// </summary>
		private int ScanMailItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList, Hashtable dateAttrList, bool limitToContactMailItems)
		{	
			try
			{
				// True when the sender matches the current user. It decides whether recipient rows
				// are read for a message outside sent folders.
				bool isRegOwner=false;
				// Set by AssignToRecipient when only an address is known. The resulting index is
				// then remembered in unassignedEmailList, so that a person attribute can be added
				// once a name for that address appears.
				bool emailOnlyAttribute = false;
					
            
				ItemMappings map;
				map.Path = "Subject";
				map.Name = "SenderName";
				map.Size = "Size";
				map.Modified = "ReceivedTime";
				map.Type = "Outlook Mail";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";


				// senderAttributes maps an upper-case sender key to a table of item key to item
				// and drives the per-sender folders after the loop. senderEmailAttributes maps an
				// upper-case address to a name for it. folderList caches indexes by concept code.
				// The capacities are only initial sizes.
				int rowCount = outlookReader.GetItemCount();
				Hashtable senderAttributes = new Hashtable(rowCount);
				Hashtable senderEmailAttributes = new Hashtable(rowCount);
				Hashtable folderList = new Hashtable(rowCount);
				string senderName = null;
				string senderEmail = null;
				bool senderNameExists = false;
				bool senderEmailExists = false;
				bool loopStatus =false;
				
				if (scanMode == OutlookScanMode.Demo) 
				{
					// Skips the whole folder when earlier mail folders already pushed itemCount
					// past the demo limit; no sender folders are created for it.
					if (itemCount > demoItemLimit) 
					{
						return 0;
					}
					loopStatus = outlookReader.MoveLast();
				} 
				else 
				{
					loopStatus = outlookReader.MoveNext();
				}

				int count=0;
				while(loopStatus)
				{
					senderNameExists=false;
					senderEmailExists=false;
					// Index ids this message has already been attached to in this row, so the
					// message and its attachments are not attached twice to the same index.
					Hashtable senderIndexList = new Hashtable(10);
					DataRow[] recipientRows = null;
					DataRow[] attachmentRows = null;
					DataRow row = outlookReader.CurrentRow;
					if(row!=null)
					{
						// Upper-case names and addresses already handled for this message,
						// starting with the sender. A recipient matching one of them is skipped.
						Hashtable emailFolderList = new Hashtable();
						
						MetaDataItem item = CreateItemFromMapping(row,map);	
						senderName=null;
						senderEmail=null;
	
						// Rows without a sender name are not filed at all and do not count toward
						// itemCount, although they still count as rows visited.
						if(item.ItemName!=null && item.ItemName.Trim().Length>0)
						{
	                
							senderName = item.ItemName;
							if(row.Table.Columns.Contains("SenderAddress") && !row.IsNull("SenderAddress"))
							{
								senderEmail = (string)row["SenderAddress"];
							}
							
							if(OutlookItemScanStart!=null)
							{
								OutlookItemScanStartArgs isa = null;
								if(senderEmail==null)
								{
									isa = new OutlookItemScanStartArgs(senderName);
								}
								else
								{
									isa = new OutlookItemScanStartArgs(senderName+": "+senderEmail);
								}
								OutlookItemScanStart(this, isa);
							}
							
							Hashtable itemAttrList = (Hashtable)attrList.Clone();
							
							// When there is no sender address, an EmailAddress synonym of the
							// name is used. If none exists, the name itself stands in as the
							// address.
							if((senderEmail==null)||(senderEmail.Trim().Length==0))
							{
								if((senderName!=null)&&(senderName.Trim().Length>0))
								{
									senderEmail = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.EmailAddress);
									if(senderEmail==null)
									{
										senderEmail = senderName;
									}
								}
							}

							if((senderName==null)||(senderName.Trim().Length==0))
							{
								if((senderEmail!=null)&&(senderEmail.Trim().Length>0))
								{
									senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderEmail, MetaDataAttr.AttrTypes.Person);
								}
							}
							else if(senderName.IndexOf("@")>0)
							{
								// A sender name with an at sign after its first character is
								// treated as an address. A Person synonym replaces it, and the old
								// text becomes the address if none was known. Names without an at
								// sign are normalized instead.
								string senderText = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName, MetaDataAttr.AttrTypes.Person);
								if(senderText!=null)
								{
									if((senderEmail==null)||(senderEmail.Trim().Length==0))
									{
										senderEmail = senderName;
									}
									senderName = senderText;
								}
							}
							else
							{
								senderName = NormalizeName(senderName);
							}

							// Merge names map variant spellings to one attribute name. The
							// upper-case copies in name and email are the keys for contactList and
							// for the tables below.
							senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
							string name = null;
							if(senderName!=null)
							{
								name = senderName.ToUpper();
							}
							senderEmail = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderEmail);
							string email = null;
							if(senderEmail!=null)
							{
								email = senderEmail.ToUpper();
							}

							// If the name is still an address and is also a contactList key, the
							// contact's own name replaces it.
							if((senderName!=null) && contactList.Contains(senderName.ToUpper()) && senderName.IndexOf("@")>0)
							{
								OutlookContact temp = (OutlookContact)contactList[senderName.ToUpper()];
								senderName = temp.ContactItem.ItemName;
								name = senderName.ToUpper();
							}

							if((senderName!=null) && (senderName.Trim().Length>0))
							{
								senderNameExists=true;
							}
							
							if((senderEmail!=null) && (senderEmail.Trim().Length>0))
							{
								senderEmailExists=true;
							}							

							// The sender counts as the current user when the lower-cased name or
							// address is in currentUserHash. When only one of the two is present,
							// that one alone decides.
							if(senderNameExists && senderEmailExists)
							{
								if(currentUserHash.Contains(senderName.ToLower()) || currentUserHash.Contains(senderEmail.ToLower()))
								{
									isRegOwner=true;
								}
								else
								{
									isRegOwner=false;
								}
							}
							else if(senderEmailExists && currentUserHash.Contains(senderEmail.ToLower()))
							{
								isRegOwner=true;
							}
							else if(senderNameExists && currentUserHash.Contains(senderName.ToLower()))
							{
								isRegOwner=true;
							}
							else
							{
								isRegOwner=false;
							}
							if(senderNameExists && !emailFolderList.Contains(senderName.ToUpper()))
							{
								emailFolderList.Add(senderName.ToUpper(),null);
							}
							if(senderEmailExists && !emailFolderList.Contains(senderEmail.ToUpper()))
							{
								emailFolderList.Add(senderEmail.ToUpper(),null);
							}

							bool mailItemSuccess = true;

							ArrayList attachmentItems = new ArrayList();
							// Each attachment becomes a separate item named by its DisplayName, or
							// by its FileName when DisplayName is blank. It is described as
							// Attachment: plus the message's description and shares the message's
							// size, date and Outlook ids. Attachments with neither name are
							// skipped.
							if(includeAttachments)
							{
								attachmentRows = outlookReader.CurrentAttachments;
								if(attachmentRows!=null)
								{
									foreach(DataRow attachmentRow in attachmentRows)
									{
										string attachmentName=null;
										if(!attachmentRow.IsNull("DisplayName"))
										{
											attachmentName = (string)attachmentRow["DisplayName"];
										}
										if((attachmentName==null)||(attachmentName.Trim().Length==0))
										{
											if(!attachmentRow.IsNull("FileName"))
											{
												attachmentName = (string)attachmentRow["FileName"];
											}
										}
										if((attachmentName!=null) && (attachmentName.Trim().Length!=0))
										{
											string attachmentDescription = item.ItemDescription;
											if(attachmentDescription!=null)
											{
												attachmentDescription = "Attachment: "+item.ItemDescription;
											}
											else
											{
												attachmentDescription = "Attachment";
											}
											MetaDataItem attachmentItem = dataMgr.CreateItem(attachmentDescription,attachmentName,item.ItemNumeric,item.ItemDate,"Outlook Attachment",item.ItemFirstApplicationId,item.ItemSecondApplicationId);
											attachmentItems.Add(attachmentItem);
										}
									}
								}
							}

							// Routes the message to a known contact, first by name and then by
							// address. An address match also adopts the contact's name, so later
							// grouping uses that name. Attachments follow the message into the
							// contact folder.
							if(senderNameExists && contactList.Contains(name))
							{
								OutlookContact temp = (OutlookContact)contactList[name];
								
								dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,item);
								if( includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
								{
									foreach(MetaDataItem attachmentItem in attachmentItems)
									{
										dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,attachmentItem);
									}
								}
								senderIndexList.Add(temp.ContactFolder.IndexId,null);
							}
							else if(senderEmailExists && contactList.Contains(email))
							{
								OutlookContact temp = (OutlookContact)contactList[email];
								if((temp.ContactItem.ItemName!=null) && (temp.ContactItem.ItemName.Trim().Length>0))
								{
									senderName = temp.ContactItem.ItemName;
									name=senderName.ToUpper();
								}

								dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,item);
								if(includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
								{
									foreach(MetaDataItem attachmentItem in attachmentItems)
									{
										dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,attachmentItem);
									}
								}
								senderIndexList.Add(temp.ContactFolder.IndexId,null);
							}
							else if(limitToContactMailItems)
							{
								// In contact-only mode, a sender who is not a contact keeps the
								// message out of the date tree and the sender index, though
								// accepted recipients may still file it below.
								mailItemSuccess = false;
							}

							if(mailItemSuccess)
							{
								// AssignToDateIndex adds the calendar, year, month and day
								// attributes to itemAttrList itself. The recipient pass later
								// compares itemAttrList's size with attrList's to tell whether
								// this step already ran.
								AssignToDateIndex(dateFolder, item, itemAttrList, item.ItemDate, true);

								Hashtable currentIndexList = (Hashtable)itemAttrList.Clone();
								// AssignToRecipient adds person, address and company attributes to
								// the clone and records the item under the sender's key in
								// senderAttributes.
								AssignToRecipient(senderName, senderEmail, item, currentIndexList, senderEmailAttributes, senderAttributes, folderList, limitToContactMailItems, ref emailOnlyAttribute);
							
								// Messages with matching attribute lists, such as the same sender
								// on the same day, share one index through the concept-code cache.
								string folderConceptCode = MetaDataAttrIndex.GetAttrIndexCodeString(currentIndexList, dataMgr);
								MetaDataAttrIndex folderIndex = null;
								if(folderList.Contains(folderConceptCode))
								{
									folderIndex = (MetaDataAttrIndex)folderList[folderConceptCode];
								}
								else
								{
									folderIndex = dataMgr.CreateIndex(currentIndexList);
									folderList.Add(folderConceptCode, folderIndex);
								}
								if(!senderIndexList.Contains(folderIndex.AttrIndexId))
								{
									dataMgr.AttachItemToIndex(folderIndex, item);
									if(includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
									{
										foreach(MetaDataItem attachmentItem in attachmentItems)
										{
											dataMgr.AttachItemToIndex(folderIndex,attachmentItem);
										}
									}
									senderIndexList.Add(folderIndex.AttrIndexId,null);
								}


								if(emailOnlyAttribute && (senderEmail!=null))
								{
									Hashtable emailOnlyList=null;
									if(unassignedEmailList.Contains(senderEmail.ToUpper()))
									{
										emailOnlyList = (Hashtable)unassignedEmailList[senderEmail.ToUpper()];
										if(!emailOnlyList.Contains(folderIndex.AttrIndexId))
										{
											emailOnlyList.Add(folderIndex.AttrIndexId,folderIndex);
											unassignedEmailList[senderEmail.ToUpper()]=emailOnlyList;
										}
									}
									else
									{
										emailOnlyList = new Hashtable();
										emailOnlyList.Add(folderIndex.AttrIndexId, folderIndex);
										unassignedEmailList.Add(senderEmail.ToUpper(), emailOnlyList);										
									}
								}								

							}
							// Recipients are read only for folders named SENTS or SENT ITEMS in
							// any letter case, for mail sent by the current user, or when
							// IncludeAllToCCBcc is set.
							if(includeAllAddresses || parentFolder.FolderName.ToUpper().Equals("SENTS") || parentFolder.FolderName.ToUpper().Equals("SENT ITEMS") || isRegOwner)
							{
								recipientRows = outlookReader.CurrentRecipients;
							}
							if(recipientRows!=null)
							{
								foreach(DataRow recipientRow in recipientRows)
								{
									emailOnlyAttribute=false;
									// Lowers every folder-level attribute to Secondary relevance
									// for each recipient. Hashtable.Clone is shallow, so these are
									// the same attribute objects held by itemAttrList and every
									// other clone of attrList, and all of them see the change.
									IDictionaryEnumerator emailAttrListEnumerator= attrList.GetEnumerator();
									while(emailAttrListEnumerator.MoveNext())
									{
										MetaDataAttr attr = (MetaDataAttr)emailAttrListEnumerator.Value;
										attr.AttrRelevance = AttrIndexRelevance.Secondary;
									}

									senderName=null;
									senderEmail=null;
									senderNameExists = false;
									senderEmailExists = false;
									if(recipientRow.Table.Columns.Contains("Name") && !recipientRow.IsNull("Name"))
									{
										senderName = (string)recipientRow["Name"];
									}
									if(recipientRow.Table.Columns.Contains("Address") && !recipientRow.IsNull("Address"))
									{
										senderEmail = (string)recipientRow["Address"];
									}
									// A recipient needs a name or an address, and a blank name is
									// replaced by the address.
									if((senderName!=null)||(senderEmail!=null))
									{
										if((senderName==null)||(senderName.Trim().Length==0))
										{
											senderName=senderEmail;
										}

										name = null;
										email=null;
										if(senderEmail!=null)
										{
											email = senderEmail.ToUpper();
										}
										if(recipientRow.Table.Columns.Contains("Type") && !recipientRow.IsNull("Type"))
										{
											// The cast needs the Type column to hold an Int32. TO
											// is always accepted, CC and BCC only with
											// IncludeAllToCCBcc, and other types are skipped.
											int recipientType = (int)recipientRow["Type"];
											if( (recipientType==MAPI_TO) || (includeAllAddresses && (recipientType==MAPI_CC || recipientType==MAPI_BCC ) )) // is MAPI_TO, parts of CC and BCC optional
											{
												bool recipientSuccess = true;

												if(senderName!=null)
												{
													senderName = NormalizeName(senderName);
												}

														
												// get proper name or assign name to email, and use that
												if((senderEmail==null)||(senderEmail.Trim().Length==0))
												{
													if((senderName!=null)&&(senderName.Trim().Length>0))
													{
														senderEmail = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.EmailAddress);
														if(senderEmail==null)
														{
															senderEmail = senderName;
														}
													}
												}

												// Resolution mirrors the sender's: a blank name
												// takes a Person synonym of the address, a name with
												// an at sign may be swapped for a Person synonym,
												// and anything else is normalized.
												if((senderName==null)||(senderName.Trim().Length==0))
												{
													if((senderEmail!=null)&&(senderEmail.Trim().Length>0))
													{
														senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderEmail, MetaDataAttr.AttrTypes.Person);
													}
													else
													{
														senderName = NormalizeName(senderName);
													}
												}
												else if(senderName.IndexOf("@")>0)
												{
													string senderText = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName, MetaDataAttr.AttrTypes.Person);
													if(senderText!=null)
													{
														if((senderEmail==null)||(senderEmail.Trim().Length==0))
														{
															senderEmail = senderName;
														}
														senderName = senderText;
													}
												}
												else
												{
													senderName = NormalizeName(senderName);
												}
												#region normalizing
												if(senderName!=null)
												{
													name = senderName.ToUpper();
												}
												// name is set before and after the merge lookup, so
												// it follows the merged name when the lookup returns
												// one and keeps the pre-merge name when it returns
												// null.
												senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
												if(senderName!=null)
												{
													name = senderName.ToUpper();
												}
												senderEmail = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderEmail);
												if(senderEmail!=null)
												{
													email = senderEmail.ToUpper();
												}

												if((senderName!=null) && contactList.Contains(senderName.ToUpper()) && senderName.IndexOf("@")>0)
												{
													OutlookContact temp = (OutlookContact)contactList[senderName.ToUpper()];
													senderName = temp.ContactItem.ItemName;
													name = senderName.ToUpper();
												}
												#endregion
										
																							
												// Contact-only mode accepts a recipient only if its
												// name or, failing that, its address is a
												// contactList key. An accepted recipient's contact
												// folder receives the message and its attachments at
												// once, and an address match adopts the contact's
												// name.
												if(limitToContactMailItems)
												{
													if((senderName==null)||(senderName.Trim().Length==0))
													{
														recipientSuccess=false;
													}
													else if(!contactList.Contains(name))
													{
														recipientSuccess=false;
													}
													else
													{
														OutlookContact temp = (OutlookContact)contactList[name];
														if(!senderIndexList.Contains(temp.ContactFolder.IndexId))
														{
															dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,item);
															if( includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
															{
																foreach(MetaDataItem attachmentItem in attachmentItems)
																{
																	dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,attachmentItem);
																}
															}
															senderIndexList.Add(temp.ContactFolder.IndexId,null);
														}
													}

													if(!recipientSuccess && (senderEmail!=null) && (senderEmail.Trim().Length>0))
													{
														if(contactList.Contains(email))
														{
															recipientSuccess=true;
															OutlookContact temp = (OutlookContact)contactList[email];
															if(!senderIndexList.Contains(temp.ContactFolder.IndexId))
															{
																dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,item);
																if( includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
																{
																	foreach(MetaDataItem attachmentItem in attachmentItems)
																	{
																		dataMgr.AttachItemToIndex(temp.ContactFolder.IndexId,attachmentItem);
																	}
																}
																senderIndexList.Add(temp.ContactFolder.IndexId,null);
															}
													
															if((temp.ContactItem.ItemName!=null) && (temp.ContactItem.ItemName.Trim().Length>0))
															{
																senderName = temp.ContactItem.ItemName;
																name = senderName.ToUpper();
															}
														}
													}
																										
												}

												if((senderName!=null) && (senderName.Trim().Length>0))
												{
													senderNameExists=true;
												}
												if((senderEmail!=null) && (senderEmail.Trim().Length>0))
												{
													senderEmailExists=true;
												}
												
												// An accepted recipient is still dropped when it is
												// the current user or when its name or address was
												// already handled for this message. This also keeps
												// the sender from being filed again as a recipient.
												if(recipientSuccess)
												{
													if(senderNameExists && senderEmailExists && (currentUserHash.Contains(senderName.ToLower()) || currentUserHash.Contains(senderEmail.ToLower())))
													{
														recipientSuccess=false;
													}
													else if(senderEmailExists && currentUserHash.Contains(senderEmail.ToLower()))
													{
														recipientSuccess=false;
													}
													else if(senderNameExists && currentUserHash.Contains(senderName.ToLower()))
													{
														recipientSuccess=false;
													}
													else if(senderNameExists && emailFolderList.Contains(name))
													{
														recipientSuccess=false;
													}
													else if(senderEmailExists && emailFolderList.Contains(email))
													{
														recipientSuccess=false;
													}
												}

												bool doSubFolder=false;
												if(recipientSuccess)
												{
													// Equal sizes mean the sender pass did not date-file
													// this message, as when contact-only mode rejected
													// the sender, so the first accepted recipient does
													// it here.
													if(itemAttrList.Count==attrList.Count)
													{
														AssignToDateIndex(dateFolder, item, itemAttrList, item.ItemDate, true);
													}
													Hashtable currentIndexList = (Hashtable)itemAttrList.Clone();
													
													// doSubFolder is false when AssignToRecipient finds
													// an address that equals the name and has no usable
													// domain; no recipient index is built then.
													doSubFolder = AssignToRecipient(senderName, senderEmail, item, currentIndexList, senderEmailAttributes, senderAttributes, folderList, limitToContactMailItems, ref emailOnlyAttribute);
													
													if(senderNameExists && !emailFolderList.Contains(name))
													{
														emailFolderList.Add(name,null);
													}
													if(senderEmailExists && !emailFolderList.Contains(email))
													{
														emailFolderList.Add(email,null);
													}
													if(doSubFolder)
													{
														string folderConceptCode = MetaDataAttrIndex.GetAttrIndexCodeString(currentIndexList, dataMgr);
														MetaDataAttrIndex folderIndex = null;
														if(folderList.Contains(folderConceptCode))
														{
															folderIndex = (MetaDataAttrIndex)folderList[folderConceptCode];
														}
														else
														{
															folderIndex = dataMgr.CreateIndex(currentIndexList);
															folderList.Add(folderConceptCode, folderIndex);
														}
														if(!senderIndexList.Contains(folderIndex.AttrIndexId))
														{
															dataMgr.AttachItemToIndex(folderIndex, item);
															if( includeAttachments && (attachmentItems!=null) && (attachmentItems.Count>0))
															{
																foreach(MetaDataItem attachmentItem in attachmentItems)
																{
																	dataMgr.AttachItemToIndex(folderIndex,attachmentItem);
																}
															}
															senderIndexList.Add(folderIndex.AttrIndexId,null);
														}

														if(emailOnlyAttribute && (senderEmail!=null))
														{
															Hashtable emailOnlyList=null;
															if(unassignedEmailList.Contains(senderEmail.ToUpper()))
															{
																emailOnlyList = (Hashtable)unassignedEmailList[senderEmail.ToUpper()];
																if(!emailOnlyList.Contains(folderIndex.AttrIndexId))
																{
																	emailOnlyList.Add(folderIndex.AttrIndexId,folderIndex);
																	unassignedEmailList[senderEmail.ToUpper()]=emailOnlyList;
																}
															}
															else
															{
																emailOnlyList = new Hashtable();
																emailOnlyList.Add(folderIndex.AttrIndexId, folderIndex);
																unassignedEmailList.Add(senderEmail.ToUpper(), emailOnlyList);										
															}
														}
													}
												}
												if(doSubFolder)
												{
													mailItemSuccess=doSubFolder;
												}
											}
										}
									}
								}
							}

							itemCount++;
						}
					}
					
					// Demo mode stops after demoFolderItemLimit + 1 rows, once itemCount passes
					// demoItemLimit, or once more sender and recipient keys than
					// demoFolderItemLimit have been gathered. Both modes count rows so the method
					// can return them.
					if (scanMode == OutlookScanMode.Demo) 
					{
						count++;
						if(count > demoFolderItemLimit || itemCount > demoItemLimit || senderAttributes.Count>demoFolderItemLimit)
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						count++;
						loopStatus = outlookReader.MoveNext();
					}
				}

				// Builds an upper-case name to name table from the address-to-name mapping, so
				// each grouped key below can be swapped for a written spelling of that name. Only
				// one spelling per upper-case name is kept.
				Hashtable senderToAttrList = new Hashtable();
				foreach(DictionaryEntry de in senderEmailAttributes)
				{
					string senderValue = (string)de.Value;					
					string attrCode = senderValue.ToUpper();
					if(!senderToAttrList.Contains(attrCode))
					{
						senderToAttrList.Add(attrCode,senderValue);
					}
				}

				Hashtable dictionaryMappings = new Hashtable();
				
				// All folder-level attributes drop to Secondary before the sender indexes are
				// built; the new Person attribute is created with High relevance.
				IDictionaryEnumerator mailToEnum = attrList.GetEnumerator();
				while(mailToEnum.MoveNext())
				{
					MetaDataAttr attr = (MetaDataAttr)mailToEnum.Value;
					attr.AttrRelevance = AttrIndexRelevance.Secondary;
				}

				// Each sender key yields one Person attribute. dictionaryMappings is keyed by that
				// attribute's upper-case AttrName, so two keys that resolve to the same attribute
				// share the index and folder made for the first, and the second key only attaches
				// its items.
				foreach(DictionaryEntry senderDictionary in senderAttributes)
				{
					string key = (string)senderDictionary.Key;
					senderName=key;
					Hashtable indexList = (Hashtable)senderDictionary.Value;
					ArrayList mailItems = new ArrayList(indexList.Values);

					Hashtable localAttrList = (Hashtable)attrList.Clone();					
					#region Group by email/name
					if(senderToAttrList.Contains(key))
					{
						senderName = (string)senderToAttrList[key];
					}
					#endregion

					MetaDataAttr senderAttr = dataMgr.CreateAttr(senderName, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.High);
					key = senderAttr.AttrName.ToUpper();
					if(!localAttrList.Contains(key))
					{
						localAttrList.Add(key, senderAttr);
					}

					object localObject = dictionaryMappings[key];
					if(localObject==null)
					{
						MetaDataAttrIndex senderIndex = dataMgr.CreateIndex(localAttrList,mailItems);
						if(!dictionaryMappings.Contains(key))
						{
							dictionaryMappings.Add(key,senderIndex);
						}
						
						// When the sender is a known contact, the contact item is also attached to
						// this mail folder's index, and a second index adds the Contacts attribute
						// over the same mail items.
						if((null!=contactList)&&contactList.Contains(key))
						{
							OutlookContact oc = (OutlookContact)contactList[key];
							this.dataMgr.AttachItemToIndex(parentFolder.IndexId,oc.ContactItem);
							if(null==contactAttr)
							{
								contactAttr = dataMgr.CreateAttr("Contacts",MetaDataAttr.AttrTypes.ContactsFolder, AttrIndexRelevance.Secondary);
							}
							if(!localAttrList.Contains("Contacts".ToUpper()))
							{
								localAttrList.Add("Contacts".ToUpper(),contactAttr);
							}
							dataMgr.CreateIndex(localAttrList, mailItems);
						}						
						MetaDataFolder senderFolder = dataMgr.CreateFolder(senderName, MetaDataFolderType.ContactList, senderIndex);
						dataMgr.AttachSubFolderToFolder(parentFolder, senderFolder);
					}
					else
					{
						MetaDataAttrIndex senderIndex = (MetaDataAttrIndex)localObject;
						foreach(MetaDataItem mailItem in mailItems)
						{
							this.dataMgr.AttachItemToIndex(senderIndex,mailItem);
						}
					}
				}
				
				// Returns rows visited, including rows without a sender. The date-assignment count
				// used by the other item types is not computed here.
				return count;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing datarow scan", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Notes map Body to the item name and have no date column, so CreateItemFromMapping gives
		/// them its fallback date and AssignToDateIndex files them under No Date. The list passed
		/// in is modified directly, and notes raise no per-item events.
		/// </summary>
		private int ScanNoteItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{	
			// all items are same mapping
			try
			{
				ItemMappings map;
				map.Path = null;
				map.Name = "Body";
				map.Modified = null;
				map.Size = null;
				map.Type = "Outlook Note";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";

				int rowCount = 0;
			
				bool loopStatus  =false;
				if(scanMode==OutlookScanMode.Demo)
				{
					loopStatus = outlookReader.MoveLast();
				}
				else
				{
					loopStatus = outlookReader.MoveNext();
				}

				int count=0;
				while(loopStatus)
				{
					DataRow row = outlookReader.CurrentRow;
					if(row !=null)
					{
						MetaDataItem item = CreateItemFromMapping(row,map);
						dataMgr.AttachItemToIndex(parentFolder.IndexId,item);
						rowCount = rowCount + AssignToDateIndex(dateFolder, item, attrList, true);
					}

					if (scanMode == OutlookScanMode.Demo) 
					{
						count++;
						if (count > demoFolderItemLimit) 
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						loopStatus = outlookReader.MoveNext();
					}
				}
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing journal datarow scan", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Uses the same filing scheme as appointments, with DueDate as the date. Tasks without a
		/// due date fall into No Date.
		/// </summary>
		private int ScanTaskItems(OutlookReader outlookReader, MetaDataFolder parentFolder, DateFolderObject dateFolder, Hashtable attrList)
		{
			// all items are same mapping
			try
			{
				ItemMappings map;
				map.Path = null;
				map.Name = "Subject";
				map.Modified = "DueDate";
				map.Size = null;
				map.Type = "Outlook Task";
				map.FirstAppId = "EntryID";
				map.SecondAppId = "StoreID";
			
				int rowCount = 0;
				Hashtable folderList = new Hashtable(500);
			
				bool loopStatus  =false;
				if(scanMode==OutlookScanMode.Demo)
				{
					loopStatus = outlookReader.MoveLast();
				}
				else
				{
					loopStatus = outlookReader.MoveNext();
				}

				int count=0;
				while(loopStatus)
				{
					Hashtable indexList = (Hashtable)attrList.Clone();
					DataRow row = outlookReader.CurrentRow;
					if(row!=null)
					{
						MetaDataItem item = CreateItemFromMapping(row,map);
						if(OutlookItemScanStart!=null)
						{
							OutlookItemScanStartArgs isa = null;
							isa = new OutlookItemScanStartArgs("Scanning task items for date: "+item.ItemDate.ToShortDateString());
							OutlookItemScanStart(this, isa);
						}
	
						rowCount = rowCount + AssignToDateIndex(dateFolder, item, indexList, true);
						
						string folderConceptCode = MetaDataAttrIndex.GetAttrIndexCodeString(indexList, dataMgr);
						MetaDataAttrIndex folderIndex = null;
						if(folderList.Contains(folderConceptCode))
						{
							folderIndex = (MetaDataAttrIndex)folderList[folderConceptCode];
						}
						else
						{
							folderIndex = dataMgr.CreateIndex(indexList);
							folderList.Add(folderConceptCode, folderIndex);
						}
						dataMgr.AttachItemToIndex(folderIndex, item);
					}
					
					if (scanMode == OutlookScanMode.Demo) 
					{
						count++;
						if (count > demoFolderItemLimit) 
						{
							loopStatus = false;
						} 
						else 
						{
							loopStatus = outlookReader.MovePrevious();
						}
					} 
					else 
					{
						loopStatus = outlookReader.MoveNext();
					}

				}
				
				return rowCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing journal datarow scan", exc);
				throw exc;
			}
		}
		#endregion

		#region Helper Methods
		
		/// <summary>
		/// Reports the mail item count reached so far, unscaled, so listeners still get a finish
		/// event when the scan thread is aborted. A failure while raising the event is logged and
		/// rethrown.
		/// </summary>
		private void AbortScan(System.Threading.ThreadAbortException threadException)
		{
			try
			{
				if(OutlookFinishedScan!=null)
				{
					OutlookFinishedScan(this,new OutlookFinishedScanArgs(itemCount));
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing abort command " + threadException.Message, exc);
				throw exc;
			}
		}


		/// <summary>
		/// Chooses the columns the reader fetches, by item type. The mail list adds Attachments
		/// only when IncludeAttachments is set. Unknown or null types give null.
		/// </summary>
		private string[] GetFolderColumnList(OutlookScannerFolder scannerFolder)
		{
			try
			{
				string folderType = outlookConn.GetDefaultFolderItemType(scannerFolder.EntryId, scannerFolder.StoreId);
				if(folderType==null)
				{
					return null;
				}
				else
				{
					if(folderType.Equals("ContactItem"))
					{
						return new string[] {"FullName", "CompanyName", "Email1Address" };
					}
					if(folderType.Equals("MailItem"))
					{
						return (includeAttachments)?
							new string[8] {"Subject", "UnRead", "SenderName", "ReceivedTime", "Size", "Recipients", "SenderAddress", "Attachments" } :
							new string[7] {"Subject", "UnRead", "SenderName", "ReceivedTime", "Size", "Recipients", "SenderAddress" };
					}
					if(folderType.Equals("TaskItem"))
					{
						return new string[3] {"Subject", "Complete","DueDate" };
					}
					if(folderType.Equals("NoteItem"))
					{
						return new string[1] {"Body" };
					}
					if(folderType.Equals("AppointmentItem"))
					{
						return new string[6] {"Subject", "Start", "End", "Body", "Duration", "Size"};
					}
					if(folderType.Equals("JournalItem"))
					{
						return new string[4] {"Subject", "Start", "End", "Type"};
					}
					return null;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Errror getting folder column list", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Files an item by its own ItemDate.
		/// </summary>
		int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, bool createFolder)
		{
			return AssignToDateIndex(parentFolder, item, attrList, item.ItemDate, createFolder);
		}

		/// <summary>
		/// Files an item under the shared year/month/day tree, creating attributes, indexes and
		/// folders for any level not seen yet. It also adds the calendar, year, month and day
		/// attributes to attrList in place, which callers rely on to build concept codes. Returns 1
		/// when the item is filed and 0 when itemDate is null or not a DateTime. Every caller in
		/// this class passes createFolder as true.
		/// </summary>
		int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, object itemDate, bool createFolder)
		{
			try
			{
				if(itemDate==null)
				{
					return 0;
				}

				DateTime date;
				try
				{
					date = (DateTime)itemDate;
				}
				catch
				{
					return 0;
				}
			
				string year = null;
				string month = null;
				string day = null;
				// Compares short date strings against the fallback date that CreateItemFromMapping
				// assigns to rows without a date. A match goes to the No Date bucket, which has a
				// year level only.
				if(date.ToShortDateString().StartsWith(DateTime.Parse("1/1/4501").ToShortDateString()))
				{
					year = "No Date";
				}
				else
				{
					year = date.ToString("yyyy");
					month = date.ToString("MMMM");
					day = date.ToString("dd");
				}

				Hashtable sequence = attrList;
				if(!sequence.Contains(parentFolder.DateValue.ToUpper()))
				{
					sequence.Add(parentFolder.DateValue.ToUpper(), parentFolder.DateAttr);
				}
				
				DateFolderObject yearFolder;
				// Year folders are shared through dateList by all folders in the scan. A year's
				// index is therefore created from the attribute list of whichever row first
				// reached that year, including that row's folder attributes.
				if(!dateList.Contains(year.ToUpper()))
				{
					yearFolder = new DateFolderObject();
					yearFolder.DateValue = year;
					yearFolder.DateAttr = dataMgr.CreateAttr(year, MetaDataAttr.AttrTypes.Year, AttrIndexRelevance.Tertiary);
					if(!sequence.Contains(year.ToUpper()))
					{
						sequence.Add(year.ToUpper(), yearFolder.DateAttr);
					}
					yearFolder.DateIndex = dataMgr.CreateIndex(sequence, new ArrayList());
					if(createFolder)
					{
						yearFolder.DateFolder = dataMgr.CreateFolder(year,MetaDataFolderType.CalendarYear, yearFolder.DateIndex);
						dataMgr.AttachSubFolderToFolder(parentFolder.DateFolder, yearFolder.DateFolder);
					}
					yearFolder.SubItems = new Hashtable();
					dateList.Add(year.ToUpper(), yearFolder);
				}
				else
				{
					yearFolder = (DateFolderObject)dateList[year.ToUpper()];
					if(!sequence.Contains(year.ToUpper()))
					{
						sequence.Add(year.ToUpper(), yearFolder.DateAttr);
					}
				}

				if(year.Equals("No Date"))
				{
					// No Date items attach to the year-level index directly, with no month or day
					// folders.
					dataMgr.AttachItemToIndex(yearFolder.DateIndex, item);
					parentFolder.SubItems[year.ToUpper()]=yearFolder;
				}
				else
				{
					Hashtable monthList = yearFolder.SubItems;
					DateFolderObject monthFolder;
					if(!monthList.Contains(month.ToUpper()))
					{
						monthFolder = new DateFolderObject();
						monthFolder.DateValue = month;
						monthFolder.DateAttr = dataMgr.CreateAttr(month, MetaDataAttr.AttrTypes.Month, AttrIndexRelevance.Tertiary);
						if(!sequence.Contains(month.ToUpper()))
						{
							sequence.Add(month.ToUpper(), monthFolder.DateAttr);
						}
						monthFolder.DateIndex = dataMgr.CreateIndex(sequence, new ArrayList());
						if(createFolder)
						{
							monthFolder.DateFolder = dataMgr.CreateFolder(month,MetaDataFolderType.CalendarMonth, monthFolder.DateIndex);
							dataMgr.AttachSubFolderToFolder(yearFolder.DateFolder, monthFolder.DateFolder);
						}
						monthFolder.SubItems = new Hashtable();
						monthList.Add(month.ToUpper(), monthFolder);
					}
					else
					{
						monthFolder = (DateFolderObject)monthList[month.ToUpper()];
						if(!sequence.Contains(month.ToUpper()))
						{
							sequence.Add(month.ToUpper(), monthFolder.DateAttr);
						}
					}

					Hashtable dayList = monthFolder.SubItems;
					DateFolderObject dayFolder;
					if(!dayList.Contains(day.ToUpper()))
					{
						dayFolder = new DateFolderObject();
						dayFolder.DateValue = day;
						dayFolder.DateAttr = dataMgr.CreateAttr(day, MetaDataAttr.AttrTypes.Day, AttrIndexRelevance.Tertiary);
						if(!sequence.Contains(day.ToUpper()))
						{
							sequence.Add(day.ToUpper(), dayFolder.DateAttr);
						}
						dayFolder.DateIndex = dataMgr.CreateIndex(sequence, new ArrayList());
						if(createFolder)
						{
							dayFolder.DateFolder = dataMgr.CreateFolder(day,MetaDataFolderType.CalendarDay, dayFolder.DateIndex);
							dataMgr.AttachSubFolderToFolder(monthFolder.DateFolder, dayFolder.DateFolder);
						}
						dayFolder.SubItems = new Hashtable();
						dayList.Add(day.ToUpper(), dayFolder);
					}
					else
					{
						dayFolder = (DateFolderObject)dayList[day.ToUpper()];
						if(!sequence.Contains(day.ToUpper()))
						{
							sequence.Add(day.ToUpper(), dayFolder.DateAttr);
						}
					}

					// DateFolderObject is a struct, so the tables hold boxed copies. These writes
					// store the current copies back and register the year in the calendar root's
					// SubItems, which dateList alone does not do.
					monthFolder.SubItems[day.ToUpper()]=dayFolder;
					yearFolder.SubItems[month.ToUpper()]=monthFolder;
					parentFolder.SubItems[year.ToUpper()]=yearFolder;
				}
				return 1;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing datarow scan", exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Reads the mapped columns from a row and asks the data manager for an item. A null column
		/// name or a null value gives null text, a size of 0, or the fallback date that
		/// AssignToDateIndex treats as No Date. The casts require string, DateTime and Int32
		/// columns, and a column missing from the table makes DataRow throw; failures are logged
		/// and rethrown.
		/// </summary>
		private MetaDataServices.MetaDataItem CreateItemFromMapping(System.Data.DataRow row, ItemMappings map)
		{
			try
			{			
				string path;
				if(map.Path!=null && !row.IsNull(map.Path))
				{
					path = (string)row[map.Path];
				}
				else
				{
					path = null;
				}
				
				string name;
				if(map.Name!=null && !row.IsNull(map.Name))
				{
					name = (string)row[map.Name];
				}
				else
				{
					name = null;
				}

				DateTime modified;
				if(map.Modified!=null && !row.IsNull(map.Modified))
				{
					modified = (DateTime)row[map.Modified];
				}
				else
				{
					modified = new DateTime(4501,1,1);
				}

				long size;
				if(map.Size!=null && !row.IsNull(map.Size))
				{
					// Size is read as an Int32 and widened to long.
					size = (int)row[map.Size];
				}
				else
				{
					size = 0;
				}
				
				string type = map.Type;
				string firstApplicationId = null;
				string secondApplicationId = null;
				// DataTable column lookups by name ignore case unless two columns differ only by
				// case, so StoreId and StoreID find the same column.
				if(!row.IsNull("EntryID"))
				{
					firstApplicationId = (string)row[map.FirstAppId];
				}
				if(!row.IsNull("StoreId"))
				{
					secondApplicationId = (string)row[map.SecondAppId];
				}
				
				return dataMgr.CreateItem(path, name, size, modified, type,  firstApplicationId, secondApplicationId);
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating meta data item from mapping", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Sums the connection's count for each folder. The local itemCount hides the field of the
		/// same name, and the field stays unchanged.
		/// </summary>
		int GetTotalItemCount(OutlookScannerFolder[] folders)
		{
			try
			{
				int itemCount = 0;
				for(int i = 0 ;i<folders.Length;i++)
				{
					itemCount = itemCount + outlookConn.GetFolderCount(folders[i].EntryId, folders[i].StoreId);
				}
				return itemCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting total count for folders", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Adds the person, address and company attributes for one name and address to
		/// emailAttrList and records mailItem under the sender's key. Callers pass
		/// senderEmailAttributes as mappingTable (upper-case address to name), senderAttributes as
		/// folderList (upper-case name to items) and the concept-code cache as indexList. Returns
		/// false only for an address that equals the name and has no usable domain. unassignedEmail
		/// reports that the address equals the name.
		/// </summary>
		private bool AssignToRecipient(string senderName, string emailAddress, MetaDataItem mailItem, Hashtable emailAttrList, Hashtable mappingTable, Hashtable folderList, Hashtable indexList, bool limitToContactMailItems, ref bool unassignedEmail)
		{	
			try
			{
				unassignedEmail = false;
				Hashtable itemHash = new Hashtable();
				
				string senderKey = null;
				if(senderName!=null)
				{
					senderKey = senderName.ToUpper();
				}
				// A missing address is taken from the name when the name contains an at sign. The
				// address is then kept lower-case and its key upper-case.
				if((emailAddress==null) && (senderName!=null) && (senderName.IndexOf("@")>=0))
				{
					emailAddress = senderName;
				}
				string emailKey = null;
				if(emailAddress!=null)
				{
					emailKey = emailAddress.ToUpper();
					emailAddress = emailAddress.ToLower();
				}

				// The first name seen for an address is kept, and later names for that address are
				// replaced by it so that all its mail groups under one key. The exception is when
				// the stored name is the address itself and a real name arrives: the mapping
				// switches to the real name, and the items gathered under the address key move to
				// the name key unless that key already exists.
				if(emailKey!=null && !mappingTable.Contains(emailKey))
				{
					mappingTable.Add(emailKey,senderName);
				}
				else if(emailKey!=null)
				{
					string currentName = (string)mappingTable[emailKey];
					if( currentName.ToUpper().Equals(emailKey) && !currentName.ToUpper().Equals(senderKey)) // logic for overriding current name with new (for senderName=email issue)
					{
						mappingTable[emailKey]=senderName;
						itemHash = (Hashtable)folderList[emailKey];
						folderList.Remove(emailKey);
						if(!folderList.Contains(senderKey))
						{
							folderList.Add(senderKey,itemHash);
						}
					}
					else
					{
						senderName = currentName;
						if(currentName!=null)
						{
							senderKey = currentName.ToUpper();
						}
					}
				}

				// A null name records nothing, because itemHash stays a new table that is never
				// stored.
				if(senderKey!=null && folderList.Contains(senderKey))
				{
					itemHash = (Hashtable)folderList[senderKey];
				}
				else if(senderKey!=null)
				{
					itemHash = new Hashtable();
					folderList.Add(senderKey,itemHash);
				}
				if(!itemHash.Contains(mailItem.GetKey()))
				{
					itemHash.Add(mailItem.GetKey(), mailItem);
				}
								
				// A blank address becomes the empty string, so the comparison below never sees
				// null.
				if((emailAddress==null) || (emailAddress.Trim().Length==0))
				{
					emailAddress="";
				}
				if(senderKey!=null)
				{
					folderList[senderKey]=itemHash;
				}


				if((emailAddress!=null)&&((senderName!=null)&&(emailAddress.ToUpper().Equals(senderName.ToUpper()))))
				{
					unassignedEmail=true;
				}				
				MetaDataAttr senderAttr=null;
				MetaDataAttr senderEmailAttr=null;
				if((emailKey!=null) && (emailKey.Trim().Length>0)) // on email
				{
					// When the message's own name is the address, the sender text is stored as an
					// EmailAddress attribute. Otherwise a High Person attribute and a Normal
					// EmailAddress attribute are added, each only once per list.
					if((mailItem.ItemName.ToUpper().Equals(emailKey)) && (senderKey!=null) && !emailAttrList.Contains(senderKey))
					{
						senderEmailAttr = dataMgr.CreateAttr(senderName, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.Normal);
						emailAttrList.Add(senderKey,senderEmailAttr);
					}
					else
					{
						if((senderKey!=null) && !emailAttrList.Contains(senderKey))
						{
							senderAttr = dataMgr.CreateAttr(senderName, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.High);			
							emailAttrList.Add(senderKey,senderAttr);
						}
				
						if(!emailAttrList.Contains(emailKey))
						{
							senderEmailAttr = dataMgr.CreateAttr(emailAddress, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.Normal);
							// CreateAttr can hand back an attribute that already exists as a
							// Person name. It is forced to EmailAddress here, and every
							// index saved for this address in unassignedEmailList gets the
							// sender's name attribute added to it.
							if(senderEmailAttr.AttrType==MetaDataAttr.AttrTypes.Person)
							{
								senderEmailAttr.AttrType = MetaDataAttr.AttrTypes.EmailAddress;
								if(unassignedEmailList.Contains(emailKey))
								{
									Hashtable currentList = (Hashtable)unassignedEmailList[emailKey];
									IDictionaryEnumerator idEnum = currentList.GetEnumerator();
									while(idEnum.MoveNext())
									{
										MetaDataAttrIndex mdai = (MetaDataAttrIndex)idEnum.Value;
										if((senderAttr!=null) && !mdai.ContainsAttr(senderAttr))
										{
											mdai = MetaDataAttrIndex.UpdateIndexWithNewAttr(mdai,senderAttr);
											if(indexList.Contains(mdai.AttrIndexCodeString))
											{
												indexList.Remove(mdai.AttrIndexCodeString);
											}
											indexList.Add(mdai.AttrIndexCodeString,mdai);
											dataMgr.AttachAttrToIndex(mdai.AttrIndexId,senderAttr.AttrId,AttrIndexRelevance.High);
										}
									}
									unassignedEmailList.Remove(emailKey);
								}
							}						
							emailAttrList.Add(emailKey,senderEmailAttr);
						}		
				
						// Synonyms are added in both directions, and only when both attributes
						// were created in this call, so a name and an address first seen together
						// become linked.
						if((senderAttr!=null) && (senderEmailAttr!=null))
						{
							dataMgr.RuleServer.AddSynonym(senderAttr, senderEmailAttr);
							dataMgr.RuleServer.AddSynonym(senderEmailAttr, senderAttr);
						}					
					}
					// Adds a Company attribute from the address domain and replaces any company
					// attribute already under that key. The key is upper-case, so ABC.DEF after
					// the at sign becomes Abc. A domain with no dot is used whole, and a
					// one-letter domain is upper-cased.
					int index = emailKey.IndexOf("@");
					if(index>=0)
					{
						index++;
						string domain = emailKey.Substring(index);
						int suffix = domain.LastIndexOf(".");
						if(suffix>=0)
						{
							domain = domain.Substring(0,suffix);						
						}
						if((domain!=null) && (domain.Trim().Length>0))
						{
							if(domain.Length>1)
							{
								domain = domain.Substring(0,1).ToUpper()+domain.Substring(1).ToLower();
							}							
							else
							{
								domain = domain.ToUpper();
							}
							domain = dataMgr.RuleServer.GetAttrNameByMergeAttrName(domain);
							if(emailAttrList.Contains(domain.ToUpper()))
							{
								emailAttrList.Remove(domain.ToUpper());
							}
							MetaDataAttr domainAttr = dataMgr.CreateAttr(domain, MetaDataAttr.AttrTypes.Company, AttrIndexRelevance.High);
							emailAttrList.Add(domain.ToUpper(),domainAttr);															
						}
						else if(emailKey.Equals(senderKey))
						{
							return false; // preventing n/e for "----"
						}
					}
					else if(emailKey.Equals(senderKey))  // preventing this for "----"
					{
						return false;
					}
				}
				else if((senderKey!=null) && (senderKey.Trim().Length>0)) // not on email
				{						
					// With only a name, the name itself is stored as an EmailAddress attribute.
					if(!emailAttrList.Contains(senderKey))
					{
						senderEmailAttr = dataMgr.CreateAttr(senderName, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.Normal);
						emailAttrList.Add(senderKey,senderEmailAttr);
					}
				}

				return true;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning recipient to mail item", exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Trims the text, removes one leading and one trailing quote, and deletes every (e-mail)
		/// marker in any letter case. It then rebuilds the rest from the utility's parse as last
		/// name, comma, first name, or as first name alone. When the parse finds neither name, the
		/// stripped text is returned. For 'Alpha (E-mail)' the text passed to the parse is Alpha
		/// followed by a space. Null or blank input returns null, and input that strips to nothing,
		/// such as a lone quote, comes back unchanged.
		/// </summary>
		private string NormalizeName(string nameToProcess)
		{
			try
			{
				string drecipients = nameToProcess;
				if((drecipients!=null)&&(drecipients.Trim().Length>0))
				{
					drecipients = drecipients.Trim();
					if(drecipients.StartsWith("\"")||drecipients.StartsWith("'"))
					{
						drecipients=drecipients.Substring(1);
					}
					if(drecipients.EndsWith("\"") || drecipients.EndsWith("'"))
					{
						drecipients=drecipients.Substring(0,drecipients.Length-1);
					}
					int nameIndex = drecipients.ToLower().IndexOf("(e-mail)");					
					while(nameIndex>=0)
					{
						// The marker is eight characters long. The search restarts after each
						// removal, so repeated markers are all removed.
						drecipients = drecipients.Substring(0,nameIndex)+drecipients.Substring(nameIndex+8);
						nameIndex = drecipients.ToLower().IndexOf("(e-mail)");
					}

					if((drecipients!=null)&&(drecipients.Trim().Length>0))
					{
						MetaUtility.NormalName nn = MetaUtility.NormalizeName(drecipients, true);
						if((nn.LastName!=null)&&(nn.LastName.Trim().Length>0))
						{
							drecipients=nn.LastName;
							if((nn.FirstName!=null)&&(nn.FirstName.Trim().Length>0))
							{
								drecipients = drecipients + ", " + nn.FirstName;
							}
						}
						else if((nn.FirstName!=null)&&(nn.FirstName.Trim().Length>0))
						{
							drecipients = nn.FirstName;
						}
					}
					else
					{
						return nameToProcess;
					}

					return drecipients;
				}
				else
				{
					return null;
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error normalizing name", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Logs the failure and forwards it to ThreadError listeners. Nothing is rethrown, so
		/// without a listener the caller only sees the log.
		/// </summary>
		private void HandleThreadError(string errorMessage, Exception exception)
		{
			ExceptionHandler.HandleMethodException(errorMessage, exception);

			if(ThreadError != null)
			{
				ThreadErrorArgs args = new ThreadErrorArgs(errorMessage, exception);
				ThreadError(this, args);
			}		
		}
		#endregion
		#region Nested Structures
		/// <summary>
		/// Node of the date tree: the calendar root's SubItems holds years, a year's holds months
		/// and a month's holds days, each keyed upper-case. Being a struct, it is copied on every
		/// assignment and boxed when stored in a Hashtable.
		/// </summary>
		private struct DateFolderObject
		{
			public string DateValue;
			public MetaDataAttr DateAttr;
			public MetaDataAttrIndex DateIndex;
			public MetaDataFolder DateFolder;
			public Hashtable SubItems;
		}
		
		/// <summary>
		/// Column names to read from a row for each item field. A null name means the field has no
		/// column and gets its default.
		/// </summary>
		private struct ItemMappings
		{
			public string Path;
			public string Name;
			public string Size;
			public string Modified;
			public string Type;
			public string FirstAppId;
			public string SecondAppId;
		}
		
		/// <summary>
		/// Stored boxed in contactList under both the name key and the address key; the copies
		/// share the same folder and item references.
		/// </summary>
		private struct OutlookContact
		{
			public MetaDataFolder ContactFolder;
			public MetaDataItem ContactItem;
		}
		#endregion
	}
}
