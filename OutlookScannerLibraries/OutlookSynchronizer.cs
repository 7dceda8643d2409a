/*
 * Keeps a metadata database in step with Outlook. Sync passes read folder items into a queue,
 * ProcessQueuedChanges turns each queued entry into an OutlookItemChangedInfo, and
 * ProcessOutlookChange inserts, updates or deletes the matching MetaDataItem records.
 * GetListenerItemFromChangeInfo reads the live Outlook object into a DataRow, maps it to an item
 * and builds attachment items and recipient rows. AssignOutlookObject then files the item by type:
 * mail goes through sender and recipient logic, contacts into contact and company folders, and
 * notes, tasks, journals and appointments into date indexes. Each attribute set becomes an index,
 * and each touched index is passed to mdPref.AddRefreshIndex. The constructor must open the
 * connection and build the attachment and recipient tables before any processing, and sync
 * progress is saved per folder so a later pass resumes near the last processed batch.
 */
using System;
using System.Collections;
using System.Data;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using OutlookLibraries;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace OutlookScannerLibraries{
	
	/// <summary>
	/// OutlookSynchronizer polls or listens to the outlook database and synchronizes
	/// all new and changed items and builds categorization for each object.
	/// </summary>
	public class OutlookSynchronizer
	{
		//delegate and event handlers for process queue start
		private ProcessQueueStartHandler processQueueStart; 
		/// <summary>
		/// Raised with EventArgs.Empty after each batch of more than ten queued items in
		/// FullSyncFolders and FastSyncFolders, once that folder's progress has been saved. The
		/// synchronized accessors lock the instance while handlers are added or removed. Handlers
		/// run on the syncing thread, between batches.
		/// </summary>
		public event ProcessQueueStartHandler ProcessQueueStart
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{processQueueStart += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{processQueueStart -= value;}
		}
		
		// public access to boolean settings
		public bool IncludeAllAddresses
		{
			// When true, GetListenerItemFromChangeInfo reads recipient rows for mail in every
			// folder, not only in folders named SENTS or SENT ITEMS. The To, CC and BCC recipients
			// are then filed along with the sender.
			get{return includeAllAddresses;}
			set{includeAllAddresses = value;}
		}
		public bool IncludeAttachments
		{
			// When false, attachment rows are never read, so no attachment items are created,
			// stored or attached to any index.
			get{return includeAttachments;}
			set{includeAttachments = value;}
		}
		public bool LimitEmailsToContacts
		{
			// When true, a sender or recipient is filed only if its name attribute already existed
			// with at least the needed type, which the code marks as contactStatus QUERIED. The
			// two shorter constructors pass true, which replaces the field's false default.
			get{return limitEmailToContacts;}
			set{limitEmailToContacts = value;}
		}
		public bool TraceOn
		{
			// Gates every Trace.WriteLineIf call in the class. The Trace.Indent and Trace.Unindent
			// calls run whatever its value.
			get{return traceOn;}
			set{traceOn = value;}
		}
		
		// class member references
		private MetaDataManager dataMgr = null;
		/// <summary>
		/// Connection opened by the constructor. It serves item, folder, table and user-alias
		/// lookups for the whole life of the instance.
		/// </summary>
		private OutlookConnection outlookDb = null;
		private bool outlookCurrentUserAssigned = false;
		/// <summary>
		/// Aliases of the current Outlook user, loaded on the first ProcessOutlookMailAdd or
		/// ProcessOutlookChange call; outlookCurrentUserAssigned records that the load happened.
		/// Lookups use lower-cased names and addresses, and a hit keeps that person out of mail
		/// filing.
		/// </summary>
		private Hashtable currentUserHash = null;
		/// <summary>
		/// Holds the attachment table, the recipient table and the per-type item tables, so rows
		/// built in GetListenerItemFromChangeInfo have known schemas.
		/// </summary>
		private DataSet outlookDataSet = null;
		private bool includeAttachments = true;
		private bool includeAllAddresses = false;
		private DataTable attachmentTable = null;
		private DataTable recipientTable = null;
		private bool limitEmailToContacts = false;
		/// <summary>
		/// Receives every index id to refresh and the per-folder sync progress. When the
		/// constructor is given null, it defaults to MetaDataPref.GetMetaDataPref().
		/// </summary>
		private MetaDataPref mdPref = null;
		/// <summary>
		/// Entry id and store id of the Deleted special folder, read once at construction.
		/// CreateChangedInfoFromEvent uses it to turn any event raised from that folder into a
		/// deletion.
		/// </summary>
		private OutlookFolderInfo deletedInfo;
		private bool traceOn = false;
		
		/// <summary>
		/// Full Constructor for OutlookSynchronizer that defines all members
		/// </summary>
		/// <param name="outlookConnection"></param>
		/// <param name="dataManager"></param>
		/// <param name="metaPreferences"></param>
		/// <param name="onlyProcessEmailFromContacts"></param>
		/// <param name="includeEmailAttachments"></param>
		public OutlookSynchronizer(OutlookConnection outlookConnection,
		   MetaDataManager dataManager,	MetaDataPref metaPreferences, bool onlyProcessEmailFromContacts,
		   bool includeEmailAttachments)
		{			  
			// A null connection or data manager throws ArgumentNullException. The catch logs it
			// through ExceptionHandler and rethrows, so construction fails. The connection is
			// opened only when it is not already open, and the Deleted folder is resolved once.
			// The attachment and recipient tables are created in outlookDataSet under fixed names
			// before any item can be processed.
			try
			{
				// check for null outlook connection
				
				if (outlookConnection == null)
				{
					throw new ArgumentNullException("outlookConnection");
				}
				
				// check for null data manager
				
				if (dataManager == null)
				{
					throw new ArgumentNullException("dataManager");
				}

				outlookDb = outlookConnection;
				dataMgr = dataManager;
				if (metaPreferences == null)
				{
					mdPref = MetaDataPref.GetMetaDataPref();
				}
				else
				{
					mdPref = metaPreferences;
				}
				limitEmailToContacts = onlyProcessEmailFromContacts;
				includeAttachments = includeEmailAttachments;
				outlookDataSet = new DataSet();
				if (!outlookDb.IsOpen())
				{
					outlookDb.Open();
				}
				
				deletedInfo = outlookDb.GetSpecialFolder(OutlookSpecialFolders.Deleted);
				attachmentTable = outlookDb.GetAttachmentTable(outlookDataSet,"AttachmentItem");
			    recipientTable = outlookDb.GetRecipientTable(outlookDataSet,"RecipientItem");
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error constructing new outlook synchronizer", exc);
				throw exc;
			}
		}
				
		/// <summary>
		/// Condensed constructor for OutlookSynchronizer that provides defaults
		/// for limitEmailToContacts (true) and includeAttachments (true)
		/// </summary>
		/// <param name="outlookConnection"></param>
		/// <param name="dataManager"></param>
		/// <param name="metaPreferences"></param>
		public OutlookSynchronizer(OutlookConnection outlookConnection,
			MetaDataManager dataManager, MetaDataPref metaPreferences) : 
			this(outlookConnection, dataManager, metaPreferences, true, true)
		{}

		/// <summary>
		/// Condensed constructor for OutlookSynchronizer
		/// for limitEmailToContacts (true) and includeAttachments (true) and metaPreferences (null)
		/// </summary>
		/// <param name="outlookConnection"></param>
		/// <param name="dataManager"></param>
		public OutlookSynchronizer(OutlookConnection outlookConnection,
			MetaDataManager dataManager) : 
			this(outlookConnection, dataManager, null, true, true)
		{}

		/// <summary>
		/// Public method to synchronize all folders in the public list fully
		/// </summary>
		/// <param name="folders"></param>
		/// <returns></returns>
		public int FullSyncFolders(OutlookFolder[] folders)
		{
			// Walks each folder by index, from its saved SynchronizationCount up to the current
			// count inclusive, and queues each non-null item as a Change event. The queue is
			// processed once it holds more than ten entries. After each batch, the index reached
			// is saved to prefs and to the folder, and ProcessQueueStart is raised. Leftover
			// entries are processed after the loop, and the folder is marked synced with its full
			// count. Returns how many entries ProcessQueuedChanges handled without error across
			// all folders.
			try
			{
				Queue queue;
				int changeCount = 0;
				queue = new Queue();

				// The time passed to SetFolderSynced. It is the method's start time, or the start
				// of the most recent batch, because it is reset just before each batch runs.
				DateTime start = System.DateTime.Now;
				

				foreach(OutlookFolder folder in folders)
				{
					OutlookFolderInfo folderInfo = new OutlookFolderInfo();
					folderInfo.EntryId = folder.FolderEntryId;
					folderInfo.StoreId = folder.FolderStoreId;
					folderInfo.FolderPath = folder.GetPath();
					folderInfo.FolderName = folder.FolderName;
					folderInfo.SubFolderCount = folder.SubFolderCount;
					folderInfo.SynchronizationMode = folder.SynchronizationMode;
					// Taken once before the walk. It is both the loop's upper bound and the count
					// stored when the folder finishes.
					int itemCount = folder.GetCount();
					folderInfo.LastSync = folder.LastSynced;
					folderInfo.ItemCount = folder.SynchronizationCount;
					string appId = folder.FolderStoreId;
					// The bounds are inclusive, so the saved index is read again on resume,
					// because a checkpoint stores the index of the last queued item. Example: with
					// SynchronizationCount 1 and 25 non-null items, batches fire at i = 11 and i =
					// 22, each saving that i. Items 23 to 25 are processed after the loop.
					for(int i=folder.SynchronizationCount; i<=itemCount; i++)
					{
						object outlookItem = folder.GetRawOutlookItem(i); 
						if (outlookItem != null)
						{
							OutlookItemsEventArgs args = new OutlookItemsEventArgs(folder.FolderName, folder.FolderEntryId, folder.FolderStoreId, outlookItem, OutlookChangeType.Change);
							queue.Enqueue(args);
							// More than ten means a batch runs with eleven queued entries.
							if (queue.Count > 10)
							{
								start = System.DateTime.Now;
								changeCount += ProcessQueuedChanges(queue);
								queue.Clear();
								// Progress is saved only after ProcessQueuedChanges returns for
								// the batch. That call logs and skips failing entries, so a
								// checkpoint can pass over items that were not stored.
								folderInfo.ItemCount = i;
								WriteFolderInfoToPrefs(folderInfo);
								folder.SynchronizationCount = i;
								if (processQueueStart != null)
								{
									processQueueStart(this, EventArgs.Empty);
								}
							}
						}
					}
					// Processes what is left of this folder before the next folder starts.
					// ProcessQueuedChanges empties the queue, so no entry carries over between
					// folders.
					if (queue.Count > 0)
					{
						changeCount += ProcessQueuedChanges(queue);
					}
					// Marks the whole folder done with the count taken before the walk, even when
					// some indexes returned null and were skipped.
					folder.SetFolderSynced(itemCount, start);
					folderInfo.ItemCount = itemCount;
					WriteFolderInfoToPrefs(folderInfo);
				}
				return changeCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error full syncing folders", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Public method to synchronizes all folders in the public list using the
		/// fast method
		/// </summary>
		/// <param name="folders"></param>
		/// <returns></returns>
		public int FastSyncFolders(OutlookFolder[] folders)
		{
			// Same batching and checkpointing as FullSyncFolders. The difference is that the
			// folder is first restricted to items changed since LastSynced, and that restricted
			// view is walked from its last index down to 1.
			try
			{
				Queue queue;
				int changeCount = 0;
				queue = new Queue();

				DateTime start = System.DateTime.Now;

				foreach(OutlookFolder folder in folders)
				{
					OutlookFolderInfo folderInfo = new OutlookFolderInfo();
					folderInfo.EntryId = folder.FolderEntryId;
					folderInfo.StoreId = folder.FolderStoreId;
					folderInfo.FolderPath = folder.GetPath();
					folderInfo.FolderName = folder.FolderName;
					folderInfo.SubFolderCount = folder.SubFolderCount;
					folderInfo.SynchronizationMode = folder.SynchronizationMode;
					int itemCount = folder.GetCount();
					folderInfo.LastSync = folder.LastSynced;
					folderInfo.ItemCount =  folder.SynchronizationCount;
					string appId = folder.FolderStoreId;
					// The restriction changes what GetCount and GetRawOutlookItem see, so the loop
					// bound is read after it. itemCount above keeps the unrestricted count, which
					// SetFolderSynced receives at the end.
					folder.RestrictFolderByDate(folder.LastSynced);
					for(int i=folder.GetCount(); i>=1; i--)
					{
						object outlookItem = folder.GetRawOutlookItem(i); 
						if (outlookItem != null)
						{
							OutlookItemsEventArgs args = new OutlookItemsEventArgs(folder.FolderName, folder.FolderEntryId, folder.FolderStoreId, outlookItem, OutlookChangeType.Change);
							queue.Enqueue(args);
							if (queue.Count > 10)
							{
								start = System.DateTime.Now;
								changeCount += ProcessQueuedChanges(queue);
								queue.Clear();
								// Here i counts down, so the saved ItemCount is the lowest
								// restricted index reached so far, not a position in the full
								// folder.
								folderInfo.ItemCount = i;
								WriteFolderInfoToPrefs(folderInfo);
								folder.SynchronizationCount = i;
								if (processQueueStart != null)
								{
									processQueueStart(this, EventArgs.Empty);
								}
							}
						}
					}
					// The restriction is lifted before the leftover entries are processed.
					// ProcessQueuedChanges then resolves them against the unrestricted folder.
					folder.UnRestrictFolder();
					if (queue.Count > 0)
					{
						changeCount += ProcessQueuedChanges(queue);
					}
					folder.SetFolderSynced(itemCount, start);
					folderInfo.ItemCount = itemCount;
					WriteFolderInfoToPrefs(folderInfo);
				}
				return changeCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error fast syncing folders", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Function to process mail added to a folder. The sender and recipients
		/// are analyzed to update indexes and folders.
		/// Meant instead of ProcessOutlookChange for speed
		/// </summary>
		/// <param name="changeInfo"></param>
		/// <returns></returns>
		public MetaDataItem[] ProcessOutlookMailAdd(OutlookItemChangedInfo changeInfo)
		{
			// Mail-oriented version of the Add path. It stores the item and its attachments, then
			// files the sender and, where recipient rows were read, each To, CC or BCC recipient,
			// using inline code that follows the same rules as AssignToMailFolder. Returns the
			// main item followed by its attachment items. Any exception is logged and rethrown.
			try
			{
				ListenerOutlookItem listenerItem;
				listenerItem.OutlookMetaDataItem = null;
				listenerItem.AttachmentItems = null;
				int count = 0;

				bool isValidContact = false;
				MetaDataItem metaDataItem;
				Hashtable replyAttributes;
				Hashtable categorizationAttributes;
				
				// The current user's aliases are loaded once per instance and reused by every
				// later call.
				if (!outlookCurrentUserAssigned)
				{
					System.Diagnostics.Trace.WriteLineIf(traceOn,"Looking all aliases for current user");
					this.currentUserHash = outlookDb.GetAllCurrentUserAddresses();
					outlookCurrentUserAssigned = true;
				}
				if (changeInfo.ItemType != null && OutlookItem.IsValidType(changeInfo.ItemType.ToString()))
				{
					count++;
					System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing Add Change");
					System.Diagnostics.Trace.Indent();
					listenerItem = this.GetListenerItemFromChangeInfo(changeInfo);
					if (listenerItem.OutlookMetaDataItem != null)
					{
						// ItemCreated false means an existing record was found, so it and its
						// attachments are deleted before the reinsert. A freshly mapped item gets
						// a new GUID instead.
						if (!listenerItem.ItemCreated)
						{
							// case where add was really a move
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Add Change being reprocessed as a move: issueing delete from old object");
							dataMgr.Database.DeleteObject(listenerItem.OutlookMetaDataItem);
							if (listenerItem.AttachmentItems != null)
							{
								foreach(MetaDataItem a in listenerItem.AttachmentItems)
								{
									dataMgr.Database.DeleteObject(a);
								}
							}
						}
						else
						{
							// generating a new guid (letting the delete proceed quietly if item exists)
							listenerItem.OutlookMetaDataItem.ItemId = Guid.NewGuid().ToString();
						}
						metaDataItem = listenerItem.OutlookMetaDataItem;
						// DeleteObject runs ahead of InsertObject in both cases, so a record
						// matching the item is removed before the insert and a repeat of the same
						// add does not leave two copies.
						dataMgr.Database.DeleteObject(metaDataItem);
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Creating outlook item: " + metaDataItem.ItemName);
						System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook item id: " + metaDataItem.ItemFirstApplicationId);
						System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook store id: " + metaDataItem.ItemSecondApplicationId);
						dataMgr.Database.InsertObject(metaDataItem);
						if (listenerItem.AttachmentItems != null)
						{
							foreach(MetaDataItem a in listenerItem.AttachmentItems)
							{
								dataMgr.Database.DeleteObject(a);
								dataMgr.Database.InsertObject(a);
							}
						}
		
						// The base attribute set every Outlook item gets: an OUTLOOK ITEMS
						// category and, when the folder name is known, a group named after that
						// folder with Ignore relevance. Keys are upper-cased names, the form every
						// later Contains and Add on these tables uses.
						categorizationAttributes = new Hashtable();
						categorizationAttributes.Add("Outlook Items".ToUpper(),dataMgr.CreateAttr("Outlook Items",MetaDataAttr.AttrTypes.Category,AttrIndexRelevance.Normal));
						if (changeInfo.FolderName != null)
						{
							if (!categorizationAttributes.Contains(changeInfo.FolderName.ToUpper()))
							{
								categorizationAttributes.Add(changeInfo.FolderName.ToUpper(),dataMgr.CreateAttr(changeInfo.FolderName,MetaDataAttr.AttrTypes.Group,AttrIndexRelevance.Ignore));
							}
						}
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Item type " + changeInfo.ItemType.ToString());
						// Only MailItem and MailItemClass are filed here. Every other valid type
						// takes the else branch and returns null.
						if (changeInfo.ItemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItem") ||
							changeInfo.ItemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItemClass"))
						{
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing mail item");
							string senderEmailAddress = null;
							try
							{
								// The column lookup or the string cast throws when the row has no
								// usable SenderAddress. The empty catch leaves the address null,
								// and the sender is then worked out from the name.
								senderEmailAddress = (string)listenerItem.OutlookDataRow["SenderAddress"];
							}
							catch{}

							OutlookFolder outlookFolder = null;
							MetaDataFolder mailFolder = null;
							if (changeInfo.FolderEntryId != null && changeInfo.FolderStoreId != null)
							{
								outlookFolder = outlookDb.GetOutlookFolder(changeInfo.FolderEntryId, changeInfo.FolderStoreId);
							}
							if (outlookFolder != null)
							{
								System.Diagnostics.Trace.WriteLineIf(traceOn,"folder is not null");
								string str = outlookFolder.GetPath();
                                System.Diagnostics.Trace.WriteLineIf(traceOn, "folder path is " + str);
                                // When the Outlook path contains backslashes, only its last
                                // segment is kept and placed under the fixed scanned-content
                                // prefix; a path ending in \Inbox is looked up as prefix\Inbox
                                // under ROOT. A path with no backslash is first looked up bare. If
                                // that fails, the fallback's Substring(IndexOf + 1) starts at 0
                                // and puts the whole name under the prefix. mailFolder can still
                                // end up null, and then no per-sender subfolder is made.
                                if (str.IndexOf("\\") >= 0)
                                {
                                    str = "Jalrolio\\Scanned Content\\Outlook Items\\" + str.Substring(str.LastIndexOf("\\") + 1);
                                }
                                System.Diagnostics.Trace.WriteLineIf(traceOn, "folder path is " + str);
                                mailFolder = this.dataMgr.Database.GetFolderByPath("ROOT", str);
								if (mailFolder == null)
								{
									str = "Jalrolio\\Scanned Content\\Outlook Items\\" + str.Substring(str.IndexOf("\\")+1);
									mailFolder = dataMgr.Database.GetFolderByPath("ROOT",str);
								}
								// The Outlook folder wrapper is needed only for its path, so it is
								// disposed right after the lookup.
								outlookFolder.Dispose();
								outlookFolder = null;
							}
							metaDataItem = listenerItem.OutlookMetaDataItem;
							replyAttributes = new Hashtable();
							Hashtable emailAttrList = new Hashtable();
							// The category table is cloned, so sender attributes stay out of the
							// category table that the recipients loop clones below.
							emailAttrList = (Hashtable)categorizationAttributes.Clone();
							isValidContact = false;
							
							string senderName = metaDataItem.ItemName;
							string emailAddress = senderEmailAddress;
							string company = null;
							string companyStatus = "";
							string contactStatus = "";
							MetaDataAttr companyAttr = null;
							MetaDataAttr emailAttr = null;
							
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Starting assign to mail folder");
							// The display name is normalized first. With no address, the rule
							// server's first EmailAddress synonym for the name is used, or the
							// name itself if there is none. A name containing '@' after its first
							// character is replaced by its Person synonym when one exists. Both
							// name and address then pass through GetAttrNameByMergeAttrName, so
							// merged aliases become one attribute name. Example: with no
							// SenderAddress and no synonym, the normalized name serves as both
							// name and address.
							if (senderName != null)
							{
								senderName = NormalizeName(senderName);
								if (emailAddress == null || emailAddress.Trim().Length == 0)
								{
									if (senderName != null && senderName.Trim().Length > 0)
									{
										emailAddress = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.EmailAddress);
										if (emailAddress == null)
										{
											emailAddress = senderName;
										}
									}
								}
								if ((senderName == null || senderName.Trim().Length == 0) && emailAddress != null && emailAddress.Trim().Length > 0)
								{
									senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(emailAddress, MetaDataAttr.AttrTypes.Person);
								}
								else if (senderName != null && senderName.IndexOf("@")> 0)
								{
									string personName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName, MetaDataAttr.AttrTypes.Person);
									if (personName != null)
									{
										if (emailAddress == null || emailAddress.Trim().Length == 0)
										{
											emailAddress = senderName;
										}
										senderName = personName;
									}
								}
								else
								{
									senderName = NormalizeName(senderName);
								}

								// look for alternate names if email address contained
								senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
							}
							System.Diagnostics.Trace.WriteLineIf(traceOn, "Sender Name is: " + senderName);
							string lowerName = null;
							if (senderName != null)
							{
								lowerName = senderName.ToUpper();
							}
							// A name that contains '@' fills a still-null address. This covers
							// senders whose display name is itself an address.
							if (emailAddress == null && senderName != null && senderName.IndexOf("@") >= 0)
							{
								emailAddress = senderName;
							}
							string lowerEmail = null;
							if (emailAddress != null)
							{
								emailAddress = dataMgr.RuleServer.GetAttrNameByMergeAttrName(emailAddress);
								lowerEmail = emailAddress.ToUpper();
							}

							System.Diagnostics.Trace.WriteLineIf(traceOn, "Email address is: " + emailAddress);
							// Filing the sender needs a non-blank address. Without one, the sender
							// is skipped and only recipient rows can still be filed.
							if (lowerEmail != null && lowerEmail.Trim().Length > 0)
							{

								//reply-to attribute
								if (metaDataItem.ItemName != null && metaDataItem.ItemName.ToUpper().Equals(lowerEmail) 
									&& lowerName != null && !emailAttrList.Contains(lowerName) )
								{
									// This branch runs when the item's own name equals the
									// address, that is, the sender shows as a bare address. The
									// name is stored as an EmailAddress attribute with Highest
									// relevance. A new attribute takes contactStatus from
									// CreateAttr. An existing one of EmailAddress type or above
									// gives QUERIED. A lower type is raised, saved and marked
									// UPDATED.
									emailAttr = dataMgr.Database.GetAttrByName(senderName);
									if (emailAttr == null)
									{
										emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Highest, ref contactStatus);
									}
									else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.EmailAddress)
									{
										contactStatus = "QUERIED";
									}
									else
									{
										emailAttr.AttrType = MetaDataAttr.AttrTypes.EmailAddress;
										dataMgr.Database.UpdateObject(emailAttr);
										contactStatus = "UPDATED";
									}
									emailAttrList.Add(lowerName,emailAttr);
								}
								else
								{
									if (lowerName != null && !emailAttrList.Contains(lowerName))
									{
										// The normal case stores the name as a Person attribute
										// with Required relevance, with the same QUERIED, UPDATED
										// or CreateAttr status rules, and then adds the address as
										// its own EmailAddress attribute below.
										emailAttr = dataMgr.Database.GetAttrByName(senderName);
										if (emailAttr == null)
										{
											emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.Required,ref contactStatus);
										}
										else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.Person)
										{
											contactStatus = "QUERIED";
										}
										else
										{
											emailAttr.AttrType = MetaDataAttr.AttrTypes.Person;
											dataMgr.Database.UpdateObject(emailAttr);
											contactStatus = "UPDATED";
										}
										emailAttrList.Add(lowerName,emailAttr);
									}
									// The address is added only when its upper-cased key is
									// absent, so a name and an address that are the same text give
									// one entry.
									if (!emailAttrList.Contains(lowerEmail))
									{
										emailAttrList.Add(lowerEmail,dataMgr.CreateAttr(emailAddress,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Required));
									}
								}

								// With the limit off, the sender is always valid at this step.
								// With it on, only QUERIED counts, meaning the attribute already
								// existed with the needed type; a new or upgraded attribute leaves
								// the sender unfiled.
								if (!limitEmailToContacts || (limitEmailToContacts && contactStatus.Equals("QUERIED")))
								{
									isValidContact = true;
								}
								if (senderName != null && senderName.Trim().Length > 0 && emailAddress != null && emailAddress.Trim().Length > 0)
								{
									// Anyone in the current user's alias table is never filed. The
									// lookups use lower-case keys.
									if (currentUserHash.Contains(senderName.ToLower()) ||
										currentUserHash.Contains(emailAddress.ToLower()))
									{
										isValidContact = false;
									}
								}
								// replyAttributes is still empty for the sender, so in this chain
								// only the current-user tests can clear the flag.
								if (senderName != null && senderName.Trim().Length > 0 && currentUserHash.Contains(senderName.ToLower()))
								{
									isValidContact = false;
								}
								else if (emailAddress != null && emailAddress.Trim().Length > 0 && currentUserHash.Contains(emailAddress.ToLower()))
								{
									isValidContact = false;
								}
								else if (senderName != null && senderName.Trim().Length > 0 && replyAttributes.Contains(senderName.ToUpper()))
								{
									isValidContact = false;
								}
								else if (emailAddress != null && emailAddress.Trim().Length > 0 && replyAttributes.Contains(emailAddress.ToUpper()))
								{
									isValidContact = false;
								}
								if (!isValidContact)
								{
									System.Diagnostics.Trace.WriteLineIf(traceOn,"Contact is being skipped");
									if (limitEmailToContacts && contactStatus.Equals("QUERIED"))
									{
										System.Diagnostics.Trace.WriteLineIf(traceOn,"Inbound emails limited to contacts in Contact folder");
									}
								}
								if (isValidContact)
								{
									// The filed sender's upper-cased name and address are
									// remembered. The recipient loop below then skips anyone
									// matching them.
									if (senderName != null && senderName.Trim().Length > 0 && !replyAttributes.Contains(senderName.ToUpper()))
									{
										replyAttributes.Add(senderName.ToUpper(),null);
									}
									if (emailAddress != null && emailAddress.Trim().Length > 0 && !replyAttributes.Contains(emailAddress.ToUpper()))
									{
										replyAttributes.Add(emailAddress.ToUpper(),null);
									}
									
									// add company name if one exists and extract from email
									int idx = lowerEmail.IndexOf("@");
									// The company is taken from the address domain. The text after
									// '@' loses its last dot and what follows, then gets an
									// upper-case first letter and lower-case rest. Example: a
									// domain of ABC.DEF.GH gives Abc.def, and a domain with no dot
									// is kept whole. A single remaining character is simply
									// upper-cased.
									if (idx >= 0)
									{
										idx++;
										string str = lowerEmail.Substring(idx);
										int idx2 = str.LastIndexOf(".");
										if (idx2 >= 0)
										{
											str = str.Substring(0,idx2);
										}
										if (str != null && str.Trim().Length > 0)
										{
											if (str.Length > 1) 
											{
												str = str.Substring(0,1).ToUpper() + str.Substring(1).ToLower();
											}
											else
											{
												str = str.ToUpper();
											}
											str = this.dataMgr.RuleServer.GetAttrNameByMergeAttrName(str);
											company = str;
											// Any entry already under the company key is removed
											// first, so the Add below does not throw on a
											// duplicate key.
											if (emailAttrList.Contains(str.ToUpper()))
											{
												emailAttrList.Remove(str.ToUpper());
											}
											companyAttr = dataMgr.CreateAttr(str,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref companyStatus);
											emailAttrList.Add(str.ToUpper(),companyAttr);
										}
									}

									System.Diagnostics.Trace.WriteLineIf(traceOn, "Assigning object to folder");
									// Files the item and attachments under the sender's folder,
									// the combined index, and, when the status qualifies, the
									// Contacts and Companies folders.
									AssignObjectToFolders(senderName, emailAddress, company, companyAttr, metaDataItem, mailFolder, emailAttrList, companyStatus, contactStatus, listenerItem.AttachmentItems);
								}
							}
							else
							{
								System.Diagnostics.Trace.WriteLineIf(traceOn,"Null upper address value");
							}

							//recipient rows
							if (listenerItem.RecipientRows != null)
							{
								// Recipient rows exist only for sent-items folders or when
								// IncludeAllAddresses is on. They share replyAttributes with the
								// sender, so a recipient matching the sender or an earlier
								// recipient is skipped.
								foreach(DataRow row in listenerItem.RecipientRows)
								{
									IDictionaryEnumerator myEnum = categorizationAttributes.GetEnumerator();
									while ( myEnum.MoveNext() )
									{
										MetaDataAttr attrib = (MetaDataAttr)myEnum.Value;
										// The base attributes are set to AsPreferred for
										// recipients. Hashtable.Clone is shallow, so this changes
										// the same attribute objects that the sender's table held.
										attrib.AttrRelevance = AttrIndexRelevance.AsPreferred;
									}
									emailAttrList = new Hashtable();
									emailAttrList = (Hashtable)categorizationAttributes.Clone();
									senderName = null;
									emailAddress = null;
									if (row.Table.Columns.Contains("Type") && !row.IsNull("Type"))
									{
										int rowType = (int)row["Type"];
										// Only To, CC and BCC rows are filed. Rows of other types,
										// or without a Type column, are ignored.
										if (rowType == (int)RecipientTypes.To || rowType == (int)RecipientTypes.BCC || rowType == (int)RecipientTypes.CC)
										{
											// valid recipient
											isValidContact = true;
											company = null;
											companyAttr = null;
											emailAttr = null;
											companyStatus = "";
											contactStatus = "";
											if (row.Table.Columns.Contains("Name") && !row.IsNull("Name"))
											{
												senderName = (string)row["Name"];
											}
											if (row.Table.Columns.Contains("Address") && !row.IsNull("Address"))
											{
												emailAddress = (string)row["Address"];
											}
											if (senderName != null)
											{
												
												senderName = NormalizeName(senderName);

												if (emailAddress == null || emailAddress.Trim().Length == 0)
												{
													if (senderName != null && senderName.Trim().Length > 0)
													{
														emailAddress = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.EmailAddress);
														if (emailAddress == null)
														{
															emailAddress = senderName;
														}
													}
												}
												if ((senderName == null || senderName.Trim().Length == 0) && emailAddress != null && emailAddress.Trim().Length > 0)
												{
													senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(emailAddress,MetaDataAttr.AttrTypes.Person);
												}
												else if (senderName != null && senderName.IndexOf("@")> 0)
												{
													string personName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.Person);
													if (personName !=null)
													{
														if (emailAddress == null || emailAddress.Trim().Length == 0)
														{
															emailAddress = senderName;
														}
														senderName = personName;
													}
												}
												else
												{
													senderName = NormalizeName(senderName);
												}

												senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
											}
											lowerName = null;
											if (senderName != null)
											{
												lowerName = senderName.ToUpper();
											}
											if (emailAddress == null && senderName != null && senderName.IndexOf("@") >= 0)
											{
												emailAddress = senderName;
											}
											lowerEmail = null;
											if (emailAddress != null)
											{
												emailAddress = dataMgr.RuleServer.GetAttrNameByMergeAttrName(emailAddress);
												lowerEmail = emailAddress.ToUpper();
											}
											
											// For recipients, the current-user and already-filed
											// checks run before any attribute is looked up or
											// created, so skipped recipients create no attributes.
											if (senderName != null && senderName.Trim().Length > 0 && emailAddress != null && emailAddress.Trim().Length > 0)
											{
												if (currentUserHash.Contains(senderName.ToLower()) || 
													currentUserHash.Contains(emailAddress.ToLower()))
												{
													isValidContact = false;
												}
											}
											if (senderName != null && senderName.Trim().Length > 0 && currentUserHash.Contains(senderName.ToLower()))
											{
												isValidContact = false;
											}
											else if (emailAddress != null && emailAddress.Trim().Length > 0 && currentUserHash.Contains(emailAddress.ToLower()))
											{
												isValidContact = false;
											}
											else if (senderName != null && senderName.Trim().Length > 0 && replyAttributes.Contains(senderName.ToUpper()))
											{
												isValidContact = false;
											}
											else if (emailAddress != null && emailAddress.Trim().Length > 0 && replyAttributes.Contains(emailAddress.ToUpper()))
											{
												isValidContact = false;
											}
											// Only a recipient that passed the checks and has a
											// non-blank address gets attributes and filing.
											if (isValidContact && lowerEmail != null && lowerEmail.Trim().Length > 0)
											{
												//reply-to attribute
												if (metaDataItem.ItemName != null && metaDataItem.ItemName.ToUpper().Equals(lowerEmail) 
													&& lowerName != null && !emailAttrList.Contains(lowerName) )
												{
													emailAttr = dataMgr.Database.GetAttrByName(senderName);
													if (emailAttr == null)
													{
														emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Highest,ref contactStatus);
													}
													else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.EmailAddress)
													{
														contactStatus = "QUERIED";
													}
													else
													{
														emailAttr.AttrType = MetaDataAttr.AttrTypes.EmailAddress;
														dataMgr.Database.UpdateObject(emailAttr);
														contactStatus = "UPDATED";
													}
													emailAttrList.Add(lowerName,emailAttr);
												}
												else
												{
													if (lowerName != null && !emailAttrList.Contains(lowerName))
													{
														emailAttr = dataMgr.Database.GetAttrByName(senderName);
														if (emailAttr == null)
														{
															emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.Required, ref contactStatus);
														}
														else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.Person)
														{
															contactStatus = "QUERIED";
														}
														else
														{
															emailAttr.AttrType = MetaDataAttr.AttrTypes.Person;
															dataMgr.Database.UpdateObject(emailAttr);
															contactStatus = "UPDATED";
														}
														emailAttrList.Add(lowerName,emailAttr);
													}
													if (!emailAttrList.Contains(lowerEmail))
													{
														emailAttrList.Add(lowerEmail,dataMgr.CreateAttr(emailAddress,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Required));
													}
												}
												// Validity is decided again by the contact limit
												// alone, using the contactStatus just set by the
												// attribute lookup.
												isValidContact = false;
												if (!limitEmailToContacts || (limitEmailToContacts && contactStatus.Equals("QUERIED")))
												{
													isValidContact = true;
												}
												if (isValidContact)
												{
													if (senderName != null && senderName.Trim().Length > 0 && !replyAttributes.Contains(senderName.ToUpper()))
													{
														replyAttributes.Add(senderName.ToUpper(),null);
													}
													if (emailAddress != null && emailAddress.Trim().Length > 0 && !replyAttributes.Contains(emailAddress.ToUpper()))
													{
														replyAttributes.Add(emailAddress.ToUpper(),null);
													}
									
													// add company name if one exists and extract from email
													int idx = lowerEmail.IndexOf("@");
													if (idx >= 0)
													{
														idx++;
														string str = lowerEmail.Substring(idx);
														int idx2 = str.LastIndexOf(".");
														if (idx2 >= 0)
														{
															str = str.Substring(0,idx2);
														}
														if (str != null && str.Trim().Length > 0)
														{
															if (str.Length > 1) 
															{
																str = str.Substring(0,1).ToUpper() + str.Substring(1).ToLower();
															}
															else
															{
																str = str.ToUpper();
															}
															str = this.dataMgr.RuleServer.GetAttrNameByMergeAttrName(str);
															company = str;
															if (emailAttrList.Contains(str.ToUpper()))
															{
																emailAttrList.Remove(str.ToUpper());
															}
															companyAttr = dataMgr.CreateAttr(str,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref companyStatus);
															emailAttrList.Add(str.ToUpper(),companyAttr);
														}
													}
													AssignObjectToFolders(senderName, emailAddress, company, companyAttr, metaDataItem, mailFolder, emailAttrList, companyStatus, contactStatus, listenerItem.AttachmentItems);
												}
											}
										}
									}
								}
							}
						}
						else
						{
							// Non-mail types return null here, after the item and attachments were
							// already stored above. This method does no filing for them.
							return null;
						}
					}
					System.Diagnostics.Trace.Unindent();
				}

				// Element 0 is the main item, which may be null, and the attachment items follow
				// in order. With no attachments, or an invalid item type, the array has exactly
				// one element.
				int itemCount = 1;
				if (listenerItem.AttachmentItems != null)
				{
					itemCount += listenerItem.AttachmentItems.Count;
				}
				MetaDataItem[] returnList = new MetaDataItem[itemCount];
				returnList[0] = listenerItem.OutlookMetaDataItem;
				for(int i=1; i<itemCount; i++)
				{
					int j = i-1;
					returnList[i] = (MetaDataItem)listenerItem.AttachmentItems[j];
				}
				return returnList;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing outlook change",exc);
				throw exc;
			}
		}

		/// <summary>
		/// Processes a MetaDataIitem from an OutlookItemChangedInfo struct
		/// </summary>
		/// <param name="changeInfo"></param>
		/// <returns></returns>
		public MetaDataItem ProcessOutlookChange(OutlookItemChangedInfo changeInfo)
		{
			// Handles one queued change. Add stores the item afresh. Delete removes the record
			// found by entry id. Change updates an existing record in place, or stores a new one
			// if none was found. Each stored item is then filed through AssignOutlookObject.
			// Returns the item handled, or null for Delete and for invalid types.
			try
			{
				ListenerOutlookItem listenerItem;
				bool twiceDeleted = false;
				listenerItem.OutlookMetaDataItem = null;
				int count = 0;
				if (!outlookCurrentUserAssigned)
				{
					System.Diagnostics.Trace.WriteLineIf(traceOn,"Looking all aliases for current user");
					this.currentUserHash = outlookDb.GetAllCurrentUserAddresses();
					outlookCurrentUserAssigned = true;
				}
				if (changeInfo.ItemType != null && OutlookItem.IsValidType(changeInfo.ItemType.ToString()))
				{
					count++;
					switch(changeInfo.ItemChangeType)
					{
						case OutlookChangeType.Add:
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing Add Change");
							System.Diagnostics.Trace.Indent();
							listenerItem = this.GetListenerItemFromChangeInfo(changeInfo);
							if (listenerItem.OutlookMetaDataItem != null)
							{
								// twiceDeleted stays false in this method, so this branch runs on
								// every Add. The found record and its attachments are deleted, and
								// ItemCreated is forced to true, which makes AssignOutlookObject
								// insert the item again under the new GUID.
								if (!twiceDeleted)
								{
									// case where add was really a move
									System.Diagnostics.Trace.WriteLineIf(traceOn,"Add Change being reprocessed as a move: issueing delete from old object");
									dataMgr.Database.DeleteObject(listenerItem.OutlookMetaDataItem);
									listenerItem.ItemCreated = true;
									if (listenerItem.AttachmentItems != null)
									{
										foreach(MetaDataItem a in listenerItem.AttachmentItems)
										{
											dataMgr.Database.DeleteObject(a);
										}
									}
								}
								// generating a new guid (letting the delete proceed quietly if item exists)
								listenerItem.OutlookMetaDataItem.ItemId = Guid.NewGuid().ToString();
								AssignOutlookObject(changeInfo, listenerItem);
							}
							System.Diagnostics.Trace.Unindent();
							break;
						case OutlookChangeType.Delete:
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing Delete change");
							System.Diagnostics.Trace.Indent();
							// A deletion is looked up by the item's entry id alone, without the
							// store id. Only the record returned is deleted.
							MetaDataItem deleteItem = dataMgr.Database.GetObjectFromApplicationId(changeInfo.ItemEntryId);
							if (deleteItem != null)
							{

								System.Diagnostics.Trace.WriteLineIf(traceOn,"Deleting outlook item: " + deleteItem.ItemName);
								System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook item id: " + deleteItem.ItemFirstApplicationId);
								System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook store id: " + deleteItem.ItemSecondApplicationId);
								dataMgr.Database.DeleteObject(deleteItem);
							}
							System.Diagnostics.Trace.Unindent();
							break;
						case OutlookChangeType.Change:
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing Change change");
							System.Diagnostics.Trace.Indent();
							listenerItem = this.GetListenerItemFromChangeInfo(changeInfo);
							// For an existing record, UpdateObject saves the refreshed fields, and
							// the attachments, which GetListenerItemFromChangeInfo already deleted
							// from storage, are rebuilt by delete and insert before filing.
							if (listenerItem.OutlookMetaDataItem != null && !listenerItem.ItemCreated)
							{
								System.Diagnostics.Trace.WriteLineIf(traceOn,"Update outlook item: " + listenerItem.OutlookMetaDataItem.ItemName);
								System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook item id: " + listenerItem.OutlookMetaDataItem.ItemFirstApplicationId);
								System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook store id: " + listenerItem.OutlookMetaDataItem.ItemSecondApplicationId);
								dataMgr.Database.UpdateObject(listenerItem.OutlookMetaDataItem);
								if (listenerItem.AttachmentItems != null)
								{
									foreach(MetaDataItem a in listenerItem.AttachmentItems)
									{
										dataMgr.Database.DeleteObject(a);
										dataMgr.Database.InsertObject(a);
									}
								}
								AssignOutlookObject(changeInfo,listenerItem);
							}
							else if (listenerItem.OutlookMetaDataItem != null)
							{
								// No stored record but a freshly mapped item: ItemCreated is true,
								// so AssignOutlookObject inserts it before filing.
								System.Diagnostics.Trace.WriteLineIf(traceOn,"Old outlook item not found, adding item to database");
								AssignOutlookObject(changeInfo, listenerItem);
							}

							System.Diagnostics.Trace.Unindent();
							break;
					}
				}
				// Delete never assigns listenerItem, so it returns the null set at the start. An
				// invalid type does the same.
				return listenerItem.OutlookMetaDataItem;
			}
			catch(Exception exc)
			{	
				ExceptionHandler.HandleMethodException("Error processing outlook change",exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Processes all items in a queue
		/// </summary>
		/// <param name="changes"></param>
		/// <returns></returns>
		public int ProcessQueuedChanges(Queue changes)
		{
			// Drains the queue completely, one entry per pass. Returns how many entries reached
			// ProcessOutlookChange and came back without throwing. A null queue throws
			// ArgumentNullException, which is logged and rethrown. The queue is empty on return,
			// so callers can reuse it.
			try
			{
				if (changes == null)
				{
					throw new ArgumentNullException("changes");
				}
				int changeCount = 0;
				while(changes.Count > 0)
				{
					System.Diagnostics.Trace.WriteLineIf(traceOn,"***************************************** ");
					System.Diagnostics.Trace.WriteLineIf(traceOn,System.DateTime.Now.ToString());
					System.Diagnostics.Trace.WriteLineIf(traceOn,"");
					System.Diagnostics.Trace.WriteLineIf(traceOn, "Starting processing of " + changes.Count.ToString());
					System.Diagnostics.Trace.Indent();
					Object changeObj = changes.Dequeue();
					try
					{
						OutlookItemChangedInfo changeInfo = new OutlookItemChangedInfo();
						// Types are matched exactly with GetType().Equals, so a subclass of either
						// accepted type is skipped like any other object. An event that
						// CreateChangedInfoFromEvent rejects is skipped and not counted.
						if (changeObj.GetType().Equals(typeof(OutlookItemsEventArgs)))
						{			
							if (!this.CreateChangedInfoFromEvent((OutlookItemsEventArgs)changeObj, ref changeInfo))
							{
								continue;
							}
						}
						else if (changeObj.GetType().Equals(typeof(OutlookItemChangedInfo)))
						{
							changeInfo = (OutlookItemChangedInfo)changeObj;
						}
						else
						{
							continue;
						}
						this.ProcessOutlookChange(changeInfo);
						changeCount++;
					}
					catch(Exception exc)
					{
						// An error for one entry is logged and swallowed, so the rest of the queue
						// still runs. That entry is not counted.
						ExceptionHandler.HandleMethodException("Error processing outlook item into Jalrolio",exc);
					}
					System.Diagnostics.Trace.Unindent();
				}
				return changeCount;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error processing queued changes",exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Function to dispose of all memory used ni the local instance
		/// </summary>
		public void Dispose()
		{
			// Drops references, disposes the data set and both tables, then forces a garbage
			// collection. The instance cannot process anything afterward, since the processing
			// methods use these fields. Any exception, such as the null data set on a second call,
			// is swallowed.
			try
			{
				dataMgr = null;
				outlookDb = null;
				currentUserHash = null;
				this.outlookDataSet.Dispose();
				this.outlookDataSet = null;
				this.attachmentTable.Dispose();
				this.attachmentTable = null;
				this.recipientTable.Dispose();
				this.recipientTable = null;
				this.mdPref = null;
				GC.Collect();
			}
			catch {}
		}
		
		#region private methods
		private void WriteFolderInfoToPrefs(OutlookFolderInfo folderInfo)
		{
			// Stores one entry per folder in the SCANNED OUTLOOK FOLDERS preference list, keyed by
			// the folder's entry id. The five values are store id, synchronization mode name,
			// path, processed item count and last sync time, all as strings, so readers must parse
			// the count and the time. Enum.GetName returns null for a mode value the enum does not
			// define.
			try
			{
				MetaDataPrefListValue mdValue = new MetaDataPrefListValue();
				mdValue.PrefKey = folderInfo.EntryId;
				mdValue.PrefValue1 = folderInfo.StoreId;
				mdValue.PrefValue2 = Enum.GetName(typeof(OutlookSynchronizationMode),folderInfo.SynchronizationMode);
				mdValue.PrefValue3 = folderInfo.FolderPath;
				mdValue.PrefValue4 = folderInfo.ItemCount.ToString();
				mdValue.PrefValue5 = folderInfo.LastSync.ToString();
				mdValue.PrefKey = folderInfo.EntryId;
				this.mdPref.SetPrefListValue("SCANNED OUTLOOK FOLDERS",mdValue);

			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error writing folder info to prefs", exc);
				throw exc;
			}
		}


		/// <summary>
		/// Structure an Outlook Table is mapping to determine how to convert
		/// outlook format to MetaDataItem format
		/// </summary>
		private struct ItemMappings
		{
			/// <summary>
			/// Each field names a DataRow column for one item role: Path feeds ItemDescription,
			/// Name feeds ItemName, Size feeds ItemNumeric and Modified feeds ItemDate. Type is a
			/// literal type label, not a column. The two app id fields name the Outlook entry and
			/// store id columns. A null column name makes that role fall back to a default.
			/// </summary>
			public string Path;
			public string Name;
			public string Size;
			public string Modified;
			public string Type;
			public string FirstAppId;
			public string SecondAppId;
		}
		private MetaDataItem CreateItemFromMapping(DataRow row, ItemMappings map)
		{
			// Reads each mapped column from the row, where a null column name or a DBNull value
			// falls back to a default. Returns a new MetaDataItem with a fresh GUID as its id.
			try
			{
				string path;
				if (map.Path != null && !row.IsNull(map.Path))
				{
					path = (string)row[map.Path];
				}
				else
				{
					path= null;
				}
				string name;
				if (map.Name != null && !row.IsNull(map.Name))
				{
					name= (string)row[map.Name];
				}
				else
				{
					name= null;
				}
				DateTime modified;
				if (map.Modified != null && !row.IsNull(map.Modified))
				{
					modified = (DateTime)row[map.Modified];
				}
				else
				{
					// A missing date becomes the year-4501 placeholder. GetAttrsForDate returns
					// null for that year, so such items get no year, month or day attributes.
					modified = new DateTime(4501,1,1);
				}
				long size;
				if (map.Size != null && !row.IsNull(map.Size))
				{
					// The column value must be a boxed int. Any other numeric type makes the
					// unboxing cast throw, which is logged and rethrown.
					size = (int)row[map.Size];
				}
				else
				{
					size = 0;
				}
				string type = map.Type;
				string firstAppId=null;
				string secondAppId = null;
				// The null tests use the fixed EntryID and StoreId column names, while the values
				// are read through the mapping's FirstAppId and SecondAppId. IsNull throws if the
				// fixed column is missing from the row.
				if (!row.IsNull("EntryID"))
				{
					firstAppId= (string)row[map.FirstAppId];
				}
				if (!row.IsNull("StoreId"))
				{
					secondAppId = (string)row[map.SecondAppId];
				}
				MetaDataItem item = new MetaDataItem(Guid.NewGuid().ToString(),path,name,size,modified,type,firstAppId,secondAppId);
				return item;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating meta data item from mapping",exc);
				throw exc;
			}
		}
		
		private MetaDataItem UpdateItemFromMapping(DataRow row, ItemMappings map, MetaDataItem item)
		{
			// Same column reads and defaults as CreateItemFromMapping. A null item gets a new one
			// with a fresh GUID. Otherwise the existing item's fields are overwritten in place and
			// its id is kept, so the stored record can be updated rather than replaced.
			try
			{
				string path;
				if (map.Path != null && !row.IsNull(map.Path))
				{
					path = (string)row[map.Path];
				}
				else
				{
					path= null;
				}
				string name;
				if (map.Name != null && !row.IsNull(map.Name))
				{
					name= (string)row[map.Name];
				}
				else
				{
					name= null;
				}
				DateTime modified;
				if (map.Modified != null && !row.IsNull(map.Modified))
				{
					modified = (DateTime)row[map.Modified];
				}
				else
				{
					modified = new DateTime(4501,1,1);
				}
				long size;
				if (map.Size != null && !row.IsNull(map.Size))
				{
					size = (int)row[map.Size];
				}
				else
				{
					size = 0;
				}
				string type = map.Type;
				string firstAppId=null;
				string secondAppId = null;
				if (!row.IsNull("EntryID"))
				{
					firstAppId= (string)row[map.FirstAppId];
				}
				if (!row.IsNull("StoreId"))
				{
					secondAppId = (string)row[map.SecondAppId];
				}
				if (item == null)
				{
					item = new MetaDataItem(Guid.NewGuid().ToString(),path,name,size,modified,type,firstAppId,secondAppId);
				}
				else
				{
					item.ItemDescription = path;
					item.ItemName = name;
					item.ItemNumeric = size;
					// ItemDate is assigned only when it differs. GetListenerItemFromChangeInfo
					// compares the dates before and after this call to decide whether old date
					// indexes must be removed.
					if (!modified.Equals(item.ItemDate))
					{
						item.ItemDate = modified;
					}
					item.ItemType = type;
					item.ItemFirstApplicationId = firstAppId;
					item.ItemSecondApplicationId = secondAppId;
				}
				return item;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating meta data item from mapping",exc);
				throw exc;
			}
		}

		/// <summary>
		/// Structure used to pass outlook item as well as other item in the same event
		/// </summary>
		private struct ListenerOutlookItem
		{
			/// <summary>
			/// The item being stored: either a new one mapped from Outlook, or the existing record
			/// updated in place. Null when nothing could be read or mapped.
			/// </summary>
			public MetaDataItem OutlookMetaDataItem;
			/// <summary>
			/// Year, month and day attributes for the item's previous date, set only when an update
			/// changed the date. AssignOutlookObject uses them to remove the item's old date
			/// indexes.
			/// </summary>
			public MetaDataAttr[] OldDateList;
			/// <summary>
			/// True when the item was built fresh from the Outlook object. Such an item is not yet
			/// stored, so AssignOutlookObject must insert it.
			/// </summary>
			public bool ItemCreated;
			/// <summary>
			/// The Outlook fields read for the item. Later steps look up SenderAddress and
			/// CompanyName in it.
			/// </summary>
			public DataRow OutlookDataRow;
			/// <summary>
			/// Items of type Outlook Attachment, one for each attachment with a usable display or
			/// file name. Null when attachments were not read.
			/// </summary>
			public System.Collections.ArrayList AttachmentItems;
			/// <summary>
			/// Recipient rows, read only for sent-items folders or when IncludeAllAddresses is on.
			/// Null otherwise, or when reading fails.
			/// </summary>
			public DataRow[] RecipientRows;

		}
		private ListenerOutlookItem GetListenerItemFromChangeInfo(OutlookItemChangedInfo changeInfo)
		{
			try
			{
				// Finds the stored records for the item, then reads the live Outlook object. An
				// item with no record is mapped as new; one with a record is updated from the
				// current fields. Both paths rebuild attachments and may read recipients, then
				// dispose the wrapper and release the COM object. If the Outlook object can no
				// longer be fetched, the result carries no item.
				ListenerOutlookItem result = new ListenerOutlookItem();
				MetaDataItem[] items = dataMgr.Database.GetObjectsFromApplicationIds(changeInfo.ItemEntryId, changeInfo.FolderStoreId);
				if (items == null)
				{
					// A null result from the lookup by entry id and store id is retried with the
					// entry id alone. An empty array does not trigger the retry.
					items = dataMgr.Database.GetObjectsFromApplicationIds(changeInfo.ItemEntryId,null);
				}
				MetaDataItem obj = null;
				if (items != null)
				{
					foreach(MetaDataItem item in items)
					{
						// Attachment records copy the parent's application ids, so the same lookup
						// returns them. They are deleted here and rebuilt below. Of the other
						// records, the last one returned becomes obj.
						if (item.ItemType.Equals("Outlook Attachment"))
						{
							dataMgr.Database.DeleteObject(item);
						}
						else
						{
							obj = item;
						}
					}
				}
				if (obj == null)
				{
					// Null here means the item can no longer be reached under these ids. The
					// result then stays empty and nothing is stored.
					object outlookObj = outlookDb.GetOutlookObject(changeInfo.ItemEntryId, changeInfo.FolderStoreId);
					//check for null here in case the add is really the result of a move
					if (outlookObj != null)
					{
						// The item-type table gives the schema, and the column list for the type
						// narrows it, so FillDataRow fills only the columns the mapping reads.
						DataTable table = outlookDb.GetOutlookItemTable(outlookDataSet,changeInfo.ItemType, changeInfo.ItemType.ToString());
						string[] list = GetFolderColumnList(changeInfo.ItemType);
						DataTable columnTable = outlookDb.CreateColumnListTable(table,new ArrayList(list));
						OutlookItem listener = new OutlookItem(outlookObj,outlookObj.GetType(),changeInfo.FolderStoreId);
						result.OutlookDataRow = columnTable.NewRow();
						listener.FillDataRow(result.OutlookDataRow);
						// Types without a mapping leave ItemCreated false and the item null, so
						// callers store nothing for them.
						object mapper = GetItemMapping(outlookObj.GetType());
						if (mapper != null)
						{
							ItemMappings mapping = (ItemMappings)mapper;
							MetaDataItem item = CreateItemFromMapping(result.OutlookDataRow, mapping);
							result.OutlookMetaDataItem = item;
							result.ItemCreated = true;
						}
						else
						{
							result.ItemCreated = false;
							result.OutlookMetaDataItem = obj;
						}
						if (this.includeAttachments && listener != null && listener.HasAttachments())
						{
							DataRow[] arows = listener.GetAttachmentRows(this.attachmentTable);
							if (arows != null)
							{
								result.AttachmentItems = new ArrayList();
								foreach(DataRow row in arows)
								{
									string displayName = null;
									if (!row.IsNull("DisplayName"))
									{
										displayName = (string)row["DisplayName"];
									}
									if (displayName == null || displayName.Trim().Length == 0)
									{
										if (!row.IsNull("FileName"))
										{
											displayName = (string)row["FileName"];
										}
									}
									// The name falls back from DisplayName to FileName; with both
									// blank, the attachment is skipped. Each attachment copies the
									// parent's size, date and application ids. Its description
									// prefixes the parent's, so a mail with subject S gives the
									// description "Attachment: S".
									if (displayName != null && displayName.Trim().Length > 0)
									{
										string itemDescription = result.OutlookMetaDataItem.ItemDescription;
										if (itemDescription != null)
										{
											itemDescription = "Attachment: " + result.OutlookMetaDataItem.ItemDescription;
										}
										else
										{
											itemDescription = "Attachment";
										}
										MetaDataItem attachment = this.dataMgr.CreateItem(itemDescription,displayName,result.OutlookMetaDataItem.ItemNumeric,result.OutlookMetaDataItem.ItemDate,
											"Outlook Attachment",
											result.OutlookMetaDataItem.ItemFirstApplicationId,result.OutlookMetaDataItem.ItemSecondApplicationId);
										result.AttachmentItems.Add(attachment);
									}
								}
							}
						}
						// Recipients are read when IncludeAllAddresses is on, or when the folder
						// name, upper-cased, is SENTS or SENT ITEMS. A failure while reading them
						// leaves the rows null and processing goes on.
						if (this.includeAllAddresses || (changeInfo.FolderName != null && (changeInfo.FolderName.ToUpper().Equals("SENTS") || changeInfo.FolderName.ToUpper().Equals("SENT ITEMS"))))
						{
							if (listener.HasRecipients())
							{
								try
								{
									result.RecipientRows = listener.GetRecipientRows(recipientTable);
								}
								catch
								{
									result.RecipientRows = null;
								}
							}
						}
						listener.Dispose();
						listener = null;
					}
					if (outlookObj != null)
					{
						// The raw COM object is released explicitly once its fields have been
						// copied into the row.
						OutlookUtilityLibrary.ReleaseComObject(outlookObj);
						outlookObj = null;
					}
				}
				else
				{
					// An existing record is reused. ItemCreated stays false so nothing new is
					// inserted, and UpdateItemFromMapping overwrites the record's fields from the
					// fresh row.
					result.ItemCreated = false;
					object outlookObj = outlookDb.GetOutlookObject(changeInfo.ItemEntryId, changeInfo.FolderStoreId);
					if (outlookObj != null)
					{
						DataTable table = outlookDb.GetOutlookItemTable(outlookDataSet,changeInfo.ItemType, changeInfo.ItemType.ToString());
						string[] list = GetFolderColumnList(changeInfo.ItemType);
						DataTable columnTable = outlookDb.CreateColumnListTable(table,new ArrayList(list));
						OutlookItem listener = new OutlookItem(outlookObj,outlookObj.GetType(),changeInfo.FolderStoreId);
						result.OutlookDataRow = columnTable.NewRow();
						listener.FillDataRow(result.OutlookDataRow);
						object mapper = GetItemMapping(outlookObj.GetType());
						MetaDataItem item = obj;
						result.OldDateList = null;
						if (mapper != null)
						{
							ItemMappings mapping = (ItemMappings)mapper;
							// The date is captured before the update. If it changed, attributes
							// for the old date are kept so AssignOutlookObject can drop the item's
							// old date indexes.
							DateTime originalDate = item.ItemDate;
							item = UpdateItemFromMapping(result.OutlookDataRow, mapping,item);
							if (!originalDate.Equals(item.ItemDate))
							{
								result.OldDateList = GetAttrsForDate(originalDate);
							}
						}
						result.OutlookMetaDataItem = item;
						if (this.includeAttachments && listener != null && listener.HasAttachments())
						{
							DataRow[] arows = listener.GetAttachmentRows(this.attachmentTable);
							if (arows != null)
							{
								result.AttachmentItems = new ArrayList();
								foreach(DataRow row in arows)
								{
									string displayName = null;
									if (!row.IsNull("DisplayName"))
									{
										displayName = (string)row["DisplayName"];
									}
									if (displayName == null || displayName.Trim().Length == 0)
									{
										if (!row.IsNull("FileName"))
										{
											displayName = (string)row["FileName"];
										}
									}
									if (displayName != null && displayName.Trim().Length > 0)
									{
										string itemDescription = result.OutlookMetaDataItem.ItemDescription;
										if (itemDescription != null)
										{
											itemDescription = "Attachment: " + result.OutlookMetaDataItem.ItemDescription;
										}
										else
										{
											itemDescription = "Attachment";
										}
										MetaDataItem attachment = this.dataMgr.CreateItem(itemDescription,displayName,result.OutlookMetaDataItem.ItemNumeric,result.OutlookMetaDataItem.ItemDate,
										"Outlook Attachment",
										result.OutlookMetaDataItem.ItemFirstApplicationId,result.OutlookMetaDataItem.ItemSecondApplicationId);
										result.AttachmentItems.Add(attachment);
									}
								}
							}
						}
						if (this.includeAllAddresses || (changeInfo.FolderName != null && (changeInfo.FolderName.ToUpper().Equals("SENTS") || changeInfo.FolderName.ToUpper().Equals("SENT ITEMS"))))
						{
							if (listener.HasRecipients())
							{
								try
								{
									result.RecipientRows = listener.GetRecipientRows(recipientTable);
								}
								catch
								{
									result.RecipientRows = null;
								}
							}
						}
						listener.Dispose();
						listener = null;
					}
					if (outlookObj != null)
					{
						OutlookUtilityLibrary.ReleaseComObject(outlookObj);
						outlookObj = null;
					}
				}
				return result;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating meta data item from outlook item", exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Function that assigns a meta data object to categorizing index
		/// </summary>
		/// <param name="changeInfo"></param>
		/// <param name="listenerItem"></param>
		private void AssignOutlookObject(OutlookItemChangedInfo changeInfo, ListenerOutlookItem listenerItem)
		{
			try
			{
				// Files an item prepared by GetListenerItemFromChangeInfo. Newly built items and
				// their attachments are stored first, then the item is routed by its Outlook type
				// name. Valid types outside the listed cases are stored but not filed.
				if (changeInfo.ItemType != null && OutlookItem.IsValidType(changeInfo.ItemType.ToString()))
				{
					MetaDataItem item = listenerItem.OutlookMetaDataItem;
					// Runs only for items flagged as created. Delete comes before insert, so the
					// stored record ends up matching the item.
					if (listenerItem.ItemCreated)
					{
						dataMgr.Database.DeleteObject(item);			
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Creating outlook item: " + item.ItemName);
						System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook item id: " + item.ItemFirstApplicationId);
						System.Diagnostics.Trace.WriteLineIf(traceOn,"\tOutlook store id: " + item.ItemSecondApplicationId);
						dataMgr.Database.InsertObject(item);
						if (listenerItem.AttachmentItems != null)
						{
							foreach(MetaDataItem a in listenerItem.AttachmentItems)
							{
								dataMgr.Database.DeleteObject(a);
								dataMgr.Database.InsertObject(a);
							}
						}
					}
					Hashtable categorizationAttributes = new Hashtable();
					categorizationAttributes.Add("Outlook Items".ToUpper(),dataMgr.CreateAttr("Outlook Items",MetaDataAttr.AttrTypes.Category,AttrIndexRelevance.Normal));
					// FolderName must be non-null here. Unlike the mail-add path there is no null
					// check, and a NullReferenceException would be logged and rethrown.
					if (!categorizationAttributes.Contains(changeInfo.FolderName.ToUpper()))
					{
						categorizationAttributes.Add(changeInfo.FolderName.ToUpper(),dataMgr.CreateAttr(changeInfo.FolderName,MetaDataAttr.AttrTypes.Group,AttrIndexRelevance.Ignore));
					}
					System.Diagnostics.Trace.WriteLineIf(traceOn,"Item type " + changeInfo.ItemType.ToString());
					switch(changeInfo.ItemType.ToString())
					{
						case "Microsoft.Office.Interop.Outlook.ContactItem":
						case "Microsoft.Office.Interop.Outlook.ContactItemClass":
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing contact item");
							string company = null;
							try
							{
								// A missing or non-string CompanyName leaves company null.
								// AssignToContactFolder then tries to work out a company from the
								// contact's email.
								company= (string)listenerItem.OutlookDataRow["CompanyName"];
							}
							catch{}
							AssignToContactFolder(item, categorizationAttributes, company);
							break;
						case "Microsoft.Office.Interop.Outlook.MailItem":
						case "Microsoft.Office.Interop.Outlook.MailItemClass":
							
							// get sender email address
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing mail item");
							string senderEmailAddress = null;
							try
							{
								senderEmailAddress = (string)listenerItem.OutlookDataRow["SenderAddress"];
							}
							catch{}
							// The folder lookup follows ProcessOutlookMailAdd. A null mail folder
							// still reaches AssignToMailFolder, which then skips the per-sender
							// subfolder.
							OutlookFolder outlookFolder = outlookDb.GetOutlookFolder(changeInfo.FolderEntryId, changeInfo.FolderStoreId);
							if (outlookFolder != null)
							{
								System.Diagnostics.Trace.WriteLineIf(traceOn,"folder is not null");
								string str = outlookFolder.GetPath();
								System.Diagnostics.Trace.WriteLineIf(traceOn,"folder path is " + str);
								if (str.IndexOf("\\") >= 0)
								{
									str = "Jalrolio\\Scanned Content\\Outlook Items\\" + str.Substring(str.LastIndexOf("\\")+1);
								}
								System.Diagnostics.Trace.WriteLineIf(traceOn,"folder path is " + str);
								MetaDataFolder mailFolder = this.dataMgr.Database.GetFolderByPath("ROOT",str);
								if (mailFolder == null)
								{
									str = "Jalrolio\\Scanned Content\\Outlook Items\\" + str.Substring(str.IndexOf("\\")+1);
									mailFolder = dataMgr.Database.GetFolderByPath("ROOT",str);
								}
								if (mailFolder != null)
								{
									AssignToMailFolder(item, senderEmailAddress, categorizationAttributes,
										this.limitEmailToContacts, mailFolder, listenerItem.RecipientRows, 
										listenerItem.AttachmentItems);
								}
								else
								{
									System.Diagnostics.Trace.WriteLineIf(traceOn,"mail folder is null");
									AssignToMailFolder(item, senderEmailAddress, categorizationAttributes,
										this.limitEmailToContacts, null, listenerItem.RecipientRows,
										listenerItem.AttachmentItems);
								}
								outlookFolder.Dispose();
								outlookFolder = null;
							}
							else
							{
								System.Diagnostics.Trace.WriteLineIf(traceOn,"folder is not null");
								// Without an Outlook folder, the sender logic is skipped entirely.
								// The item and any attachments are attached only to the index
								// built from the base attributes plus the date attributes.
								AssignToDateIndex(item, categorizationAttributes);
								MetaDataAttrIndex index = dataMgr.Database.GetIndexFromAttrs((MetaDataAttr[])new ArrayList(categorizationAttributes.Values).ToArray(typeof(MetaDataAttr)), true);
								dataMgr.AttachItemToIndex(index.AttrIndexId, item);
								if (this.includeAttachments && listenerItem.AttachmentItems != null && listenerItem.AttachmentItems.Count > 0)
								{
									foreach(MetaDataItem a in listenerItem.AttachmentItems)
									{
										dataMgr.AttachItemToIndex(index.AttrIndexId,a);
									}
								}
								AddAppropriateDateIndexes(item.ItemDate);
								mdPref.AddRefreshIndex(index.AttrIndexId);
								System.Diagnostics.Trace.WriteLineIf(traceOn, "Assigning item to index: " + index.AttrIndexId);
							}
							
							break;
						case "Microsoft.Office.Interop.Outlook.NoteItem":
						case "Microsoft.Office.Interop.Outlook.NoteItemClass":
						case "Microsoft.Office.Interop.Outlook.TaskItem":
						case "Microsoft.Office.Interop.Outlook.TaskItemClass":
						case "Microsoft.Office.Interop.Outlook.JournalItem":
						case "Microsoft.Office.Interop.Outlook.JournalItemClass":
						case "Microsoft.Office.Interop.Outlook.AppointmentItem":
						case "Microsoft.Office.Interop.Outlook.AppointmentItemClass":
							// for all data items (notes, tasks, journals, and appointments)
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Processing note, task, journal, or appointment item");
							// When an update moved the item's date, its indexes for the old year,
							// month and day are removed first.
							if (listenerItem.OldDateList != null)
							{
								dataMgr.Database.DeleteIndexesForAttrsAndObject(listenerItem.OldDateList, item);
							}
							// AssignToDateIndex adds the date attributes to this same table, so
							// the index built below combines the category, the folder group and
							// the date.
							AssignToDateIndex(item, categorizationAttributes);
							IDictionaryEnumerator attrEnum = categorizationAttributes.GetEnumerator();
							MetaDataAttr[] array = new MetaDataAttr[categorizationAttributes.Count];
							int i = 0;
							while ( attrEnum.MoveNext() )
							{
								array[i++] = (MetaDataAttr)attrEnum.Value;
							}
							MetaDataAttrIndex mdIndex = dataMgr.Database.GetIndexFromAttrs(array, true);
							dataMgr.AttachItemToIndex(mdIndex.AttrIndexId, item);
							AddAppropriateDateIndexes(item.ItemDate);
							mdPref.AddRefreshIndex(mdIndex.AttrIndexId);
							System.Diagnostics.Trace.WriteLineIf(traceOn, "Assigning item to index: " + mdIndex.AttrIndexId);
							break;
					}
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting all attrs from outlook object", exc);
				throw exc;
			}

		}
		
		/// <summary>
		/// Function that creates necessary attributes and assigns an object to a
		/// categorizing index using mail information from the email address and
		/// sender name
		/// </summary>
		/// <param name="senderEmailAddress"></param>
		/// <param name="attrList"></param>
		/// <returns></returns>
		private void AssignToMailFolder(MetaDataItem mailItem, string senderEmailAddress, Hashtable attrList, bool limitToContactMailItems, MetaDataFolder mailFolder, DataRow[] recipientRows, System.Collections.ArrayList attachmentItems)
		{
			try
			{
				// Files the sender, then each To, CC or BCC recipient, into the mail folder and
				// attribute indexes. attrList is cloned for each person, so each person gets an
				// attribute set on top of the base category and folder attributes. replyAttributes
				// remembers everyone already filed, so no one is filed twice for one mail.
				Hashtable replyAttributes = new Hashtable();
				Hashtable emailAttrList = new Hashtable();
				emailAttrList = (Hashtable)attrList.Clone();
				bool isValidContact = false;
				
				// For mail, ItemName holds the mapped SenderName, which may be a plain name or a
				// bare address.
				string senderName = mailItem.ItemName;
				string emailAddress = senderEmailAddress;
				string company = null;
				string companyStatus = "";
				string contactStatus = "";
				MetaDataAttr companyAttr = null;
				MetaDataAttr emailAttr = null;
				
				System.Diagnostics.Trace.WriteLineIf(traceOn,"Starting assign to mail folder");
				if (senderName != null)
				{
					senderName = NormalizeName(senderName);
					if (emailAddress == null || emailAddress.Trim().Length == 0)
					{
						if (senderName != null && senderName.Trim().Length > 0)
						{
							emailAddress = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName, MetaDataAttr.AttrTypes.EmailAddress);
							if (emailAddress == null)
							{
								emailAddress = senderName;
							}
						}
					}
					if ((senderName == null || senderName.Trim().Length == 0) && emailAddress != null && emailAddress.Trim().Length > 0)
					{
						senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(emailAddress, MetaDataAttr.AttrTypes.Person);
					}
					else if (senderName != null && senderName.IndexOf("@")> 0)
					{
						string personName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName, MetaDataAttr.AttrTypes.Person);
						if (personName != null)
						{
							if (emailAddress == null || emailAddress.Trim().Length == 0)
							{
								emailAddress = senderName;
							}
							senderName = personName;
						}
					}
					else
					{
						senderName = NormalizeName(senderName);
					}
					
					// look for alternate names if email address contained
					senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
				}
				System.Diagnostics.Trace.WriteLineIf(traceOn, "Sender Name is: " + senderName);
				string lowerName = null;
				if (senderName != null)
				{
					lowerName = senderName.ToUpper();
				}
				if (emailAddress == null && senderName != null && senderName.IndexOf("@") >= 0)
				{
					emailAddress = senderName;
				}
				string lowerEmail = null;
				if (emailAddress != null)
				{
					emailAddress =dataMgr.RuleServer.GetAttrNameByMergeAttrName(emailAddress);
					lowerEmail = emailAddress.ToUpper();
				}
				
				System.Diagnostics.Trace.WriteLineIf(traceOn, "Email address is: " + emailAddress);
				// Without a non-blank address the sender is not filed; recipient rows are still
				// processed below.
				if (lowerEmail != null && lowerEmail.Trim().Length > 0)
				{
					
					//reply-to attribute
					if (mailItem.ItemName != null && mailItem.ItemName.ToUpper().Equals(lowerEmail) 
						&& lowerName != null && !emailAttrList.Contains(lowerName) )
					{
						emailAttr = dataMgr.Database.GetAttrByName(senderName);
						if (emailAttr == null)
						{
							emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Highest, ref contactStatus);
						}
						else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.EmailAddress)
						{
							contactStatus = "QUERIED";
						}
						else
						{
							emailAttr.AttrType = MetaDataAttr.AttrTypes.EmailAddress;
							dataMgr.Database.UpdateObject(emailAttr);
							contactStatus = "UPDATED";
						}
						emailAttrList.Add(lowerName,emailAttr);
					}
					else
					{
						if (lowerName != null && !emailAttrList.Contains(lowerName))
						{
							emailAttr = dataMgr.Database.GetAttrByName(senderName);
							if (emailAttr == null)
							{
								emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.Required,ref contactStatus);
							}
							else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.Person)
							{
								contactStatus = "QUERIED";
							}
							else
							{
								emailAttr.AttrType = MetaDataAttr.AttrTypes.Person;
								dataMgr.Database.UpdateObject(emailAttr);
								contactStatus = "UPDATED";
							}
							emailAttrList.Add(lowerName,emailAttr);
						}
						if (!emailAttrList.Contains(lowerEmail))
						{
							emailAttrList.Add(lowerEmail,dataMgr.CreateAttr(emailAddress,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Required));
						}
					}
					
					// With limitToContactMailItems on, the sender counts only when the lookups
					// above returned QUERIED, meaning its name attribute already existed with at
					// least the needed type.
					if (!limitToContactMailItems || (limitToContactMailItems && contactStatus.Equals("QUERIED")))
					{
						isValidContact = true;
					}
					// Anyone found in the current user's alias table, by lower-cased name or
					// address, is never filed. replyAttributes is still empty at this point, so
					// for the sender only the current-user tests can clear the flag.
					if (senderName != null && senderName.Trim().Length > 0 && emailAddress != null && emailAddress.Trim().Length > 0)
					{
						if (currentUserHash.Contains(senderName.ToLower()) ||
							currentUserHash.Contains(emailAddress.ToLower()))
						{
							isValidContact = false;
						}
					}
					if (senderName != null && senderName.Trim().Length > 0 && currentUserHash.Contains(senderName.ToLower()))
					{
						isValidContact = false;
					}
					else if (emailAddress != null && emailAddress.Trim().Length > 0 && currentUserHash.Contains(emailAddress.ToLower()))
					{
						isValidContact = false;
					}
					else if (senderName != null && senderName.Trim().Length > 0 && replyAttributes.Contains(senderName.ToUpper()))
					{
						isValidContact = false;
					}
					else if (emailAddress != null && emailAddress.Trim().Length > 0 && replyAttributes.Contains(emailAddress.ToUpper()))
					{
						isValidContact = false;
					}
					if (!isValidContact)
					{
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Contact is being skipped");
						if (limitToContactMailItems && contactStatus.Equals("QUERIED"))
						{
							System.Diagnostics.Trace.WriteLineIf(traceOn,"Inbound emails limited to contacts in Contact folder");
						}
					}
					if (isValidContact)
					{
						if (senderName != null && senderName.Trim().Length > 0 && !replyAttributes.Contains(senderName.ToUpper()))
						{
							replyAttributes.Add(senderName.ToUpper(),null);
						}
						if (emailAddress != null && emailAddress.Trim().Length > 0 && !replyAttributes.Contains(emailAddress.ToUpper()))
						{
							replyAttributes.Add(emailAddress.ToUpper(),null);
						}
						
						// add company name if one exists and extract from email
						int idx = lowerEmail.IndexOf("@");
						// The company comes from the address domain: the last dot and what follows
						// are dropped, then the first letter is upper-cased and the rest
						// lower-cased. Example: ABC.DEF.GH after '@' gives Abc.def, and the name
						// is then merged through the rule server.
						if (idx >= 0)
						{
							idx++;
							string str = lowerEmail.Substring(idx);
							int idx2 = str.LastIndexOf(".");
							if (idx2 >= 0)
							{
								str = str.Substring(0,idx2);
							}
							if (str != null && str.Trim().Length > 0)
							{
								if (str.Length > 1) 
								{
									str = str.Substring(0,1).ToUpper() + str.Substring(1).ToLower();
								}
								else
								{
									str = str.ToUpper();
								}
								str = dataMgr.RuleServer.GetAttrNameByMergeAttrName(str);
								company = str;
								if (emailAttrList.Contains(str.ToUpper()))
								{
									emailAttrList.Remove(str.ToUpper());
								}
								companyAttr = dataMgr.CreateAttr(str,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref companyStatus);
								emailAttrList.Add(str.ToUpper(),companyAttr);
							}
						}
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Assigning object to folder");
						AssignObjectToFolders(senderName, emailAddress, company, companyAttr, mailItem, mailFolder, emailAttrList, companyStatus, contactStatus, attachmentItems);
					}
				}
				else
				{
					System.Diagnostics.Trace.WriteLineIf(traceOn,"Null upper address value");
				}
				// Recipients run after the sender and share replyAttributes, so a recipient
				// matching the sender or an earlier recipient is skipped.
				if (recipientRows != null)
				{
					foreach(DataRow row in recipientRows)
					{
						IDictionaryEnumerator myEnum = attrList.GetEnumerator();
						while ( myEnum.MoveNext() )
						{
							MetaDataAttr attrib = (MetaDataAttr)myEnum.Value;
							// The base attributes are set to AsPreferred for recipients.
							// Hashtable.Clone is shallow, so this also changes the attribute
							// objects that the sender's cloned table held.
							attrib.AttrRelevance = AttrIndexRelevance.AsPreferred;
						}
						emailAttrList = new Hashtable();
						emailAttrList = (Hashtable)attrList.Clone();
						senderName = null;
						emailAddress = null;
						if (row.Table.Columns.Contains("Type") && !row.IsNull("Type"))
						{
							int rowType = (int)row["Type"];
							if (rowType == (int)RecipientTypes.To || rowType == (int)RecipientTypes.BCC || rowType == (int)RecipientTypes.CC)
							{
								// valid recipient
								isValidContact = true;

								company = null;
								companyAttr = null;
								emailAttr = null;
								// Statuses start empty for each recipient. When no attribute
								// lookup runs, contactStatus stays empty, and the contact check
								// below calls Equals on it.
								companyStatus = "";
								contactStatus = "";
								if (row.Table.Columns.Contains("Name") && !row.IsNull("Name"))
								{
									senderName = (string)row["Name"];
								}
								if (row.Table.Columns.Contains("Address") && !row.IsNull("Address"))
								{
									emailAddress = (string)row["Address"];
								}
								if (senderName != null)
								{
									senderName = NormalizeName(senderName);
									if (emailAddress == null || emailAddress.Trim().Length == 0)
									{
										if (senderName != null && senderName.Trim().Length > 0)
										{
											emailAddress = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.EmailAddress);
											if (emailAddress == null)
											{
												emailAddress = senderName;
											}
										}
									}
									if ((senderName == null || senderName.Trim().Length == 0) && emailAddress != null && emailAddress.Trim().Length > 0)
									{
										senderName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(emailAddress,MetaDataAttr.AttrTypes.Person);
									}
									else if (senderName != null && senderName.IndexOf("@")> 0)
									{
										string personName = dataMgr.RuleServer.GetFirstSynonymNameForAttrName(senderName,MetaDataAttr.AttrTypes.Person);
										if (personName !=null)
										{
											if (emailAddress == null || emailAddress.Trim().Length == 0)
											{
												emailAddress = senderName;
											}
											senderName = personName;
										}
									}
									else
									{
										senderName = NormalizeName(senderName);
									}
									
									senderName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(senderName);
								}
								lowerName = null;
								if (senderName != null)
								{
									lowerName = senderName.ToUpper();
								}
								if (emailAddress == null && senderName != null && senderName.IndexOf("@") >= 0)
								{
									emailAddress = senderName;
								}
								lowerEmail = null;
								if (emailAddress != null)
								{
									emailAddress = dataMgr.RuleServer.GetAttrNameByMergeAttrName(emailAddress);
									lowerEmail = emailAddress.ToUpper();
								}
								
								// For recipients, the current-user and already-filed checks run
								// before any attribute work, so skipped recipients create no
								// attributes.
								if (senderName != null && senderName.Trim().Length > 0 && emailAddress != null && emailAddress.Trim().Length > 0)
								{
									if (currentUserHash.Contains(senderName.ToLower()) || 
										currentUserHash.Contains(emailAddress.ToLower()))
									{
										isValidContact = false;
									}
								}
								if (senderName != null && senderName.Trim().Length > 0 && currentUserHash.Contains(senderName.ToLower()))
								{
									isValidContact = false;
								}
								else if (emailAddress != null && emailAddress.Trim().Length > 0 && currentUserHash.Contains(emailAddress.ToLower()))
								{
									isValidContact = false;
								}
								else if (senderName != null && senderName.Trim().Length > 0 && replyAttributes.Contains(senderName.ToUpper()))
								{
									isValidContact = false;
								}
								else if (emailAddress != null && emailAddress.Trim().Length > 0 && replyAttributes.Contains(emailAddress.ToUpper()))
								{
									isValidContact = false;
								}
								if (isValidContact && lowerEmail != null && lowerEmail.Trim().Length > 0)
								{
									//reply-to attribute
									if (mailItem.ItemName != null && mailItem.ItemName.ToUpper().Equals(lowerEmail) 
										&& lowerName != null && !emailAttrList.Contains(lowerName) )
									{
										emailAttr = dataMgr.Database.GetAttrByName(senderName);
										if (emailAttr == null)
										{
											emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Highest,ref contactStatus);
										}
										else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.EmailAddress)
										{
											contactStatus = "QUERIED";
										}
										else
										{
											emailAttr.AttrType = MetaDataAttr.AttrTypes.EmailAddress;
											dataMgr.Database.UpdateObject(emailAttr);
											contactStatus = "UPDATED";
										}
										emailAttrList.Add(lowerName,emailAttr);
									}
									else
									{
										if (lowerName != null && !emailAttrList.Contains(lowerName))
										{
											emailAttr = dataMgr.Database.GetAttrByName(senderName);
											if (emailAttr == null)
											{
												emailAttr = dataMgr.CreateAttr(senderName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.Required, ref contactStatus);
											}
											else if (emailAttr.AttrType >= MetaDataAttr.AttrTypes.Person)
											{
												contactStatus = "QUERIED";
											}
											else
											{
												emailAttr.AttrType = MetaDataAttr.AttrTypes.Person;
												dataMgr.Database.UpdateObject(emailAttr);
												contactStatus = "UPDATED";
											}
											emailAttrList.Add(lowerName,emailAttr);
										}
										if (!emailAttrList.Contains(lowerEmail))
										{
											emailAttrList.Add(lowerEmail,dataMgr.CreateAttr(emailAddress,MetaDataAttr.AttrTypes.EmailAddress,AttrIndexRelevance.Required));
										}
									}
									
									// Validity is decided again by the contact limit alone, using
									// the contactStatus just set.
									isValidContact = false;
									if (!limitToContactMailItems || (limitToContactMailItems && contactStatus.Equals("QUERIED")))
									{
										isValidContact = true;
									}
									if (isValidContact)
									{
										if (senderName != null && senderName.Trim().Length > 0 && !replyAttributes.Contains(senderName.ToUpper()))
										{
											replyAttributes.Add(senderName.ToUpper(),null);
										}
										if (emailAddress != null && emailAddress.Trim().Length > 0 && !replyAttributes.Contains(emailAddress.ToUpper()))
										{
											replyAttributes.Add(emailAddress.ToUpper(),null);
										}
										
										// add company name if one exists and extract from email
										int idx = lowerEmail.IndexOf("@");
										if (idx >= 0)
										{
											idx++;
											string str = lowerEmail.Substring(idx);
											int idx2 = str.LastIndexOf(".");
											if (idx2 >= 0)
											{
												str = str.Substring(0,idx2);
											}
											if (str != null && str.Trim().Length > 0)
											{
												if (str.Length > 1) 
												{
													str = str.Substring(0,1).ToUpper() + str.Substring(1).ToLower();
												}
												else
												{
													str = str.ToUpper();
												}
												str = dataMgr.RuleServer.GetAttrNameByMergeAttrName(str);
												company = str;
												if (emailAttrList.Contains(str.ToUpper()))
												{
													emailAttrList.Remove(str.ToUpper());
												}
												companyAttr = dataMgr.CreateAttr(str,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref companyStatus);
												emailAttrList.Add(str.ToUpper(),companyAttr);
											}
										}
										AssignObjectToFolders(senderName, emailAddress, company, companyAttr, mailItem, mailFolder, emailAttrList, companyStatus, contactStatus, attachmentItems);
									}
								}
							}
						}
					}
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning recipient to mail item",exc);
				throw exc;
			}
		
		
		
		}
		
		/// <summary>
		/// Function that creates necessary attributes and assigns an object to a
		/// categorizing index using contact information from the
		/// company name and first and last names
		/// </summary>
		/// <param name="item"></param>
		/// <param name="contactHash"></param>
		/// <param name="company"></param>
		private void AssignToContactFolder(MetaDataItem item,
			Hashtable contactHash, string company)
		{
			try
			{
				// Files a contact. The normalized, merged full name becomes a Person attribute,
				// the email (the mapped ItemDescription) an EmailAddress attribute, and the
				// company, given or taken from the email domain, a Company attribute. The item is
				// attached to the index of all of these, placed under every index-type library
				// folder, and given Contacts and Companies folders. Contacts with a blank name are
				// left unfiled.
				if (item.ItemName != null && item.ItemName.Trim().Length > 0)
				{
					// The item's name is rewritten in place to the normalized form, so the folder
					// lookups by name below use it.
					item.ItemName = NormalizeName(item.ItemName);
					item.ItemName = dataMgr.RuleServer.GetAttrNameByMergeAttrName(item.ItemName);
					MetaDataAttr companyAttr = null;
					string status = null;
					string status2 = null;
					MetaDataAttr personAttr = dataMgr.CreateAttr(item.ItemName,MetaDataAttr.AttrTypes.Person,AttrIndexRelevance.Required, ref status);
					// Hashtable.Add throws on an existing key. The table already holds OUTLOOK
					// ITEMS and the folder group, so a contact name equal to either key throws,
					// and the exception is logged and rethrown.
					contactHash.Add(item.ItemName.ToUpper(),personAttr);
					// The email is added only when it differs from the name, ignoring case, so the
					// same text is never added twice.
					if (item.ItemDescription != null && item.ItemDescription.Trim().Length > 0
						&& !item.ItemName.ToUpper().Equals(item.ItemDescription.ToUpper()))
					{
						item.ItemDescription = dataMgr.RuleServer.GetAttrNameByMergeAttrName(item.ItemDescription);
						contactHash.Add(item.ItemDescription.ToUpper(),dataMgr.CreateAttr(item.ItemDescription,MetaDataAttr.AttrTypes.EmailAddress,
							AttrIndexRelevance.AsPreferred));
					}
					// A given company is trimmed and merged, then added only when its key is not
					// already present, both before and after CreateAttr.
					if (company != null && company.Trim().Length > 0)
					{
						company = company.Trim();
						company = dataMgr.RuleServer.GetAttrNameByMergeAttrName(company);
						if (!contactHash.Contains(company.ToUpper()))
						{
							companyAttr = dataMgr.CreateAttr(company,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref status2);
							if (!contactHash.Contains( companyAttr.AttrName.ToUpper()))
							{
								contactHash.Add(companyAttr.AttrName.ToUpper(),companyAttr);
							}
						}
					}
					else if (item.ItemDescription != null && item.ItemDescription.Trim().Length > 0)
					{
						// A company is taken from the email only when there is a dot after '@'.
						// The text between '@' and the last dot is capitalized, so ABC.DEF.GH
						// gives Abc.def. A domain with no dot yields no company here, unlike the
						// mail path.
						int idx = item.ItemDescription.IndexOf("@");
						if (idx >= 0)
						{
							idx++;
							string str = item.ItemDescription.Substring(idx);
							int idx2 = str.LastIndexOf(".");
							if (idx2 >= 0)
							{
								str = str.Substring(0,idx2);
								if (str.Length > 1) 
								{
									str = str.Substring(0,1).ToUpper() + str.Substring(1).ToLower();
								}
								str = dataMgr.RuleServer.GetAttrNameByMergeAttrName(str);
								if (!contactHash.Contains(str.ToUpper()))
								{
									company = str;
									companyAttr = dataMgr.CreateAttr(str,MetaDataAttr.AttrTypes.Company,AttrIndexRelevance.Required,ref status2);
									if (!contactHash.Contains(companyAttr.AttrName.ToUpper()))
									{
										contactHash.Add(companyAttr.AttrName.ToUpper(),companyAttr);
									}
								}
							}
						}
					}
					IDictionaryEnumerator attrEnum = contactHash.GetEnumerator();
					MetaDataAttr[] array = new MetaDataAttr[contactHash.Count];
					int i = 0;
					while ( attrEnum.MoveNext() )
					{
						array[i++] = (MetaDataAttr)attrEnum.Value;
					}
					// All collected attributes, person, email, company and base, form the index
					// the contact item is attached to.
					MetaDataAttrIndex index = dataMgr.Database.GetIndexFromAttrs(array, true);
					dataMgr.AttachItemToIndex(index, item);
					mdPref.AddRefreshIndex(index.AttrIndexId);
					// For each index-type library folder, an existing subfolder named after the
					// contact or its email means the item is attached to the library folder's own
					// index. Otherwise a new IndexedContact folder on the contact index is created
					// under it, and the item is attached to that folder.
					MetaDataFolder[] iFolders = dataMgr.Database.GetFoldersByType(MetaDataFolderType.MDLibFolder_Indexes);
					if (iFolders != null)
					{
						foreach(MetaDataFolder folder in iFolders)
						{
							MetaDataFolder sub = dataMgr.Database.GetSubFolderByName(folder.FolderId, item.ItemName);
							if (sub == null && item.ItemDescription != null)
							{
								sub = dataMgr.Database.GetSubFolderByName(folder.FolderId, item.ItemDescription);
							}
							if (sub != null)
							{
								dataMgr.AttachItemToIndex(folder.IndexId,item);
							}
							else
							{
								MetaDataFolder newFolder = dataMgr.CreateFolder(item.ItemName, MetaDataFolderType.MDFolder_IndexedContact, index);
								dataMgr.AttachSubFolderToFolder(folder.FolderId, newFolder.FolderId);
								dataMgr.AttachItemToIndex(newFolder.IndexId,item);
								System.Diagnostics.Trace.WriteLineIf(traceOn,"Assigning item to index: " + newFolder.IndexId);
							}
							mdPref.AddRefreshIndex(folder.IndexId);
						}
					}
					
					//Now look at contact folder
					string name = null;
					if (item.ItemName != null)
					{
						name = item.ItemName.ToUpper();
					}
					MetaDataFolder compFolder = null;
					{
						// CREATED, UPDATED and QUERIED all qualify here, so each contact whose
						// person attribute reports one of these gets a folder under the Contacts
						// root.
						if (status.Equals("CREATED") || status.Equals("UPDATED") || status.Equals("QUERIED"))
						{
							MetaDataFolder mdRootFolder = dataMgr.Database.GetRootMetaDataFolderByName("Contacts");
							compFolder = dataMgr.Database.GetSubFolderByName(mdRootFolder.FolderId,item.ItemName);
							if (compFolder == null)
							{
								// contactHash[name] is the Person attribute added above under the
								// upper-cased name. Its one-attribute index backs the new folder.
								MetaDataAttr pAttr = (MetaDataAttr)contactHash[name];
								Hashtable attrHash = new Hashtable(1);
								attrHash.Add(pAttr.AttrName.ToUpper(),pAttr);
								MetaDataAttrIndex pIndex = dataMgr.CreateIndex(attrHash);
								compFolder = dataMgr.CreateFolder(pAttr.AttrId,item.ItemName,
									MetaDataFolderType.MDFolder_OrganizationContacts,pIndex.AttrIndexId);
								dataMgr.AttachSubFolderToFolder(mdRootFolder,compFolder);
								mdPref.AddRefreshIndex(mdRootFolder.IndexId);
							}
							// One category subfolder is ensured for each attribute type present on
							// the contact folder's index.
							string[] compList = dataMgr.Database.GetSubAttrTypes(compFolder.IndexId);
							if (compList != null)
							{
								foreach(string sub in compList)
								{
									this.CreateCategoryFolderFromName(sub,compFolder, compFolder.IndexId, MetaDataFolderType.MDFolder_Undefined);
								}
							}
						}
						MetaDataFolder coFolder = null;
						{
							
							// Runs for a given company, or a derived one that was not already in
							// the table. The company gets a folder under the Companies root.
							if (company != null)
							{
								MetaDataFolder compsFolder = dataMgr.Database.GetRootMetaDataFolderByName("Companies");
								coFolder = dataMgr.Database.GetSubFolderByName(compsFolder.FolderId, company);

								if (coFolder == null)
								{
									// The company attribute is read back from contactHash by its
									// upper-cased name, so it must have been added there above.
									companyAttr = (MetaDataAttr)contactHash[company.ToUpper()];
									Hashtable attrHash = new Hashtable(1);
									attrHash.Add(companyAttr.AttrName.ToUpper(),companyAttr);
									MetaDataAttrIndex index2 = dataMgr.CreateIndex(attrHash);
									coFolder = dataMgr.CreateFolder(companyAttr.AttrId,company, MetaDataFolderType.MDFolder_Organizations,index2.AttrIndexId);
									dataMgr.AttachSubFolderToFolder(compsFolder, coFolder);
									mdPref.AddRefreshIndex(compsFolder.IndexId);
								}
									
								string[] coList = dataMgr.Database.GetSubAttrTypes(coFolder.IndexId);
								if (coList != null)
								{
									foreach(string sub in coList)
									{
										if (sub.Equals("Person"))
										{
											MetaDataFolder personFolder = this.CreateCategoryFolderFromName(sub,coFolder,coFolder.IndexId,MetaDataFolderType.MDFolder_Person_Attributes);
											// Each Required person attribute on the company index
											// gets a subfolder under the Person category folder,
											// built from the virtual folder's name, type and index
											// when missing.
											ArrayList personList = dataMgr.Database.GetSubAttrsByType(coFolder.IndexId, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.Required, AttrIndexRelevance.Required);
											Hashtable personIds = new Hashtable(personList.Count);
											foreach(MetaDataVirtualFolder virtualFolder in personList)
											{
												MetaDataFolder personSub = dataMgr.Database.GetSubFolderByName(personFolder.FolderId, virtualFolder.FolderName);
												if (personSub == null)
												{
													personSub = dataMgr.CreateFolder(virtualFolder.FolderName, virtualFolder.FolderType, virtualFolder.IndexId);
													dataMgr.AttachSubFolderToFolder(personFolder.FolderId, personSub.FolderId);
												}
												personIds.Add(virtualFolder.AttrId, null);
											}
											mdPref.AddRefreshIndex(personFolder.IndexId);
										}
										else if (!sub.Equals("Company"))
										{
											this.CreateCategoryFolderFromName(sub,coFolder, coFolder.IndexId, MetaDataFolderType.MDFolder_Undefined);
										}
									}
								}
							}
						}
						
					}
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning to contact folder",exc);
				throw exc;
			}
		}
		private MetaDataFolder CreateCategoryFolderFromName(string categoryName, MetaDataFolder parentFolder, string indexId, MetaDataFolderType folderType)
		{
			try
			{
				// Returns the subfolder of parentFolder for one attribute type, creating it when
				// missing. categoryName is an AttrTypes name, matched without regard to case, or
				// the literal CALENDAR. An unknown name makes Enum.Parse throw, which is logged
				// and rethrown. The folder is named by the type's display name, or Calendar.
				MetaDataFolder newFolder = null;
				MetaDataAttr.AttrTypes type = MetaDataAttr.AttrTypes.Category;
				if (!categoryName.Equals("CALENDAR"))
				{
					type = (MetaDataAttr.AttrTypes)Enum.Parse(typeof(MetaDataAttr.AttrTypes), categoryName, true);
				}
				string name = null;
				MetaDataFolderType newFolderType = folderType;
				if (!categoryName.Equals("CALENDAR"))
				{
					name = MetaDataAttr.GetAttrTypeDisplayName(type);
				}
				else
				{
					name = "Calendar";
					folderType = MetaDataFolderType.MDFolder_Calendar;
					newFolderType = folderType;
				}
				newFolder = dataMgr.Database.GetSubFolderByName(parentFolder.FolderId, name);
				if (newFolder == null)
				{
					// With Undefined, the folder type comes from the name: Person parses as
					// MDFolder_Person_Attributes, and a name with no matching member falls back to
					// MDFolder_Other_Attributes. A caller passing a specific type keeps that type.
					if (folderType == MetaDataFolderType.MDFolder_Undefined)
					{
						try
						{
							newFolderType = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDFolder_" + categoryName + "_Attributes", true);
						}
						catch
						{
							newFolderType = MetaDataFolderType.MDFolder_Other_Attributes;
						}
					}
					newFolder = dataMgr.CreateFolder(name, newFolderType, indexId);
					dataMgr.AttachSubFolderToFolder(parentFolder.FolderId, newFolder.FolderId);
					// The parent's index is marked for refresh so the new subfolder shows up under
					// it.
					mdPref.AddRefreshIndex(parentFolder.IndexId);
				} 
				return newFolder;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating category folder", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Function to assign mail item information to various folders
		/// </summary>
		/// <param name="senderName"></param>
		/// <param name="emailAddress"></param>
		/// <param name="company"></param>
		/// <param name="companyAttr"></param>
		/// <param name="outlookItem"></param>
		/// <param name="mailFolder"></param>
		/// <param name="emailAttrList"></param>
		/// <param name="companyStatus"></param>
		/// <param name="contactStatus"></param>
		private void AssignObjectToFolders(string senderName, string emailAddress, string company, 
			MetaDataAttr companyAttr, MetaDataItem outlookItem, MetaDataFolder mailFolder, Hashtable emailAttrList, string companyStatus,
			string contactStatus, System.Collections.ArrayList attachmentItems)
		{
			try
			{
				// Files one sender or recipient. It creates a per-person folder under the mail
				// folder and attaches the item to the combined attribute-and-date index. For
				// contacts just created or updated, it also makes Contacts and Companies folders
				// linked to each other. description is the upper-cased name, the key under which
				// the person's attribute sits in emailAttrList.
				string description = null;
				if (senderName != null)
				{
					description = senderName.ToUpper();
				}
				if (mailFolder != null)
				{
					// The sender folder's index is built from emailAttrList before the date
					// attributes are added, so it groups by person, address, company and folder
					// but not by date. An existing folder with this name is reused as it is.
					MetaDataFolder senderFolder = dataMgr.Database.GetSubFolderByName(mailFolder.FolderId,senderName);
					if (senderFolder == null)
					{
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Contact folder is null");
						IDictionaryEnumerator attrEnum = emailAttrList.GetEnumerator();
						MetaDataAttr[] array = new MetaDataAttr[emailAttrList.Count];
						int i = 0;
						while ( attrEnum.MoveNext() )
						{
							array[i++] = (MetaDataAttr)attrEnum.Value;
						}
						MetaDataAttrIndex index = dataMgr.Database.GetIndexFromAttrs(array, true);
						senderFolder = dataMgr.CreateFolder(senderName, MetaDataFolderType.MDFolder_IndexedContact, index.AttrIndexId);
						dataMgr.AttachSubFolderToFolder(mailFolder, senderFolder);
						mdPref.AddRefreshIndex(mailFolder.IndexId);
					}
					else
					{
						System.Diagnostics.Trace.WriteLineIf(traceOn,"Found contact folder");
					}
					dataMgr.AttachItemToIndex(senderFolder.IndexId,outlookItem);
					if (this.includeAttachments && attachmentItems != null && attachmentItems.Count > 0)
					{
						foreach(MetaDataItem a in attachmentItems)
						{
							dataMgr.AttachItemToIndex(senderFolder.IndexId,a);
						}
					}
					mdPref.AddRefreshIndex(senderFolder.IndexId);
					System.Diagnostics.Trace.WriteLineIf(traceOn, "Assigning item to index: " + senderFolder.IndexId);
				}
				// AssignToDateIndex adds year, month and day attributes to emailAttrList itself,
				// so the index built next includes the date, and the caller's table is changed.
				AssignToDateIndex(outlookItem, emailAttrList);
				{
					IDictionaryEnumerator attrEnum2 = emailAttrList.GetEnumerator();
					{
						MetaDataAttr[] array2 = new MetaDataAttr[emailAttrList.Count];
						{
							int j = 0;
							while ( attrEnum2.MoveNext())
							{
								array2[j++] = (MetaDataAttr)attrEnum2.Value;
							}
							{
								MetaDataAttrIndex index2 = dataMgr.Database.GetIndexFromAttrs(array2, true);
								dataMgr.AttachItemToIndex(index2.AttrIndexId, outlookItem);
								if (this.includeAttachments && attachmentItems != null && attachmentItems.Count > 0)
								{
									foreach(MetaDataItem a in attachmentItems)
									{
										dataMgr.AttachItemToIndex(index2.AttrIndexId,a);
									}
								}
								AddAppropriateDateIndexes(outlookItem.ItemDate);
								mdPref.AddRefreshIndex(index2.AttrIndexId);
								System.Diagnostics.Trace.WriteLineIf(traceOn, "Assigning item to index: " + index2.AttrIndexId);
								{
									MetaDataFolder contactFolder = null;
									{
										// QUERIED does not qualify here, unlike
										// AssignToContactFolder. A person whose attribute already
										// existed unchanged gets no contact folder, and
										// contactFolder stays null.
										if (contactStatus.Equals("CREATED") || contactStatus.Equals("UPDATED"))
										{
											MetaDataFolder mdRootFolder = dataMgr.Database.GetRootMetaDataFolderByName("Contacts");
											contactFolder = dataMgr.Database.GetSubFolderByName(mdRootFolder.FolderId,senderName);
											// empAttr is the person's attribute, stored under the
											// upper-cased name by the caller. Its one-attribute
											// index backs a new contact folder.
											MetaDataAttr empAttr = (MetaDataAttr)emailAttrList[description];
											if (contactFolder == null)
											{
												Hashtable attrHash = new Hashtable(1);
												attrHash.Add(empAttr.AttrName.ToUpper(),empAttr);
												MetaDataAttrIndex pIndex = dataMgr.CreateIndex(attrHash);
												contactFolder = dataMgr.CreateFolder(empAttr.AttrId,senderName,
													MetaDataFolderType.MDFolder_OrganizationContacts,pIndex.AttrIndexId);
												dataMgr.AttachSubFolderToFolder(mdRootFolder,contactFolder);
												mdPref.AddRefreshIndex(mdRootFolder.IndexId);
											}
											string[] contactList = dataMgr.Database.GetSubAttrTypes(contactFolder.IndexId);
											if (contactList != null)
											{
												foreach(string sub in contactList)
												{
													// The EmailAddress category folder is created only
													// when the contact's own attribute is not itself an
													// EmailAddress. Every other attribute type always
													// gets its folder.
													if (sub.Equals("EmailAddress"))
													{
														if (empAttr.AttrType != MetaDataAttr.AttrTypes.EmailAddress)
														{
															this.CreateCategoryFolderFromName(sub,contactFolder,contactFolder.IndexId, MetaDataFolderType.MDFolder_Undefined);
														}
													}
													else
													{
														this.CreateCategoryFolderFromName(sub,contactFolder, contactFolder.IndexId, MetaDataFolderType.MDFolder_Undefined);
													}
												}
											}
										}
										{
											MetaDataFolder companyFolder = null;
											{
												// The company folder uses the attribute stored under
												// the company's upper-cased key. Its category
												// subfolders skip Company and give Person the
												// person-attributes folder type.
												if (company != null)
												{
													MetaDataFolder compsFolder = dataMgr.Database.GetRootMetaDataFolderByName("Companies");
													companyFolder = dataMgr.Database.GetSubFolderByName(compsFolder.FolderId, company);
													if (companyFolder == null)
													{
														companyAttr = (MetaDataAttr)emailAttrList[company.ToUpper()];
														Hashtable attrHash = new Hashtable(1);
														attrHash.Add(companyAttr.AttrName.ToUpper(),companyAttr);
														MetaDataAttrIndex pIndex = dataMgr.CreateIndex(attrHash);
														companyFolder = dataMgr.CreateFolder(companyAttr.AttrId,company,
															MetaDataFolderType.MDFolder_Organizations,pIndex.AttrIndexId);
														dataMgr.AttachSubFolderToFolder(compsFolder,companyFolder);
														mdPref.AddRefreshIndex(compsFolder.IndexId);
													}
													string[] companyList = dataMgr.Database.GetSubAttrTypes(companyFolder.IndexId);
													if (companyList != null)
													{
														foreach(string sub in companyList)
														{
															if (sub.Equals("Person"))
															{
																this.CreateCategoryFolderFromName(sub,companyFolder,companyFolder.IndexId,MetaDataFolderType.MDFolder_Person_Attributes);
															}
															else if (!sub.Equals("Company"))
															{
																this.CreateCategoryFolderFromName(sub,companyFolder, companyFolder.IndexId, MetaDataFolderType.MDFolder_Undefined);
															}
														}
													}
													// The company's Contacts subfolder is looked up by
													// that literal name. When it is missing, the Person
													// category folder is made through
													// CreateCategoryFolderFromName, and it is then
													// attached to the company folder.
													MetaDataFolder contactAttrFolder = dataMgr.Database.GetSubFolderByName(companyFolder.FolderId, "Contacts");
													if (contactAttrFolder == null)
													{
														contactAttrFolder = CreateCategoryFolderFromName("Person", companyFolder, companyFolder.IndexId, MetaDataFolderType.MDFolder_Person_Attributes);
													}
													if (companyFolder != null)
													{
														dataMgr.AttachSubFolderToFolder(companyFolder, contactAttrFolder);
														mdPref.AddRefreshIndex(companyFolder.IndexId);
													}
													// A contact folder made or found above is linked
													// once under the company's contacts folder, checked
													// by folder name, so the person appears under their
													// company.
													if (contactFolder != null)
													{
														MetaDataFolder contactFolder4 = dataMgr.Database.GetSubFolderByName(contactAttrFolder.FolderId,contactFolder.FolderName);
														if (contactFolder4 == null)
														{
															dataMgr.AttachSubFolderToFolder(contactAttrFolder,contactFolder);
															mdPref.AddRefreshIndex(contactAttrFolder.IndexId);
														}
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning recipient to folders",exc);
				throw exc;
			}
		}
		#endregion

		#region utility functions
		/// <summary>
		/// Function to normalize a sender name (remove first name from last, etc.)
		/// after removing leading and trailing spaces
		/// </summary>
		/// <param name="senderName"></param>
		/// <returns></returns>
		private string NormalizeName(string senderName)
		{
			try
			{
				// Null or blank input returns null. Otherwise the name is trimmed, then one
				// leading quote or apostrophe and one trailing one are dropped, each checked
				// separately.
				if (senderName != null && senderName.Trim().Length > 0)
				{
					senderName = senderName.Trim();
					if ((senderName.StartsWith("\"")) || (senderName.StartsWith("'")))
					{
						senderName = senderName.Substring(1);
					}
					if ((senderName.EndsWith("\"")) || (senderName.EndsWith("'")))
					{
						senderName = senderName.Substring(0, senderName.Length - 1);
					}
					int idx;
					// Removes every (e-mail) marker, matched without regard to case; 8 is the
					// marker's length. Example: after trimming and quote stripping, "Xy (E-mail)"
					// becomes "Xy " with the space left in place.
					for(idx=senderName.ToLower().IndexOf("(e-mail)");idx>= 0;idx=senderName.ToLower().IndexOf("(e-mail)"))
					{
						senderName = senderName.Substring(0,idx) + senderName.Substring(idx+8);
					}
					// MetaUtilityLibrary.NormalizeName splits the name. A non-blank last name
					// gives "Last, First" or just "Last", and a first name alone gives that name.
					// If both are blank, the cleaned string is returned as it is. The result is
					// the key used for person attributes and sender folders.
					MetaUtilityLibrary.NormalName normalName = MetaUtilityLibrary.NormalizeName(senderName,true);
					if (normalName.LastName != null && normalName.LastName.Trim().Length > 0)
					{
						senderName = normalName.LastName;
						if (normalName.FirstName != null && normalName.FirstName.Trim().Length > 0)
						{
							senderName = senderName + ", " + normalName.FirstName;
						}
					}
					else if (normalName.FirstName != null && normalName.FirstName.Trim().Length > 0)
					{
						senderName = normalName.FirstName;
					}
					return senderName;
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
		/// Function that assigns an object to the date index
		/// </summary>
		/// <param name="item"></param>
		/// <param name="attrList"></param>
		private void AssignToDateIndex(MetaDataItem item,
			Hashtable attrList)
		{
			try
			{
				// Adds the item's year, month and day attributes to attrList under upper-cased
				// names, skipping any key already present. The table is changed in place, and
				// nothing is added for an undated item.
				DateTime itemDate = item.ItemDate;
				MetaDataAttr[] attributes = GetAttrsForDate(item.ItemDate);
				if (attributes != null)
				{
					foreach(MetaDataAttr attribute in attributes)
					{
						if (!attrList.Contains(attribute.AttrName.ToUpper()))
						{
							attrList.Add(attribute.AttrName.ToUpper(),attribute);
						}
					}
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning object to date index", exc);
				throw exc;
			}

		}
		private MetaDataAttr[] GetAttrsForDate(DateTime dateValue)
		{
			try
			{
				// Builds year, month and day attributes, each AsPreferred, named by format
				// strings: yyyy gives the four-digit year, MMMM the full month name in the current
				// culture, and dd a two-digit day, so the seventh gives 07. The year-4501
				// placeholder returns null instead, so undated items get no date attributes.
				MetaDataAttr[] dateAttributes = new MetaDataAttr[3];
				string yearName = dateValue.ToString("yyyy");
				if (yearName.Equals("4501"))
				{
					return null;
				}
				MetaDataAttr yearAttribute = dataMgr.CreateAttr(yearName,MetaDataAttr.AttrTypes.Year,AttrIndexRelevance.AsPreferred);
				dateAttributes[0] = yearAttribute;
				string monthName = dateValue.ToString("MMMM");
				MetaDataAttr monthAttribute = dataMgr.CreateAttr(monthName,MetaDataAttr.AttrTypes.Month,AttrIndexRelevance.AsPreferred);
				dateAttributes[1] = monthAttribute;
				string dayName = dateValue.ToString("dd");
				MetaDataAttr dayAttribute = dataMgr.CreateAttr(dayName,MetaDataAttr.AttrTypes.Day,AttrIndexRelevance.AsPreferred);
				dateAttributes[2] = dayAttribute;
				return dateAttributes;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning object to date index", exc);
				throw exc;
			}

		}

		/// <summary>
		/// Function to mark the index refresh for all appropriate date indexes
		/// </summary>
		/// <param name="itemDate"></param>
		private void AddAppropriateDateIndexes(DateTime itemDate)
		{
			try
			{
				// Compares calendar dates in local time. An item dated today marks TODAY, THISWEEK
				// and THISMONTH for refresh. One dated yesterday marks only YESTERDAY, and any
				// other date marks nothing.
				if (itemDate.Date.Equals(System.DateTime.Now.Date))
				{
					this.mdPref.AddRefreshIndex("TODAY");
					this.mdPref.AddRefreshIndex("THISWEEK");
					this.mdPref.AddRefreshIndex("THISMONTH");
				}
				else if (itemDate.Date.Equals(System.DateTime.Now.AddDays(-1.0).Date))
				{
					this.mdPref.AddRefreshIndex("YESTERDAY");
				}
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error assigning object to date index", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Function to determine proper column list
		/// based on item type
		/// </summary>
		/// <param name="itemType"></param>
		/// <returns></returns>
		private string[] GetFolderColumnList(Type itemType)
		{
			try
			{
				// Names the Outlook properties to read for each item type; both the plain and
				// Class type names are accepted. A null or unlisted type returns null. Each list
				// ends with EntryID and StoreID and includes the columns GetItemMapping names for
				// that type, such as SenderName, Subject, ReceivedTime and Size for mail.
				string[] result = null;
				if (itemType == null)
				{
					return null;
				}
				if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItemClass"))
				{
					result = new string[8];
					result[0] = "Subject";
					result[1] = "Start";
					result[2] = "End";
					result[3] = "Body";
					result[4] = "Duration";
					result[5] = "Size";
					result[6] = "EntryID";
					result[7] = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItemClass"))
				{
					result = new string[5];
					result[0] = "FullName";
					result[1] = "CompanyName";
					result[2] = "Email1Address";
					result[3] = "EntryID";
					result[4] = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItemClass"))
				{
					result = new string[6];
					result[0] = "Subject";
					result[1] = "Start";
					result[2] = "End";
					result[3] = "Type";
					result[4] = "EntryID";
					result[5] = "StoreID";

				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItemClass"))
				{
					result = new string[9];
					result[0] = "Subject";
					result[1] = "UnRead";
					result[2] = "SenderName";
					result[3] = "ReceivedTime";
					result[4] = "Size";
					result[5] = "Recipients";
					result[6] = "SenderAddress";
					result[7] = "EntryID";
					result[8] = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItemClass"))
				{
					result = new string[3];
					result[0] = "Body";
					result[1] = "EntryID";
					result[2] = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItemClass"))
				{
					result = new string[5];
					result[0] = "Subject";
					result[1] = "Complete";
					result[2] = "DueDate";
					result[3] = "EntryID";
					result[4] = "StoreID";
				}
				return result;			
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Errror getting folder column list",exc);
				throw exc;
			}

		}
	
		/// <summary>
		/// Function to get the proper ItemMapping struct for an outlook type
		/// </summary>
		/// <param name="itemType"></param>
		/// <returns></returns>
		private object GetItemMapping(Type itemType)
		{
			try
			{
				// Returns a boxed ItemMappings, or null for a null or unlisted type; object is the
				// return type so that null can mean no mapping. The roles set here decide what
				// later code reads: mail's ItemName is the sender name and its description the
				// subject, a contact's description is its first email address, and notes and
				// contacts have no date column.
				ItemMappings result = new ItemMappings();
				if (itemType == null)
				{
					return null;
				}
				if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItemClass"))
				{
					result.Path = "Body";
					result.Name = "Subject";
					result.Modified = "Start";
					result.Size = "Size";
					result.Type = "Outlook Appt";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItemClass"))
				{
					result.Path = "Email1Address";
					result.Name = "FullName";
					result.Modified = null;
					result.Size = null;
					result.Type = "Outlook Contact";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
					
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItemClass"))
				{
					result.Path = "Type";
					result.Name = "Subject";
					result.Modified = "Start";
					result.Size = null;
					result.Type = "Outlook Journal";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
					
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItemClass"))
				{
					result.Path = "Subject";
					result.Name = "SenderName";
					result.Size = "Size";
					result.Modified = "ReceivedTime";
					result.Type = "Outlook Mail";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItemClass"))
				{
					result.Path = null;
					result.Name = "Body";
					result.Modified = null;
					result.Size = null;
					result.Type = "Outlook Note";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
				}
				else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItem") ||
					itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItemClass"))
				{
					result.Path = null;
					result.Name = "Subject";
					result.Modified = "DueDate";
					result.Size = null;
					result.Type = "Outlook Task";
					result.FirstAppId = "EntryID";
					result.SecondAppId = "StoreID";
				}				
				else
				{
					return null;
				}				
				return result;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Errror getting folder column list", exc);
				throw exc;
			}

		}
	
		/// <summary>
		/// Function to check whether the item changed info comes from a valid MAPI folder
		/// </summary>
		/// <param name="changeArgs"></param>
		/// <param name="changeInfo"></param>
		/// <returns></returns>
		private bool CreateChangedInfoFromEvent(OutlookItemsEventArgs changeArgs, ref OutlookItemChangedInfo changeInfo)
		{
			try
			{
				// Copies the folder fields and the change type from the event, then reads the
				// item's EntryID and runtime type. Returns false, so the entry is skipped, when
				// the item type is not valid or reading the EntryID throws.
				changeInfo.FolderName = changeArgs.FolderName;
				changeInfo.FolderEntryId = changeArgs.FolderEntryId;
				changeInfo.FolderStoreId = changeArgs.FolderStoreId;
				changeInfo.ItemChangeType = changeArgs.ItemChangeType;
				if (OutlookItem.IsValidType(changeArgs.FolderItem.GetType().ToString()))
				{
					try
					{
						changeInfo.ItemEntryId = (string)OutlookUtilityLibrary.GetDataObjectMember(changeArgs.FolderItem,"EntryID");
						changeInfo.ItemType = changeArgs.FolderItem.GetType();
					}
					catch
					{
						return false;
					}
					try
					{
						// An item whose parent is not the event's folder is treated as deleted
						// from that folder. Errors from the parent check are ignored and leave the
						// change type as given.
						if(!OutlookUtilityLibrary.IsParent(changeArgs.FolderItem,changeArgs.FolderEntryId, changeArgs.FolderName))
						{
							changeInfo.ItemChangeType = OutlookChangeType.Delete;
						}
					}
					catch{}
				}
				else
				{
					return false;
				}
				// Items raised from the Deleted special folder become deletions, matched on both
				// entry id and store id. A null FolderEntryId makes Equals throw, which is logged
				// and rethrown.
				if (changeInfo.FolderEntryId.Equals(deletedInfo.EntryId) && changeInfo.FolderStoreId.Equals(deletedInfo.StoreId))
				{
					changeInfo.ItemChangeType = OutlookChangeType.Delete;
				}
				return true;
			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating changed info from event",exc);
				throw exc;
			}
		}
		#endregion
	}
}
