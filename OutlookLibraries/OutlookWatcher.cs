using System;
using System.Data;
using System.Collections;
using OutlookLibraries;

namespace OutlookLibraries
{
	public class OutlookWatcher
	{
		#region Private Members	

		private OutlookFolderInfo[] watchedFoldersInfo;	//info of folders for which we want to watch events		
		private Queue outlookQ;	//queue of outlook events, folder name and action performed on folder (add,delete,update)
		private OutlookConnection outlookConn;  //connection to outlook
		private OutlookFolderInfo deletedInfo;  //info of deleted folder in outlook

		private ArrayList watchedFolders;	//array of watched outlook folders
		#endregion Private Members
		
		#region Properties
		
		public bool OutlookChangesPending //property that returns true if any folder has pending changes
		{
			get
			{
				bool returnValue;
				try
				{
					// Before Start has run, watchedFolders is null and the result is false.
					if(watchedFolders != null)
					{
						lock(watchedFolders)
						{
							foreach (OutlookFolder o in watchedFolders)
							{
								if (o.HasPendingChanges)
								{
									return true;
								}
							}
						}
					}
					returnValue = false;
				}
				catch(Exception exc)
				{	
					//Modify the following code to handle exceptions in your own way
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook changes pending",exc);
					//throw allows the overall calling method to handle exceptions accordingly
					throw exc;
				}
				return returnValue;
			}
		}
		public bool OutlookFolderOutOfSync //property that returns true if folder(s) is is out of sync
		{
			get
			{
				bool returnValue;
				try
				{
					if(watchedFolders != null)
					{
						lock(watchedFolders)
						{
							foreach (OutlookFolder o in watchedFolders)
							{
								if (o.FolderOutOfSync)
								{
									return true;
								}
							}
						}
					}
					returnValue = false;
				}
				catch(Exception exc)
				{	
					//Modify the following code to handle exceptions in your own way
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook changes pending",exc);
					//throw allows the overall calling method to handle exceptions accordingly
					throw exc;
				}
				return returnValue;
			}
		}
		//property that returns the watchedFolders array
		public ArrayList WatchedFolders
		{
			get
			{
				return watchedFolders;
			}
		}
		#endregion
		
		#region Constructor
		public OutlookWatcher(OutlookConnection outlookConnection,OutlookFolderInfo[] outlookFolders)
		{
			// A null folder array is rejected, but an empty array is allowed and leaves only the
			// deleted items folder to watch.
			if (outlookFolders == null)
			{
				throw new System.NullReferenceException("Invalid outlook folders passed to OutlookWatcher constructor");
			}
			
			try
			{
				watchedFoldersInfo = outlookFolders;
				outlookQ = new Queue();
				// A null connection gets a new OutlookConnection, which this watcher then opens
				// and closes.
				if(outlookConnection == null)
				{
					outlookConn = new OutlookConnection();
				}
				else
				{
					outlookConn = outlookConnection;
				}

			}
			catch (Exception exc)	
			{
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new OutlookWatcher", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc; 
			}
		}
		public OutlookWatcher(OutlookFolderInfo[] outlookFolders) : this(null, outlookFolders) {}
		#endregion Constructor

