using System;
using System.Runtime.InteropServices;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
    public partial class OutlookConnection
    {

        //Outlook Application and session
        private Outlook.Application outlookApp = null;
        private Outlook.NameSpace outlookNameSpace = null;
        private string outlookProfile = null;
        private string outlookPassword = null;
        private bool outlookShowDialog = false;
        private bool outlookStartSession = false;
        private ConnectionState outlookState = ConnectionState.Closed;
        private Outlook.ExplorerClass outlookExplorer = null;
        /// <summary>
        /// Static, so the first connection to resolve the default store fixes it for every
        /// instance; connections on different profiles would all share that one value.
        /// </summary>
        private static string defaultStoreId = null;

        public event OutlookExplorerCloseHandler OutlookExplorerClose;

        //creats a connection based on the application requested
        public OutlookConnection(Outlook.Application outlookApplication)
        {
            try
            {
                outlookApp = outlookApplication;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error passing outlook application into outlook connection", e);
                throw e;
            }
        }

        //creates an outlook connection
        public OutlookConnection(string profile, string password, bool showDialog, bool startNewSession)
        {
            try
            {
                //Set the connection information with or without a password
                outlookProfile = profile;
                outlookPassword = password;
                outlookShowDialog = showDialog;
                outlookStartSession = startNewSession;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating OutlookConnection", e);
                throw e;
            }
        }

        public OutlookConnection(string profile, string password, bool showDialog)
            : this(profile, password, showDialog, false)
        {
        }

        public OutlookConnection(string profile, string password)
            : this(profile, password, false, false)
        {
        }

        public OutlookConnection(string profile)
            : this(profile, null, false, false)
        {
        }

        public OutlookConnection()
            : this(null, null, false, false)
        {
        }

        /// <summary>
        /// The finalizer releases the namespace before the application. It runs on the finalizer
        /// thread, where rethrowing would end the process, so an error is only logged.
        /// </summary>
        ~OutlookConnection()
        {
            try
            {
                if (outlookNameSpace != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(outlookNameSpace);
                    outlookNameSpace = null;
                }

                if (outlookApp != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(outlookApp);
                    outlookApp = null;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error destroying outlookconnection", e);
            }
        }

        public string ProfileName
        {
            get
            {
                return outlookProfile;
            }

            set
            {
                outlookProfile = value;
            }
        }

        public string Password
        {
            set
            {
                outlookPassword = value;
            }
        }

        public bool ShowConnectionDialog
        {
            get
            {
                return outlookShowDialog;
            }

            set
            {
                outlookShowDialog = value;
            }
        }

        public bool StartNewSession
        {
            get
            {
                return outlookStartSession;
            }

            set
            {
                outlookStartSession = value;
            }
        }

        public ConnectionState State
        {
            get
            {
                return outlookState;
            }
        }

        public void Close()
        {
            //no real notion of the connection being held open forever so just drop the connection for now
            //This would normally never drop the connection to outlook.
            Close(false);
        }

		/// <summary>
		/// Besides reporting, this method moves the state to Closed when the application or session
		/// is gone or throws on access, and the state never goes back to Open here, so callers can
		/// use a false result to reconnect.
		/// </summary>
		public bool IsOpen()
		{
			try
			{
				//set to closed if there is a failure at some point
				if(outlookState == ConnectionState.Open)
				{
					//if outlook errors out because is is closed this will close cleanly in OlkRecordset
					if(outlookApp == null || outlookNameSpace == null)
					{
						outlookState = ConnectionState.Closed;
					}
					//Outlook session seems to remain open after it loses its app so try to get the session via api calls
					//something like this should do it because an outlook process will still run but nothing else
					try
					{
						if(outlookApp.Session == null)
						{
							outlookState = ConnectionState.Closed;
						}
						if(outlookNameSpace.Session == null)
						{
							outlookState = ConnectionState.Closed;
						}

						//no need to kill app here this just lets the DataAdapter
						//know it needs to re-init its connection

					}
					catch
					{
						outlookState = ConnectionState.Closed;
					}
				}

				if(outlookState == ConnectionState.Open)
					return true;
				else
					return false;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error checking connection status of OutlookConnection", e);
				throw e;
			}
		}

		public int GetFolderCount(string folderEntryId, string folderStoreId)
		{
			try
			{
				//find the given folder
                OutlookFolder folder = GetOutlookFolder(folderEntryId, folderStoreId);
				return folder.GetCount();
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting folder count", e);
				throw e;
			}
		}

		/// <summary>
		/// Returns null when there are no top-level folders. A folder that fails to load is logged
		/// and leaves its slot null, so callers must handle null entries.
		/// </summary>
		public OutlookFolderInfo[] GetFolderNameList()
		{
			try
			{
				//given a collection of folders this routine returns a list of the folder objects
				//the reason for the list is to navigate into subfolders and through other
				//defined folder objects

				//get the collection of folders from the namespace
                if (outlookNameSpace.Folders.Count == 0)
                    return null;

				//prep an array to hold the folder info
                OutlookFolderInfo[] folderInfoList = new OutlookFolderInfo[outlookNameSpace.Folders.Count];

				//loop through and pull up the folder names
				int i;
                Outlook.MAPIFolder folder;
                for (i = 1; i <= outlookNameSpace.Folders.Count; i++)
				{
					try
					{
						//make the mapi folder
                        folder = outlookNameSpace.Folders[i];

						//stick the folder info in the array
						folderInfoList[i - 1] = GetFolderInfo(folder);

						//let the garbage collector have these
						OutlookUtilityLibrary.ReleaseComObject(folder);
						folder = null;
					}
					catch(Exception e)
					{
                        MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Could not open outlook folder: " + e.Message, e);
					}	
				}

				return folderInfoList;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting list of folder names", e);
				throw e;
			}
		}

        /// <summary>
        /// The first successful call caches the Inbox store ID in a static field; later calls and
        /// other instances return that cached value without asking Outlook again.
        /// </summary>
        public string GetDefaultStoreId()
        {
            try
            {
                if (defaultStoreId == null)
                {
                    defaultStoreId = GetSpecialFolder(OutlookSpecialFolders.Inbox).StoreId;
                    return defaultStoreId;
                }
                else
                {
                    return defaultStoreId;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting default store id", e);
                throw e;
            }
        }

        /// <summary>
        /// Store IDs are gathered from top-level folders only and deduplicated through the
        /// Hashtable keys, so the order is not stable; null means no folders.
        /// </summary>
        private string[] GetStoreIds()
        {
            try
            {
                Hashtable storeIdTable = new Hashtable();

                // Each folder reference is released only on success; an exception before
                // ReleaseComObject leaves that reference held.
                for (int i = 1; i <= outlookNameSpace.Folders.Count; i++)
                {
                    Outlook.MAPIFolder folder = outlookNameSpace.Folders[i];
                    string storeId = folder.StoreID;

                    if (!storeIdTable.Contains(storeId))
                    {
                        storeIdTable.Add(storeId, null);
                    }

                    OutlookUtilityLibrary.ReleaseComObject(folder);
                    folder = null;
                }

                if (storeIdTable.Count > 0)
                {
                    string[] storeIdList = new string[storeIdTable.Count];
                    storeIdTable.Keys.CopyTo(storeIdList, 0);
                    return storeIdList;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting list of store ids", e);
                throw e;
            }
        }

        /// <summary>
        /// Unlike GetOutlookObject, this accepts a null storeId and searches the other stores,
        /// returning null rather than throwing when nothing matches.
        /// </summary>
        public OutlookItem GetOutlookItem(string entryId, string storeId)
        {
            try
            {
                if (entryId == null)
                {
                    throw new ArgumentNullException("Null EntryId passed to GetOutlookObject");
                }


                // A null storeId falls back to the Inbox's store, which is cached in a static
                // field and so is shared by every connection in the process.
                if (storeId == null)
                {
                    if (defaultStoreId == null)
                    {
                        OutlookFolderInfo inboxFolderInfo = GetSpecialFolder(OutlookSpecialFolders.Inbox);
                        defaultStoreId = inboxFolderInfo.StoreId;
                        storeId = defaultStoreId;
                    }
                    else
                    {
                        storeId = defaultStoreId;
                    }
                }


                Object item = null;
                try
                {
                    // An entry ID may live in a store other than the one given, so a failure here
                    // falls back to trying every store found among the top-level folders.
                    item = outlookNameSpace.GetItemFromID(entryId, storeId);
                }
                catch
                {
                    //Search for the item in another store
                    try
                    {
                        string[] storeIdList = GetStoreIds();
                        if (storeIdList != null)
                        {
                            foreach (string altStoreId in storeIdList)
                            {
                                try
                                {
                                    // The first store that resolves the ID wins, and storeId is
                                    // updated so the returned OutlookItem carries the store where
                                    // the item was actually found.
                                    item = outlookNameSpace.GetItemFromID(entryId, altStoreId);
                                    storeId = altStoreId;
                                    break;
                                }
                                catch
                                {
                                    //Continue looking
                                }
                            }
                        }
                    }
                    catch
                    {
                        // If listing the stores fails, null is returned rather than an exception;
                        // if no store resolves the ID, item stays null and null is returned just
                        // below.
                        return null;
                    }
                }

                if (item == null)
                {
                    return null;
                }
                else
                {
                    OutlookItem olkItem = new OutlookItem(item, item.GetType(), storeId);
                    return olkItem;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting object by entryId", e);
                throw e;
            }
        }

        /// <summary>
        /// Both IDs must be non-null, or ArgumentNullException is raised and then rethrown by the
        /// catch below. A lookup failure returns null instead of throwing, and only the single
        /// given store is tried.
        /// </summary>
        public Object GetOutlookObject(string entryId, string storeId)
		{
			try
			{
				//may need to change this to some sort of cast
				if(entryId == null)
				{
					throw new ArgumentNullException("Null EntryId passed to GetOutlookObject");
				}

				//typically this will be the same for all items because all items in a given folder
				//will come back with the same store id
				if(storeId == null)
				{
					throw new ArgumentNullException ("Null StoreId passed to GetOutlookObject");
				}

                Object item = null;
                try
                {
                    item = outlookNameSpace.GetItemFromID(entryId, storeId);
                }
                catch
                {
                    item = null;
                }

				//and send it back for handling later
				return item;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting object by entryId", e);
				throw e;
			}
		}

        /// <summary>
        /// Never throws: any failure is logged and reported as false. A true result means Display
        /// was invoked and the COM reference released.
        /// </summary>
        public bool DisplayOutlookObject(string entryId, string storeId, string objectType)
        {
            Object item;
            try
            {
                item = GetOutlookObject(entryId, storeId);
                if (item != null)
                {
                    // These casts to the item interfaces only check the runtime type; a mismatch
                    // throws InvalidCastException, which the catch turns into a false return. An
                    // unknown objectType skips the check and still displays the item.
                    switch (objectType)
                    {
                        case "Outlook Appt":
                        case "Outlook Calendar":
                            item = (Outlook.AppointmentItem)item;
                            break;
                        case "Outlook Journal":
                        case "Outlook Journals":
                            item = (Outlook.JournalItem)item;
                            break;
                        case "Outlook Mail":
                        case "Outlook MailItems":
                            item = (Outlook.MailItem)item;
                            break;
                        case "Outlook Task":
                        case "Outlook Tasks":
                            item = (Outlook.TaskItem)item;
                            break;
                        case "Outlook Contact":
                        case "Outlook Contacts":
                        case "Outlook Mail Sender":
                            item = (Outlook.ContactItem)item;
                            break;
                        case "Outlook Note":
                        case "Outlook Notes":
                            item = (Outlook.NoteItem)item;
                            break;
                    }

                    //This will NOT work on every outlook item for example mail
                    //reply, forward and upgradetofileitem will not work on mail but if we
                    //stick to standard outlook objects then it works with read
                    //WARNING:  WILL NOT WORK WITH ALL OBJECTS SUCH AS SENT ITEM
                    OutlookUtilityLibrary.InvokeDataObjectMethod(item, "Display", false);

                    OutlookUtilityLibrary.ReleaseComObject(item);
                    item = null;
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error displaying outlook object", e);
                return false;
            }
        }

		public string GetDefaultFolderItemType(string folderEntryId, string folderStoreId)
		{
			try
			{
				//find the given folder
                OutlookFolder folder = GetOutlookFolder(folderEntryId, folderStoreId);
				return folder.GetDefaultItemTypeString();
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Errer getting default folder item type", e);
				throw e;
			}
		}

        /// <summary>
        /// Returns an empty array for a folder with no subfolders; every slot is filled, since any
        /// failure throws instead of leaving a gap.
        /// </summary>
        public OutlookFolderInfo[] GetSubFolderInfo(string entryId, string storeId)
        {
            try
            {
                //Get the mapi folder for the entry ids
                Outlook.MAPIFolder folder = outlookNameSpace.GetFolderFromID(entryId, storeId);

                //Validate that the folder was found
                if (folder == null)
                    return null;

                OutlookFolderInfo[] folderInfoList = new OutlookFolderInfo[folder.Folders.Count];

                int i;
                Outlook.MAPIFolder subFolder;
                for (i = 1; i <= folder.Folders.Count; i++)
                {
                    //make the mapi folder
                    subFolder = folder.Folders[i];

                    //stick the folder info in the array
                    folderInfoList[i - 1] = GetFolderInfo(subFolder);

                    //let the garbage collector have these
                    OutlookUtilityLibrary.ReleaseComObject(subFolder);
                    subFolder = null;
                }

                OutlookUtilityLibrary.ReleaseComObject(folder);
                folder = null;

                return folderInfoList;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting sub folder names", e);
                throw e;
            }
        }

        /// <summary>
        /// All selected items are given the current folder's default item type, even if the
        /// selection holds items of other kinds.
        /// </summary>
        public OutlookItem[] GetSelectedObjects()
        {
            try
            {
                //Get the active explorer window
                Outlook.Explorer selection = outlookApp.ActiveExplorer();
                int count = selection.Selection.Count;

                //Create an array to hold the results == the number of items selected
                OutlookItem[] resultSelectedObjects = new OutlookItem[count];

                //The mapifolder is needed so we can read all the proper column data off of each
                //object properly.  Just using the item alone will not get you all of the data
                //At the same time we just have to create one mapi folder
                Outlook.MAPIFolder folder = selection.CurrentFolder;

                // The OutlookFolder wrapper is disposed before the raw folder is released, so the
                // wrapper never outlives the COM object it uses.
                OutlookFolder olkFolder = new OutlookFolder(folder);

                for (int i = 1; i <= count; i++)
                {
                    object item = selection.Selection[i];

                    resultSelectedObjects[i - 1] = new OutlookItem(item, olkFolder.DefaultItemType, folder.StoreID);
                }

                olkFolder.Dispose();
                olkFolder = null;

                if (folder != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(folder);
                }
                folder = null;


                if (selection != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(selection);
                }
                selection = null;

                //Return the result
                return resultSelectedObjects;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting selected objects", e);
                throw e;
            }
        }
        
        //Gets the folder information for one of the default outlook folders
        public OutlookFolderInfo GetSpecialFolder(OutlookSpecialFolders specialFolder)
        {
            try
            {
                // A missing default folder gives an empty OutlookFolderInfo instead of null, so
                // callers get back blank fields rather than an exception.
                Outlook.MAPIFolder outlookFolder = outlookNameSpace.GetDefaultFolder((Outlook.OlDefaultFolders)specialFolder);
                OutlookFolderInfo folderInfo;

                //Return the on folder information if it is found else r
                //reset to a known negative state
                if (outlookFolder != null)
                {
                    folderInfo = GetFolderInfo(outlookFolder);
                }
                else
                {
                    folderInfo = new OutlookFolderInfo();
                }

                if (outlookFolder != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(outlookFolder);
                    outlookFolder = null;
                }
                return folderInfo;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting special folder information", e);
                throw e;
            }
        }

		/// <summary>
		/// Always returns 1 on success; the IDs come back through the ref parameters, and failures
		/// throw instead of returning a code.
		/// </summary>
		public int GetCurrentFolderIds(ref string folderEntryId, ref string folderStoreId)
		{
			//gets the present folder name from outlook
            try
            {
                //first we get the explorer
                Outlook.Explorer explorer = outlookApp.ActiveExplorer();

                //then we get the folder that is the current default folder from the explorer
                Outlook.MAPIFolder mapiFolder = explorer.CurrentFolder;

                // The IDs are read before the null check below, so a null current folder throws
                // here first.
                folderEntryId = mapiFolder.EntryID;
                folderStoreId = mapiFolder.StoreID;

                if (mapiFolder != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(mapiFolder);
                }

                if (explorer != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(explorer);
                }

                explorer = null;
                mapiFolder = null;

                return 1;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting current folder name", e);
                throw e;
            }
		}

        /// <summary>
        /// Returns a Hashtable whose keys are lowercased display names and addresses and whose
        /// values are all null, so Contains can test whether a name or address belongs to the
        /// current user.
        /// </summary>
        public Hashtable GetAllCurrentUserAddresses()
        {
            try
            {
                Redemption.MAPIUtils mapi = new Redemption.MAPIUtilsClass();
                //This is the current profile name
                string profileName = mapi.CurrentProfileName;

                // The profile subkey sits under the Windows Messaging Subsystem profiles key,
                // named after the current MAPI profile as reported by Redemption.
                string regPath =
                    @"Software\Microsoft\Windows NT\CurrentVersion\Windows Messaging Subsystem\Profiles\" + profileName;

                Microsoft.Win32.RegistryKey currentUser = Microsoft.Win32.Registry.CurrentUser;
                Microsoft.Win32.RegistryKey profileRoot = currentUser.OpenSubKey(regPath);

                //this will list all accounts that are in this profile
                string[] accounts = profileRoot.GetSubKeyNames();

                Hashtable addresses = new Hashtable();

                foreach (string accountRoot in accounts)
                {
                    Microsoft.Win32.RegistryKey account = profileRoot.OpenSubKey(accountRoot);

                    //Go off and check all of the recepient names as well
                    string[] recipientKeyNames = account.GetSubKeyNames();
                    if (recipientKeyNames != null)
                    {
                        foreach (string recipientKeyName in recipientKeyNames)
                        {
                            Microsoft.Win32.RegistryKey recipientKey = account.OpenSubKey(recipientKeyName);
                            try
                            {
                                // A recipient whose value is missing or not binary makes the cast
                                // or the decode throw; the empty catch below skips only that
                                // value, so the email lookup still runs.
                                byte[] bName = (byte[])recipientKey.GetValue("Display Name");
                                // The registry values are read as UTF-16 bytes; trailing NUL
                                // characters are then stripped so that lookups against plain
                                // strings match.
                                string nameStr = System.Text.Encoding.Unicode.GetString(bName);
                                nameStr = nameStr.Replace("\0", "");

                                // Keys are lowercased before storing so that lookups are
                                // case-insensitive, provided callers lowercase their own value
                                // too.
                                if (!addresses.Contains(nameStr.ToLower()))
                                {
                                    addresses.Add(nameStr.ToLower(), null);
                                }
                            }
                            catch
                            {
                                //Ignore this there isnt a name ??? Hope this doesnt crash the app
                            }
                            
                            try
                            {
                                byte[] bAddress = (byte[])recipientKey.GetValue("Email");
                                string addressStr = System.Text.Encoding.Unicode.GetString(bAddress);
                                addressStr = addressStr.Replace("\0", "");


                                if (!addresses.Contains(addressStr.ToLower()))
                                {
                                    addresses.Add(addressStr.ToLower(), null);
                                }
                            }
                            catch
                            {
                                //Ignore this hope this doesnt crash the app
                            }
                        }
                    }
                }

                return addresses;
            }
            catch
            {
                try
                {
                    //try the old method -- this will fail if the user is not the current one
                    //in the current version of outlook ... try this if it passes hope its
                    //not to naieve hehehe.
                    Hashtable addresses = new Hashtable();

                    OutlookSenderAddress address = GetCurrentUser();
                    // The address goes in without a Contains check because the table is still
                    // empty at this point; the name does need one, since it may match the address
                    // once both are lowercased.
                    if (address.Address != null)
                    {
                        addresses.Add(address.Address.ToLower(), null);
                    }

                    if (address.Name != null)
                    {
                        if (!addresses.Contains(address.Name.ToLower()))
                        {
                            addresses.Add(address.Name.ToLower(), null);
                        }
                    }

                    return addresses;
                }
                catch(Exception e)
                {
                    MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting all current user addresses", e);
                    throw e;

                }
            }
        }

		/// <summary>
		/// Returns the current user's name and address. If the sent-items scan finds no sender seen
		/// twice, both fields come back null, so callers must check each one.
		/// </summary>
		public OutlookSenderAddress GetCurrentUser()
		{
            try
            {
                // Sets how many earlier rows are read after the last one in the sent-items scan.
                const int blockSize = 9;

                //we will need this to bypass the mad mad exchange limitaions
                string version = outlookApp.Version;
                OutlookSenderAddress user;

                user.Name = null;
                user.Address = null;

                //Assuming we arent using a version of Exchange 2003....
                //ALL OF THIS ASSUMES THAT OUTLOOK IS RUNNING ON THE CURRENT
                //USER'S PERSONAL ACCOUNT AND NOT USING A SHARED OR DELEGATED
                //PST. THIS WILL PROBABLY OVERRIDE THE CHECK BELOW AND RESULT
                //IN THE CURRENT USER'S PROFILE BEING RETURNED
                string build = version.Substring(version.LastIndexOf(".") + 1);
                int parseBuild = int.Parse(build);

                // Only a version string starting with "10." and a last segment under 6000 takes
                // the sent-items path; for "10.0.4712" the build is 4712, so it does; for
                // "11.0.5510" the else branch is used. int.Parse throws if the last segment is not
                // numeric, which lands in the outer catch.
                if ((version.StartsWith("10.")) && (parseBuild < 6000))
                {

                    //now we stick to the lowest common denominator... sent items
                    Outlook.MAPIFolder defaultFolder = outlookNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail);
                    OutlookFolder folder = new OutlookFolder(defaultFolder);

                    string[] colNames = new string[2]{"SenderName", "SenderAddress"};
                    OutlookReader outlookReader = new OutlookReader(this, defaultFolder.EntryID, defaultFolder.StoreID, colNames);

                    int i = 0;

                    //loop through some # of results for this folder and find the one sent mail
                    //that appears with the most regualrity

                    //Set some local loop variables
                    bool firstTry = true;

                    //A count of each type
                    int highValue = 0;

                    //This is the place where we keep track of all info
                    Hashtable entries = new Hashtable();

                    // The loop condition runs MoveLast once on the first pass, then MovePrevious
                    // while i stays under blockSize, so at most blockSize + 1 rows are read,
                    // newest first; for example with blockSize 9 that is the last row plus up to
                    // nine earlier ones.
                    while (((firstTry == true) && (outlookReader.MoveLast())) ||
                            (i < blockSize && outlookReader.MovePrevious()))
                    {
                        firstTry = false;

                        //The name and address
                        string name = null;
                        string address = null;

                        DataRow currentRecord = outlookReader.CurrentRow;
                        if (currentRecord != null)
                        {
                            //Get the value off the current row
                            if (currentRecord.Table.Columns.Contains("SenderName") && 
                                (!currentRecord.IsNull("SenderName")))
                            {
                                name = (string)currentRecord["SenderName"];
                            }

                            //Same for the address
                            if (currentRecord.Table.Columns.Contains("SenderAddress") &&
                                (!currentRecord.IsNull("SenderAddress")))
                            {
                                address = (string)currentRecord["SenderAddress"];
                            }

                            //Set nulls to an empty string for now
                            if (name == null)
                            {
                                name = "";
                            }

                            if (address == null)
                            {
                                address = "";
                            }

                            //Keep track of increasing values of identical addresses
                            string key = name + address;
                            // A key is counted only from its second sighting on, because the first
                            // sighting stores 1 without touching highValue; so if every one of the
                            // rows read differs, user.Name and user.Address stay null.
                            if (entries.Contains(key))
                            {
                                int entryCount = (int)entries[key];
                                entryCount++;

                                // Only a strictly higher count replaces the current pick, so when
                                // two senders tie, the one that reached that count first while
                                // walking back from the newest row is kept.
                                if (entryCount > highValue)
                                {
                                    highValue = entryCount;
                                    user.Address = address;
                                    user.Name = name;
                                }
                                
                                entries[key] = entryCount;
                            }
                            else
                            {
                                entries.Add(key, 1);
                            }
                        }

                        i++;
                    }

                    if (outlookReader != null)
                    {
                        outlookReader.Close();
                    }

                    outlookReader = null;

                    //Clean up the folder object
                    if (folder != null)
                    {
                        folder.Dispose();
                    }

                    folder = null;

                    //Clean up the mapi folder object
                    if (defaultFolder != null)
                    {
                        OutlookUtilityLibrary.ReleaseComObject(defaultFolder);
                    }
                }
                else
                {
                    Redemption.SafeCurrentUser sender = new Redemption.SafeCurrentUserClass();

                    user.Name = sender.Name;
                    user.Address = sender.Address;

                    //Redemption Clean Up
                    sender.Cleanup();
                }
                
                return user;
            }
            catch(Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting current user", e);
                throw e;
            }
		}

		public OutlookFolder GetOutlookFolder(string folderEntryId, string folderStoreId)
		{
			try
			{
				//grab the folder from the namespace
				Outlook.MAPIFolder folder = outlookNameSpace.GetFolderFromID(folderEntryId, folderStoreId);

				//make an outlook folder out of it
				OutlookFolder outlookFolder = new OutlookFolder(folder);

				//and send it back for handling later
				return outlookFolder;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook folder", e);
				throw e;
			}
		}

		public OutlookFolderInfo GetOutlookFolderInfo(string folderEntryId, string folderStoreId)
		{
			try
			{
				//grab the folder from the namespace
				Outlook.MAPIFolder folder = outlookNameSpace.GetFolderFromID(folderEntryId, folderStoreId);

                OutlookFolderInfo folderInfo = GetFolderInfo(folder);

                if (folder != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(folder);
                    folder = null;
                }

                return folderInfo;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook folder", e);
				throw e;
			}
		}

        /// <summary>
        /// Returns the existing table when dataSet already holds tableName; otherwise builds a new,
        /// unattached schema table. Item types are matched by the full interface or class name, and
        /// any other type returns null.
        /// </summary>
        public DataTable GetOutlookItemTable(DataSet dataSet, Type itemType, string tableName)
        {
            try
            {
                //If it already exists the return it
                if (tableName != null &&
                    tableName.Trim().Length > 0 &&
                    dataSet.Tables.Contains(tableName))
                {
                    return dataSet.Tables[tableName];
                }

                System.Data.DataTable defaultTable = null;

                if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItem") ||
                    (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.AppointmentItemClass")))
                {
                    defaultTable = new OutlookSchema.AppointmentItemDataTable();
                }
                else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItem") ||
                        (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.ContactItemClass")))
                {
                    defaultTable = new OutlookSchema.ContactItemDataTable();
                }
                else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItem") ||
                        (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.JournalItemClass")))
                {
                    defaultTable = new OutlookSchema.JournalItemDataTable();
                }
                else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItem") ||
                        (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.MailItemClass")))
                {
                    defaultTable = new OutlookSchema.MailItemDataTable();
                }
                else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItem") ||
                        (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.NoteItemClass")))
                {
                    defaultTable = new OutlookSchema.NoteItemDataTable();
                }
                else if (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItem") ||
                        (itemType.ToString().Equals("Microsoft.Office.Interop.Outlook.TaskItemClass")))
                {
                    defaultTable = new OutlookSchema.TaskItemDataTable();
                }

                // A blank or whitespace-only name keeps the schema's default table name.
                if (tableName != null &&
                    tableName.Trim().Length > 0 &&
                    defaultTable != null)
                {
                    defaultTable.TableName = tableName;
                }

                return defaultTable;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating table from schema", e);
                throw e;
            }
        }

        /// <summary>
        /// The returned table is not added to dataSet; the caller adds it when needed.
        /// </summary>
        public DataTable GetAttachmentTable(DataSet dataSet, string attachmentTableName)
        {
            try
            {
                //If it already exists the return it
                if (attachmentTableName != null &&
                    attachmentTableName.Trim().Length > 0 &&
                    dataSet.Tables.Contains(attachmentTableName))
                {
                    return dataSet.Tables[attachmentTableName];
                }

                DataTable defaultTable = new OutlookSchema.AttachmentItemDataTable();

                if (attachmentTableName != null &&
                    attachmentTableName.Trim().Length > 0)
                {
                    defaultTable.TableName = attachmentTableName;
                }

                return defaultTable;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting attachment table", e);
                throw e;
            }
        }

        public DataTable GetRecipientTable(DataSet dataSet, string recipientTableName)
        {
            try
            {
                //If it already exists the return it
                if (recipientTableName != null &&
                    recipientTableName.Trim().Length > 0 &&
                    dataSet.Tables.Contains(recipientTableName))
                {
                    return dataSet.Tables[recipientTableName];
                }

                DataTable defaultTable = new OutlookSchema.RecipientItemDataTable();

                if (recipientTableName != null &&
                    recipientTableName.Trim().Length > 0)
                {
                    defaultTable.TableName = recipientTableName;
                }

                return defaultTable;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting attachment table", e);
                throw e;
            }
        }

        /// <summary>
        /// Builds a table holding only the requested columns, in request order, copying only names
        /// and data types; keys, defaults and constraints in the template are not carried over. A
        /// name not in the template throws, while blank entries are skipped.
        /// </summary>
        public DataTable CreateColumnListTable(DataTable defaultTable, 
            ArrayList columnList)
        {
            try
            {
                //If the column list is null then there is nothing more to do
                if (columnList == null)
                {
                    return defaultTable;
                }

                DataTable result = new DataTable();

                //Loop through all of the requested columns
                for (int i = 0; i < columnList.Count; i++)
                {
                    string columnName = (string)columnList[i];

                    //Filter out the attachments and recipents fields they will be dealt with differantly
                    if (columnName != null &&
                        columnName.Trim().Length > 0 &&
                        !columnName.Equals("Attachments") &&
                        !columnName.Equals("Recipients"))
                    {
                        if (defaultTable.Columns.Contains(columnName))
                        {
                            //Pull down the data column
                            DataColumn columnTemplate = defaultTable.Columns[columnName];

                            //Create the column in the new dataset
                            DataColumn newColumn = new DataColumn(columnTemplate.ColumnName,
                                columnTemplate.DataType);

                            result.Columns.Add(newColumn);
                        }
                        else
                        {
                            throw new ApplicationException("Invalid column name referenced: " + columnName);
                        }
                    }
                }

                //try to keep the same name
                result.TableName = defaultTable.TableName;

                return result;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating table from columnlist", e);
                throw e;
            }
        }

        /// <summary>
        /// Adds the main table to dataSet and, when needed, the attachment and recipient tables,
        /// writing the final table names back through the ref parameters. A null columns array
        /// means every schema column, plus the attachment and recipient tables when the item type
        /// uses them.
        /// </summary>
        public void CreateDataSetForFolder(DataSet dataSet, OutlookFolder folder,
            string[] columns, ref string tableName,
            ref string attachmentTableName,
            ref string recipientTableName)
        {
            try
            {
                ArrayList columnList = null;
                DataTable attachmentTable = null;
                DataTable recipientTable = null;

                //Create the default table for this item typs
                DataTable defaultTable = GetOutlookItemTable(dataSet, folder.DefaultItemType, tableName);

                if (columns != null)
                {
                    columnList = new ArrayList(columns);
                }

                //If there were no columns specified set the columns to all columns
                if (columnList == null)
                {
                    if (OutlookItem.UsesAttachments(folder.DefaultItemType))
                    {
                        attachmentTable = GetAttachmentTable(dataSet, attachmentTableName);
                        // A table that the data set already holds, by the name asked for or by
                        // the schema's default name, is not added again.
                        if (!dataSet.Tables.Contains(attachmentTable.TableName))
                        {
                            dataSet.Tables.Add(attachmentTable);
                        }
                        attachmentTableName = attachmentTable.TableName;
                    }

                    if (OutlookItem.UsesRecipients(folder.DefaultItemType))
                    {
                        recipientTable = GetRecipientTable(dataSet, recipientTableName);
                        if (!dataSet.Tables.Contains(recipientTable.TableName))
                        {
                            dataSet.Tables.Add(recipientTable);
                        }
                        recipientTableName = recipientTable.TableName;
                    }
                }
                else
                {
                    //Add these columns to every query... without these its impossible
                    //to know which reocrd is which or lookup a record number
                    if (!columnList.Contains("StoreId"))
                    {
                        columnList.Add("StoreId");
                    }

                    if (!columnList.Contains("EntryID"))
                    {
                        columnList.Add("EntryID");
                    }

                    if (columnList.Contains("Attachments"))
                    {
                        attachmentTable = GetAttachmentTable(dataSet, attachmentTableName);
                        if (!dataSet.Tables.Contains(attachmentTable.TableName))
                        {
                            dataSet.Tables.Add(attachmentTable);
                        }
                        attachmentTableName = attachmentTable.TableName;
                    }

                    if (columnList.Contains("Recipients"))
                    {
                        recipientTable = GetRecipientTable(dataSet, recipientTableName);
                        if (!dataSet.Tables.Contains(recipientTable.TableName))
                        {
                            dataSet.Tables.Add(recipientTable);
                        }

                        recipientTableName = recipientTable.TableName;
                    }

                    // Attachments and Recipients were left in columnList only so the child tables
                    // get created; CreateColumnListTable drops them from the main table.
                    defaultTable = CreateColumnListTable(defaultTable, columnList);
                    if (tableName != null)
                    {
                        defaultTable.TableName = tableName;
                    }
                    else
                    {
                        tableName = defaultTable.TableName;
                    }
                }

                //Add the main table unless the data set already holds it
                if (!dataSet.Tables.Contains(defaultTable.TableName))
                {
                    dataSet.Tables.Add(defaultTable);
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating dataset for folder", e);
                throw e;
            }
        }

        public void SendMail(string address, string subject,
            string body, string signature, string attachment,
            string ccString, string bccString)
        {
            try
            {
                // Open is defined in another part of this partial class; each public create or
                // send method calls it first so outlookApp is set before CreateItem runs.
                Open();

                //Create a mail item and populate its fields
                Outlook.MailItem item = (Outlook.MailItem)outlookApp.CreateItem(Outlook.OlItemType.olMailItem);
                Redemption.SafeMailItem redItem = new Redemption.SafeMailItemClass();

                OutlookFolderInfo draftFolder = GetSpecialFolder(OutlookSpecialFolders.Drafts);

                // Recipients are added through the Redemption wrapper, while CC, BCC, subject and
                // body go straight onto the Outlook item.
                redItem.Item = item;
                redItem.Recipients.Add(address);
                item.CC = ccString;
                item.BCC = bccString;
                item.Subject = subject;
                item.Body = body;
                // The plain body is wrapped into a minimal HTML body without escaping, so any
                // markup in body is rendered as HTML.
                item.HTMLBody = "<HTML><BODY>" + body + "</BODY></HTML>";

                if (attachment != null &&
                    attachment != "")
                {
                    // The attachment path is also used as its display name, and position 1 places
                    // it at the start of the body.
                    item.Attachments.Add(attachment,
                        Outlook.OlAttachmentType.olByValue, 1, attachment);
                }

                item.Save();

                // The item has been saved, so EntryID now exists. It is looked up again in the
                // Drafts store, where a saved new mail is expected to live, and that fresh
                // reference is what gets displayed.
                DisplayOutlookObject(item.EntryID, draftFolder.StoreId, "Outlook Mail");

                OutlookUtilityLibrary.ReleaseComObject(item);
                item = null;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating dataset for folder", e);
                throw e;
            }
        }

        public void AttachContactItemsToNewItem(OutlookItemIds[] contactItems, string defaultItemName, string newItemType)
        {
            try
            {
                Open();

                // A null or empty ID list returns before any item is created, so no blank item is
                // displayed either.
                if (contactItems == null || contactItems.GetLength(0) == 0)
                {
                    return;
                }

                // An unrecognised newItemType creates nothing and returns quietly; the accepted
                // values are Appointment, Contact, Journal, Mail, Note and Task.
                switch (newItemType)
                {
                    case "Appointment":
                        //Create the item
                        Outlook.AppointmentItem appointmentItem = (Outlook.AppointmentItem)outlookApp.CreateItem(Outlook.OlItemType.olAppointmentItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                // Each contact is resolved and linked on its own; lookup or link
                                // failures are swallowed so one bad ID does not stop the others or
                                // the display.
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        appointmentItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        appointmentItem.Display(false);

                        break;
                    case "Contact":
                        //Create the item
                        Outlook.ContactItem contactItem = (Outlook.ContactItem)outlookApp.CreateItem(Outlook.OlItemType.olContactItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        contactItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        contactItem.Display(false);

                        break;
                    case "Journal":
                        //Create the item
                        Outlook.JournalItem journalItem = (Outlook.JournalItem)outlookApp.CreateItem(Outlook.OlItemType.olJournalItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        journalItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        journalItem.Display(false);

                        break;
                    case "Mail":
                        //Create the item
                        Outlook.MailItem mailItem = (Outlook.MailItem)outlookApp.CreateItem(Outlook.OlItemType.olMailItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        mailItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        mailItem.Display(false);

                        break;
                    case "Note":
                        //Create the item
                        Outlook.NoteItem noteItem = (Outlook.NoteItem)outlookApp.CreateItem(Outlook.OlItemType.olNoteItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        noteItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        noteItem.Display(false);

                        break;
                    case "Task":
                        //Create the item
                        Outlook.TaskItem taskItem = (Outlook.TaskItem)outlookApp.CreateItem(Outlook.OlItemType.olTaskItem);

                        //Attach the objects to the new object
                        foreach (OutlookItemIds id in contactItems)
                        {
                            try
                            {
                                Object tempItem = GetOutlookObject(id.EntryId, id.StoreId);
                                if (tempItem != null)
                                {
                                    try
                                    {
                                        taskItem.Links.Add(tempItem);
                                    }
                                    catch
                                    {
                                    }
                                }
                            }
                            catch
                            {
                            }
                        }

                        //Display the new item
                        taskItem.Display(false);

                        break;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error attaching outlook item to new outlook item", e);
                throw e;
            }
        }

        public void CreateAndDisplayItem(string itemType)
        {
            try
            {
                Open();

                // As above, an unknown itemType does nothing and raises no error.
                switch (itemType)
                {
                    //Create an appointment
                    case "Appointment":
                        Outlook.AppointmentItem appointmentItem = (Outlook.AppointmentItem)outlookApp.CreateItem(Outlook.OlItemType.olAppointmentItem);
                        appointmentItem.Display(false);
                        break;
                    //Create a contact
                    case "Contact":
                        Outlook.ContactItem contactItem = (Outlook.ContactItem)outlookApp.CreateItem(Outlook.OlItemType.olContactItem);
                        contactItem.Display(false);
                        break;
                    //Create a journal
                    case "Journal":
                        Outlook.JournalItem journalItem = (Outlook.JournalItem)outlookApp.CreateItem(Outlook.OlItemType.olJournalItem);
                        journalItem.Display(false);
                        break;
                    //Create an email message
                    case "Mail":
                        Outlook.MailItem mailItem = (Outlook.MailItem)outlookApp.CreateItem(Outlook.OlItemType.olMailItem);
                        mailItem.Display(false);
                        break;
                    //Create a Note
                    case "Note":
                        Outlook.NoteItem noteItem = (Outlook.NoteItem)outlookApp.CreateItem(Outlook.OlItemType.olNoteItem);
                        noteItem.Display(false);
                        break;
                    //Create a Task
                    case "Task":
                        Outlook.TaskItem taskItem = (Outlook.TaskItem)outlookApp.CreateItem(Outlook.OlItemType.olTaskItem);
                        taskItem.Display(false);
                        break;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating and displaying new item", e);
                throw e;
            }
        }

        internal Outlook.MAPIFolder GetOutlookMAPIFolder(string folderEntryId, string folderStoreId)
        {
            try
            {
                //grab the folder from the namespace
                Outlook.MAPIFolder folder = outlookNameSpace.GetFolderFromID(folderEntryId, folderStoreId);
                return folder;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook folder", e);
                throw e;
            }
        }

		/// <summary>
		/// Raises OutlookExplorerClose with this connection as the sender and empty event args, and
		/// does nothing if no handler is attached.
		/// </summary>
		private void OnOutlookExplorerClose()
		{
            try
            {
                //throw the close up the food chain
                if (OutlookExplorerClose != null)
                {
                    OutlookExplorerClose(this, EventArgs.Empty);
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error on outlook explorer close event", e);
                throw e;
            }
		}

        internal Outlook.MAPIFolder GetOutlookMAPIFolder(string folderPath)
		{
			try
			{
				//gets folders by name (no subfolders at this point)
				//init vars
				Outlook.MAPIFolder folder;

				//look up folder the the path type
                int folderType = GetOutlookDefaultFolderType(folderPath);

				//make sure we found a valid folder to work with
				if(folderType >= 0)
				{
					//pull the folder and stick with it
					folder = outlookNameSpace.GetDefaultFolder((Outlook.OlDefaultFolders)folderType);

					//and we are done here
                    return folder;
				}

				//go off and get custom folders now
			
				//bust the path of the folders out to an array
				string folderName = null;

				string folders = folderPath;


				//get the folder token to be searched for
				int separator = folders.IndexOf(@"\");
				if(separator >= 0)
				{
					folderName = folders.Substring(0, separator);
					folders = folders.Substring((int)(separator + 1));
				}
				else
				{
					folderName = folders;
					folders = null;
				}


				// Walks the backslash-separated path one level at a time, starting from the
				// top-level folders; for "Mailbox\Inbox\Sub", "Mailbox" is matched first, then
				// "Inbox" among its children, then "Sub".
				Outlook.Folders folderList = outlookNameSpace.Folders;
				int i;
				while(folderList != null)
				{
					bool found = false;
					for (i = 1; i <= folderList.Count; i++)
					{
						folder = folderList[i];
						
						// Names are compared exactly and case-sensitively, and the first match at
						// each level is taken.
						if(folderName.Equals(folder.Name))
						{
							//if the folders arrray is null then we found our folder
							if(folders == null)
							{
								OutlookUtilityLibrary.ReleaseComObject(folderList);
								folderList = null;
								return folder;
							}

							//if the folders arrray is not null we found a parent folder in
							//our folder path so drill to the next folder and keep going
							separator = folders.IndexOf(@"\");
							// The parent's Folders collection becomes the next level before the
							// parent folder is released just below; the previous folderList
							// reference is replaced without being released.
							folderList = folder.Folders;
							if(separator >= 0)
							{
								folderName = folders.Substring(0, separator);
								folders = folders.Substring((int)(separator + 1));
							}
							else
							{
								folderName = folders;
								folders = null;
							}
							found = true;
						}
						OutlookUtilityLibrary.ReleaseComObject(folder);
						folder = null;

						//start over at the first of the sub folders
						if(found)
							break;
					}

					//the next folder in the path does not exist
					if(!found)
						break;
				}

				if(folderList != null)
				{
					OutlookUtilityLibrary.ReleaseComObject(folderList);
				}
				folderList = null;

				// A null return means some segment of the path had no match.
				return null;
			}
			catch(Exception e)
			{
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting outlook folder "+folderPath, e);
				throw e;
			}
		}

		/// <summary>
		/// Returns an OlDefaultFolders value cast to int, or -1 when the name is not one of the
		/// listed well-known folders; the match is exact and case-sensitive.
		/// </summary>
		private int GetOutlookDefaultFolderType(string folderName)
		{
            try
            {
                if (folderName.Equals("Calendar"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderCalendar);
                }
                if (folderName.Equals("Contacts"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderContacts);
                }
                else if (folderName.Equals("Deleted"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderDeletedItems);
                }
                if (folderName.Equals("Drafts"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderDrafts);
                }
                else if (folderName.Equals("Inbox"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderInbox);
                }
                else if (folderName.Equals("Journal"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderJournal);
                }
                else if (folderName.Equals("Notes"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderNotes);
                }
                else if (folderName.Equals("Outbox"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderOutbox);
                }
                else if (folderName.Equals("Sent Items"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderSentMail);
                }
                else if (folderName.Equals("Tasks"))
                {
                    return ((int)Outlook.OlDefaultFolders.olFolderTasks);
                }

                return -1;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting default folder type", e);
                throw e;
            }
		}

        private void OutlookLogonComplete()
        {
            //fires on logon complete
            try
            {
                // This is the only place shown that sets the state to Open, so IsOpen stays false
                // until logon completes.
                outlookState = ConnectionState.Open;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing logon complete event", e);
                throw e;
            }
        }

        //Not used
		private void OutlookItemSend(object sendObject, ref bool allowSend)
		{
		}

		//Not used
		private void OutlookNewMail()
		{
		}

		//Not used
		private void OutlookOptionPages(Microsoft.Office.Interop.Outlook.PropertyPages pagesObject)
		{
			
		}

		//Not used
		private void OutlookReminder(object reminderObject)
		{
		}

		//Not used
		private void OutlookStartup()
		{
		}

		/// <summary>
		/// The explorer field is cleared after subscribers are told, so handlers can still see it
		/// while they run.
		/// </summary>
		private void ExplorerEvents_Event_Close()
		{
            try
            {
                //drop out via the explorer close event
                OnOutlookExplorerClose();
                outlookExplorer = null;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error handling outlook explorer close event", e);
                throw e;
            }
		}

        /// <summary>
        /// Path, subfolder count and item count fall back to the folder name, 0 and 0 when a store
        /// cannot supply them, so those values can be placeholders rather than real counts.
        /// </summary>
        internal OutlookFolderInfo GetFolderInfo(Outlook.MAPIFolder folder)
        {
            try
            {
                if (folder == null)
                {
                    throw new ArgumentNullException("Null folder given to get folder info");
                }
                else
                {
                    OutlookFolderInfo result;

                    OutlookFolder utilityFolder = new OutlookFolder(folder);

                    result = new OutlookFolderInfo();

                    result.FolderName = folder.Name;

                    //Exchange and other folders will not have a path available from GetPath();
                    //in this case just use the folder name as the path
                    try
                    {
                        result.FolderPath = utilityFolder.GetPath();
                    }
                    catch
                    {
                        result.FolderPath = folder.Name;
                    }

                    //Exchange and other folders will not have a number of subfolders here
                    //in this case just use 0
                    try
                    {
                        result.SubFolderCount = folder.Folders.Count;
                    }
                    catch
                    {
                        result.SubFolderCount = 0;
                    }

                    //Same thing on Exchange folders
                    try
                    {
                        result.ItemCount = folder.Items.Count;
                    }
                    catch
                    {
                        result.ItemCount = 0;
                    }

                    // LastSync records when this snapshot was taken, in local time.
                    result.LastSync = DateTime.Now;
                    result.EntryId = folder.EntryID;
                    result.StoreId = folder.StoreID;


                    string defaultItemTypeString = null;
                    // Any other item type leaves DefaultItemType null.
                    switch (folder.DefaultItemType)
                    {
                        case Outlook.OlItemType.olAppointmentItem:
                            defaultItemTypeString = "AppointmentItem";
                            break;
                        case Outlook.OlItemType.olContactItem:
                            defaultItemTypeString = "ContactItem";
                            break;
                        case Outlook.OlItemType.olJournalItem:
                            defaultItemTypeString = "JournalItem";
                            break;
                        case Outlook.OlItemType.olMailItem:
                            defaultItemTypeString = "MailItem";
                            break;
                        case Outlook.OlItemType.olNoteItem:
                            defaultItemTypeString = "NoteItem";
                            break;
                        case Outlook.OlItemType.olTaskItem:
                            defaultItemTypeString = "TaskItem";
                            break;
                    }

                    result.DefaultItemType = defaultItemTypeString;

                    try
                    {
                        utilityFolder.Dispose();
                    }
                    catch
                    {
                        //Ignore this
                    }

                    utilityFolder = null;

                    return result;
                }
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting folder info for folder", e);
                throw e;
            }
        }
    }
}