		#region Public Methods				
		/// <summary>
		/// Method that starts watching outlook events
		/// </summary>				
		public void Start()
		{
			try
			{				
				
				bool containsDeletedFolder = false;
				// The connection is opened only when it is not already open, so a caller can pass
				// a connection that is already open.
				if(outlookConn.State != ConnectionState.Open)
				{
					outlookConn.Open();
				}
				
				//Try to get folder info for deleted folder just to assure that server has a record
				deletedInfo = outlookConn.GetSpecialFolder(OutlookSpecialFolders.DeletedItems);															
				// This throws if the deleted items folder cannot be resolved. It runs before
				// watchedFolders is rebuilt, so a failure leaves the folder list as it was.
				outlookConn.GetOutlookFolder(deletedInfo.EntryId,deletedInfo.StoreId);

				//If we made it here it means that the deleted folder already exists in the database
				watchedFolders = new ArrayList(watchedFoldersInfo.GetLength(0)+1);	//Get pointers to the watched folders				
				
				lock(watchedFolders)
				{
					//iterate through folder info array, getting references to Outlook folders
					foreach (OutlookFolderInfo f in watchedFoldersInfo)
					{
						// This detects the deleted items folder among the requested folders so
						// that it is not added a second time.
						if(f.StoreId.Equals(deletedInfo.StoreId) && f.EntryId.Equals(deletedInfo.EntryId))
						{
							containsDeletedFolder = true;
						}
						OutlookFolder tempFolder =  outlookConn.GetOutlookFolder(f.EntryId,f.StoreId);					
						tempFolder.SynchronizationMode = f.SynchronizationMode;
						// Each folder is seeded with the stored item count and last sync time,
						// which it uses to judge whether it is out of sync.
						tempFolder.SetFolderItemCount(f.ItemCount);
						tempFolder.SetFolderLastSyncDateTime(f.LastSync);
						watchedFolders.Add(tempFolder);
					}
					//Add deleted folder if organization is not monitoring it					
					if(!containsDeletedFolder)
					{
						OutlookFolder folderDel = outlookConn.GetOutlookFolder(deletedInfo.EntryId,deletedInfo.StoreId);
						watchedFolders.Add(folderDel);
					}
					//Reorder folders if necessary
					ReOrderFolders();		

					//start watching event on each folder
					foreach (OutlookFolder o in watchedFolders)
					{
						o.StartWatchingEvents();
					}
				}
			}
			catch (Exception exc)
			{
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error starting outlook watcher",exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;; 
			}
		}
		/// <summary>
		/// Method that stops watching outlook events
		/// </summary>			
		public void Stop()
		{
			try
			{
				// Stop closes the connection but keeps watchedFolders, so the properties still
				// read the folders held from the last Start.
				outlookConn.Close();	
			}
			catch (Exception exc)
			{	
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error stopping file watcher", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc; 
			}
		}		
		/// <summary>
		/// Method that adds changes that have occurred in an Outlook folder since last scan to the given queue
		/// </summary>
		public void GetOutlookChanges(Queue returnChanges,OutlookFolder folder)
		{											
			try
			{
				if(folder.HasPendingChanges == false)
				{
					//Do nothing if no pending changes
					return;
				}
				Queue events = folder.GetPendingChanges();
				//Iterate through all items in queue
				while(events != null && events.Count > 0)
				{
					object currEvent = events.Dequeue();
					// This cast assumes the pending-change queue holds only OutlookItemsEventArgs,
					// and anything else throws InvalidCastException.
					OutlookItemsEventArgs evtArgs = (OutlookItemsEventArgs) currEvent;
					OutlookItemChangedInfo changeInfo = new OutlookItemChangedInfo();
					changeInfo.FolderName = evtArgs.FolderName;		
					changeInfo.FolderEntryId = evtArgs.FolderEntryId;				
					changeInfo.FolderStoreId = evtArgs.FolderStoreId;
					changeInfo.ItemChangeType = evtArgs.ItemChangeType;							
					if(OutlookItem.IsValidType(evtArgs.FolderItem.GetType().ToString()))
					{
						System.Reflection.PropertyInfo pInfoEntryId;
						System.Reflection.MethodInfo getterEntryId;	
						System.Reflection.PropertyInfo pInfoParent;
						System.Reflection.MethodInfo getterParent;						
						Microsoft.Office.Interop.Outlook.MAPIFolder parentFolder;
						try
						{
							//Attempt to get the entry id for the outlook item.  If the entry id is not found,
							//this item has been deleted need to find the item through alternative means or
							//That the specified object type is not supported.
							pInfoEntryId = evtArgs.FolderItem.GetType().GetProperty("EntryID");	
							if(pInfoEntryId == null)
							{								
								// Items with no EntryID property are skipped without being added
								// to returnChanges.
								continue;
							}
							getterEntryId = pInfoEntryId.GetGetMethod();
							// This reads EntryID through reflection because FolderItem is held as
							// an object of any supported item type.
							changeInfo.ItemEntryId = (string) getterEntryId.Invoke(evtArgs.FolderItem, new object[] {});
							changeInfo.ItemType = evtArgs.FolderItem.GetType();
						}
						catch
						{
							//release the outlook item because this code path always returns to the client
							try
							{
								if (evtArgs.FolderItem != null)
								{
									// Setting FolderItem to null after release stops the release
									// block at the end of the loop from releasing the same COM
									// object again.
									OutlookUtilityLibrary.ReleaseComObject(evtArgs.FolderItem);
									evtArgs.FolderItem = null;
								}
							} 
							catch { } //don't care if release fails
							continue;
						}

						//Now get parent and make sure that stil the current folder being processed
						try
						{
							pInfoParent = evtArgs.FolderItem.GetType().GetProperty("Parent");								
							if(pInfoParent != null)
							{
								getterParent = pInfoParent.GetGetMethod();																	
								parentFolder = (Microsoft.Office.Interop.Outlook.MAPIFolder) getterParent.Invoke(evtArgs.FolderItem,new object[] {});
								// The item is dropped only when its parent differs by both name
								// and entry id and the event did not come from the deleted items
								// folder. The item is then skipped, and the remaining events in
								// the local queue are still examined on this call.
								if(!parentFolder.Name.Equals(evtArgs.FolderName)
									&& !parentFolder.EntryID.Equals(evtArgs.FolderEntryId) && !evtArgs.FolderEntryId.Equals(deletedInfo.EntryId))
								{
									//release the outlook item because this code path always returns to the client
									try
									{
										if (evtArgs.FolderItem != null)
										{
											OutlookUtilityLibrary.ReleaseComObject(evtArgs.FolderItem);
											evtArgs.FolderItem = null;
										}
									} 
									catch { } //don't care if release fails

									try
									{
										OutlookUtilityLibrary.ReleaseComObject(parentFolder);
										parentFolder = null;
									}
									catch {}
									continue;
								}
							}
							
						}
						catch
						{
							//Intentionally catch all exceptions and ignore, can end up here when deleting meeting
							//in the deleted items folder and parent is forced to be deleted items folder since
							//meeting is rendered useless.  This exception will become unnecessary once all item
							//types are supported and Parent object in no longer referenced.
						}
					}
					else
					{
						//release the outlook item because this code path always returns to the client
						try
						{
							if (evtArgs.FolderItem != null)
							{
								OutlookUtilityLibrary.ReleaseComObject(evtArgs.FolderItem);
								evtArgs.FolderItem = null;
							}
						} 
						catch { } //don't care if release fails
						// Items whose type fails OutlookItem.IsValidType are released and skipped,
						// and later events in the local queue are still examined.
						continue;
					}
					//If changes have occurred to deleted items folder, map the item to delete changeinfo type
					if(changeInfo.FolderEntryId.Equals(deletedInfo.EntryId) && changeInfo.FolderStoreId.Equals(deletedInfo.StoreId))
					{
						changeInfo.ItemChangeType = OutlookChangeType.Delete;
						returnChanges.Enqueue(changeInfo);
					}
					else
					{					
						returnChanges.Enqueue(changeInfo);					
					}
					//release the outlook item because this code path always returns to the client
					try
					{
						if (evtArgs.FolderItem != null)
						{
							OutlookUtilityLibrary.ReleaseComObject(evtArgs.FolderItem);
							evtArgs.FolderItem = null;
						}
					} 
					catch { } //don't care if release fails
				}
			}
			catch(Exception exc)
			{	
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook changes from outlook folder", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;				
			}			
		}

		public Queue GetOutlookChanges()
		{
			try
			{
				Queue returnChanges = new Queue();
				//Iterate through each folder
				if(watchedFolders != null)
				{
					lock(watchedFolders)
					{
						foreach(OutlookFolder outFolder in watchedFolders)
						{
							//Only need to worry about this if storage mode is client
							if(outFolder.SynchronizationMode == OutlookSynchronizationMode.SyncToClient)
							{
								GetOutlookChanges(returnChanges,outFolder);
							}
						}
					}
				}
				return returnChanges;
			}
			catch(Exception exc)
			{	
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting file changes", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;
			}			
		}		
		/// <summary>
		/// Get a list of folders that are out of sync
		/// </summary>
		/// <returns>Array of OutlookFolder objects</returns>
		public OutlookFolder[] GetOutlookFoldersOutOfSync()
		{
			try
			{
				ArrayList LocalChanges = new ArrayList();
				//Iterate through each folder
				if(watchedFolders != null)
				{
					lock(watchedFolders)
					{
						foreach(OutlookFolder outFolder in watchedFolders)
						{
							if(outFolder.FolderOutOfSync)							
							{
								LocalChanges.Add(outFolder);
							}
						}
					}
				}
				// This returns an empty array, not null, when no folder is out of sync or Start
				// has not run.
				OutlookFolder[] returnOutlookFolders = (OutlookFolder[]) LocalChanges.ToArray(typeof(OutlookFolder));
				return returnOutlookFolders;
			}
			catch(Exception exc)
			{	
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook folders out of sync", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;
			}
		}
		public OutlookFolderInfo[] GetWatchedFolderInfo()
		{
			try
			{
				// This returns null, not an empty array, before Start or when there are no
				// folders.
				if(watchedFolders == null || watchedFolders.Count == 0)
				{
					return null;
				}
				// The array is sized before the lock is taken, so the count is read outside the
				// lock.
				OutlookFolderInfo[] fInfo = new OutlookFolderInfo[watchedFolders.Count];
				lock(watchedFolders)
				{
					for(int count = 0; count < watchedFolders.Count; count++)
					{
						OutlookFolder outFolder = (OutlookFolder) watchedFolders[count];
						OutlookFolderInfo fldrInfo = outFolder.GetFolderInfo();
						fInfo[count] = fldrInfo;
					}
				}
				return fInfo;
			}
			catch (Exception exc)
			{	
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error writing outlook folders to hashtable", exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;
			}
		}			
		#endregion Public Methods
		
		#region Private Methods
		/// <summary>
		/// This swaps folders towards fixed slots 0 to 5 by name. The Count checks keep each target
		/// index in range, and Inbox needs no check because the loop only runs when the list is not
		/// empty. For example, [Calendar, Inbox, X] becomes [X, Inbox, Calendar] after the first
		/// pass, then [Inbox, X, Calendar].
		/// </summary>
		private void ReOrderFolders()
		{
			//Always organize folder collection as Inbox, Sent Items, Calendar, Contacts, Notes, Tasks for performance reasons
			try
			{
				for(int count = 0; count < watchedFolders.Count; count++)
				{
					OutlookFolder o = (OutlookFolder) watchedFolders[count];	
					if(o.FolderName.Equals("Inbox"))
					{
						//Swap folders
						OutlookFolder o1 = (OutlookFolder) watchedFolders[0];						
						watchedFolders[count] = o1;
						watchedFolders[0] = o;
					}
					else if(o.FolderName.Equals("Sent Items") && watchedFolders.Count > 1)
					{
						OutlookFolder o1 = (OutlookFolder) watchedFolders[1];
						watchedFolders[count] = o1;
						watchedFolders[1] = o;
					}
					else if(o.FolderName.Equals("Calendar") && watchedFolders.Count > 2)
					{
						OutlookFolder o1 = (OutlookFolder) watchedFolders[2];
						watchedFolders[count] = o1;
						watchedFolders[2] = o;
					}
					else if(o.FolderName.Equals("Contacts") && watchedFolders.Count > 3)
					{
						OutlookFolder o1 = (OutlookFolder) watchedFolders[3];
						watchedFolders[count] = o1;
						watchedFolders[3] = o;
					}
					else if(o.FolderName.Equals("Notes") && watchedFolders.Count > 4)
					{
						OutlookFolder o1 = (OutlookFolder) watchedFolders[4];
						watchedFolders[count] = o1;
						watchedFolders[4] = o;
					}
					else if(o.FolderName.Equals("Tasks") && watchedFolders.Count > 5)
					{
						OutlookFolder o1 = (OutlookFolder) watchedFolders[5];
						watchedFolders[count] = o1;
						watchedFolders[5] = o;
					}					
				}
			}
			catch (Exception exc)
			{
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error reordering folders",exc);
				//throw allows the overall calling method to handle exceptions accordingly
				throw exc;
			}
		}
		#endregion Private Methods
				
		#region Event Handling Methods 
		private void FolderItemsEvent (object sender, OutlookItemsEventArgs e)
		{			
		    try
			{
				// Errors here are logged and not rethrown, so a failed enqueue does not propagate
				// back to the event source.
				outlookQ.Enqueue(e);
			}
			catch (Exception exc)
			{
				//Modify the following code to handle exceptions in your own way
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing folder event",exc);				
			}
		}
		#endregion Event Handling Methods 
	}
}
