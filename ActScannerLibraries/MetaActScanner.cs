using System;
using System.Data;
using System.Collections;
using System.IO;
using System.Threading;
using ActDatabaseLibraries;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace ActScannerLibraries
{
	/// <summary>
	/// Walks the contact table and builds the index: a root "ACT! Data" folder, one folder per
	/// company, one per contact, and "ACT! Notes" and "ACT! Activities" subfolders under each
	/// contact. Each note and activity is also filed into a shared year/month/day date index.
	/// Progress, completion and errors are reported through the events below.
	/// </summary>
	public class MetaActScanner
	{
		string actDBPath = null;
		private MetaDataManager actDataManager;
		private DateFolderObject rootFolder;
		private Hashtable dateList;

		private int recordCount = 0;
		private int recordsProcessed = 0;

		public int RecordCount { get { return recordCount; } }
		public int RecordsProcessed { get { return recordsProcessed; } }

		public event ActItemScanStartHandler ActItemScanStart;
		public event ActContactScanStartHandler ActContactScanStart;
		public event ActScanStartHandler ActScanStart;
		public event ActContactItemsScanStartHandler ActContactItemsScanStart;
		public event ActFinishedScanHandler ActFinishedScan;
		public event ThreadErrorHandler ThreadError;

		public MetaActScanner(MetaDataManager dataMgr, string strActDBPath)
		{
			// A path that is only whitespace is rejected as well as null.
			if (strActDBPath == null || strActDBPath.Trim().Length == 0)
			{
				throw new ArgumentNullException("Null database path passed to meta act scanner");
			}

			if (dataMgr == null)
			{
				throw new ArgumentNullException("dataMgr");
			}
			
			try
			{
				actDBPath = strActDBPath;
				actDataManager = dataMgr;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error constructing new meta act scanner", e);
				throw e;
			}
		}


		/// <summary>
		/// Scans act database and stores data in meta act database.
		/// </summary>
		public void ScanAct()
		{
			try
			{
				// Initialize date list
				dateList = new Hashtable();

				// Get contacts
				int count = this.GetActContacts();

				// The count passed here is RecordsProcessed, which includes skipped nameless
				// contacts.
				if (ActFinishedScan != null)
				{
					ActFinishedScanArgs fsa = new ActFinishedScanArgs(count);
					ActFinishedScan(this, fsa);
				}
			}
			catch (ThreadAbortException ae)
			{
				// On an abort, the finished event reports RecordCount, the total, rather than the
				// number actually processed.
				this.AbortScan(ae);
			}
			catch (Exception e)
			{
				// Other failures are not rethrown. They are published and raised through
				// ThreadError instead.
				HandleThreadError("Error scanning act database", e);
			}
		}

		/// <summary>
		/// Get all contacts and migrate to MetaDataContact
		/// </summary>
		/// <returns></returns>
		private int GetActContacts()
		{
			try
			{
				// Initialize variables
				ACTDataReader contactReader;
				DataRow dr;
				MetaDataAttr dataAttr;
				MetaDataFolder parentFolder;
				Hashtable currentFolders = null;
				Hashtable currentAttributes;
				Hashtable rootAttributes;
				ArrayList appAttributes;
				MetaDataAttrIndex index;
				MetaDataAttrIndex rootIndex;
				string companyKey;
				string senderName;
				MetaDataItem newItem;
				string id;
				DateTime itemDate;

				ActScanStartArgs args;
				ActContactScanStartArgs cargs;

				// Get count of contact items
				contactReader = new ACTDataReader("ACT_Contact", actDBPath);
				// The total is read once, before scanning. RecordCount and the start event both
				// use this value.
				recordCount = contactReader.GetItemCount();


				// Fire scan start event
				if (ActScanStart != null)
				{
					args = new ActScanStartArgs(this.RecordCount);
					ActScanStart(this, args);
				}

				// Initialize datamart objects

				// Create root attribute
				dataAttr = actDataManager.CreateAttr("ACT! Data", MetaDataAttr.AttrTypes.Category, AttrIndexRelevance.Low);

				// Create attribute collection for direct children of root folder
				rootAttributes = new Hashtable();
				// Every index and folder built below starts from this root attribute, so all of
				// them sit under "ACT! Data".
				rootAttributes.Add("ACT! Data", dataAttr);

				// Create a list if app attributes
				// This is a list of internal attributes that do not count toward
				// the threshold count for a subfolder
				appAttributes = new ArrayList();

				// Create the attribute indes
				rootIndex = actDataManager.CreateIndex(rootAttributes, appAttributes);

				// Create the ACT data folder
				parentFolder = actDataManager.CreateFolder("ACT! Data", MetaDataFolderType.ACT_Directory, rootIndex);

				// This node anchors the date index. Its SubItems table is shared with every copy
				// passed to AssignToDateIndex.
				rootFolder = new DateFolderObject();
				rootFolder.DateAttr = dataAttr;
				rootFolder.DateFolderId = parentFolder.FolderId;
				rootFolder.DateIndexId = rootIndex.AttrIndexId;
				rootFolder.DateValue = dataAttr.AttrName;
				rootFolder.SubItems = new Hashtable();

				// Attach the act folder to the root folder
				actDataManager.AttachFolderToRoot(parentFolder);

			
				// Initialize currentFolders
				currentFolders = new Hashtable(1000);

				
				// Process all the contact records
				recordsProcessed = 0;
				// Reading starts from the first row. Every branch of the loop must call MoveNext
				// before continuing, or the same row repeats.
				contactReader.MoveFirst();
				// The loop is bounded by the count taken before the scan. A null row means the
				// reader ran out early, so the processed count is forced to the total to end the
				// loop.
				while (RecordsProcessed < (int) RecordCount)
				{
					dr = contactReader.CurrentRow;
					if (dr == null)
					{
						recordsProcessed = (int) RecordCount;
						break;
					}


					// Normalize name
					senderName = null;
					if (dr.IsNull("First Name"))
					{
						if (dr.IsNull("Last Name") == false)
						{
							senderName = dr["Last Name"].ToString();
						}
					}
					else
					{
						if (dr.IsNull("Last Name") == false)
						{
							senderName = dr["First Name"].ToString() + " " + dr["Last Name"].ToString();	
						}
						else
						{
							senderName = dr["First Name"].ToString();
						}
					}

					// A contact with no first or last name is skipped, but it is still counted as
					// processed so the loop stays in step with RecordCount.
					if (senderName == null || senderName.Trim().Length == 0)
					{
						// Nothing to process in this item. Move to the next act item.
						contactReader.MoveNext();
						recordsProcessed += 1;
						continue;
					}
				
					// FIRE CONTACT SCAN START EVENT
					if (ActContactScanStart != null)
					{
						cargs = new ActContactScanStartArgs(senderName);
						ActContactScanStart(this, cargs);
					}

					// On DBNull, ToString gives an empty string, so contacts without a company are
					// filed under "Unfiled Contacts".
					companyKey = dr["Company"].ToString();
					if (companyKey == null || companyKey.Length == 0)
						companyKey = "Unfiled Contacts";



					// Get folder based on company
					string category = null;
					ActMetaDataItem parentItem;
					ActMetaDataItem subItem;
					MetaDataAttr categoryAttr;
					Hashtable currentCategoryAttributes;
					string senderCategoryKey;
					string emailAddress;
					MetaDataFolder categoryFolder;
					MetaDataFolder subFolder;

					// Get this company's attributes
					currentCategoryAttributes = (Hashtable) rootAttributes.Clone();	

					// See if the category folder exists
					object obj = currentFolders[companyKey.ToUpper()];

					string firstName;
					string lastName;
					string city;
					string state;
					string zip;
					string phone;
					string sms;
					string fax;
					string emplid;
					string addrext;
					string addr1;
					string country;
					if (obj == null)
					{		
						parentItem = new ActMetaDataItem();

						category = companyKey;

						// Create the attribute
						categoryAttr = actDataManager.CreateAttr(category, MetaDataAttr.AttrTypes.Organization, AttrIndexRelevance.High);

						// Assign the folder
						senderCategoryKey = categoryAttr.AttrName.ToUpper();

						// Get current attribute index ready
						currentCategoryAttributes.Add(categoryAttr.AttrName, categoryAttr);

						// Make sure the folder doesnt exist based on this attribute collection
						obj = currentFolders[senderCategoryKey];
						if (obj == null)
						{
							// Create the index/folder
							index = actDataManager.CreateIndex(currentCategoryAttributes, appAttributes);
							categoryFolder = actDataManager.CreateFolder(categoryAttr.AttrName, MetaDataFolderType.ACT_Company, index);
							actDataManager.AttachSubFolderToFolder(parentFolder, categoryFolder);

							parentItem.Attr = categoryAttr;
							parentItem.Folder = categoryFolder;
							parentItem.SubItems = new Hashtable();
						
							currentFolders.Add(senderCategoryKey, parentItem);
						}
						else
						{
							parentItem = (ActMetaDataItem) obj;
						}
					}
					else
					{
						parentItem = (ActMetaDataItem) obj;
						currentCategoryAttributes.Add(companyKey, parentItem.Attr);
					}
	
					// Get contactId
					id = dr["Unique ID"].ToString();

					itemDate = (DateTime) dr["Edit Timestamp"];
					firstName = dr["First Name"].ToString();
					lastName = dr["Last Name"].ToString();
					emailAddress = dr["E-mail Address"].ToString();
					addr1 = dr["Address 1"].ToString();
					addrext = dr["Address 2"].ToString();
					emplid = dr["Address 3"].ToString();
					city = dr["City"].ToString();
					state = dr["State"].ToString();
					zip = dr["Zip"].ToString();
					country = dr["Country"].ToString();
					phone = dr["Phone"].ToString();
					sms = dr["Mobile Phone"].ToString();
					fax = dr["Fax"].ToString();

					// Get this datemart node's attributes
					currentAttributes = (Hashtable)currentCategoryAttributes.Clone();	
					
					// If the name attribute already exists
					// then get the attribute
					// Create datamart attribute for the contact
					obj = parentItem.SubItems[senderName.ToUpper()];
					if (obj == null)
					{
						subItem = new ActMetaDataItem();
						
						// Normalize the senderName
						senderName = NormalizeName(senderName);

						categoryAttr = actDataManager.CreateAttr(senderName, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.High);
						currentAttributes.Add(categoryAttr.AttrName, categoryAttr);
					
						// Assign the folder
						obj = parentItem.SubItems[categoryAttr.AttrName.ToUpper()];
						if (obj == null)
						{							
							index = actDataManager.CreateIndex(currentAttributes, appAttributes);
							subFolder = actDataManager.CreateFolder(categoryAttr.AttrName, MetaDataFolderType.ACT_Contact, index);
							actDataManager.AttachSubFolderToFolder(parentItem.Folder, subFolder);

							subItem.Attr = categoryAttr;
							subItem.Folder = subFolder;
							parentItem.SubItems.Add(categoryAttr.AttrName.ToUpper(), subItem);
						}
						else
						{
							subItem = (ActMetaDataItem)obj;
						}
						
						// A contact item is created only the first time a contact name is seen
						// under a company. A later record with the same name adds only its notes
						// and activities.
						newItem = actDataManager.CreateItem(emailAddress, senderName, 0, itemDate, "ACT! Contact", id);
						actDataManager.AttachItemToIndex(parentItem.Folder.IndexId, newItem);
					}
					else
					{
						subItem = (ActMetaDataItem)obj;
						currentAttributes.Add(subItem.Attr.AttrName, subItem.Attr);
					}


					// If there is an email address, then add an attribute for it
					if (emailAddress != null && emailAddress.Trim().Length > 0)
					{	
						// The e-mail keyword index is built on a copy of the contact's attributes,
						// so later indexes for this contact do not include the e-mail attribute.
						Hashtable currentKeyAttributes = (Hashtable) currentAttributes.Clone();
						MetaDataAttr emailAttr = actDataManager.CreateAttr(emailAddress, MetaDataAttr.AttrTypes.Keyword, AttrIndexRelevance.Medium);
						currentKeyAttributes.Add(emailAddress.ToUpper(), emailAttr);
						MetaDataAttrIndex emailIndex = actDataManager.CreateIndex(currentKeyAttributes);
					}


					//Create indexes on all activity/history for this contact
					GetActActivityForContact(id, subItem.Folder, subItem.Attr.AttrName, currentAttributes);
					GetActNotesForContact(id, subItem.Folder, subItem.Attr.AttrName, currentAttributes);
				
					contactReader.MoveNext();
					recordsProcessed += 1;
				}

				// FlushAll runs once after every contact has been processed and before the reader
				// is released. An exception skips both and is rethrown.
				actDataManager.FlushAll();
				
				contactReader.Dispose();

				
				return RecordsProcessed;			
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting act data", e);
				throw e;
			}
		}

		/// <summary>
		/// Get act group data
		/// </summary>
		/// <returns></returns>
		private DataSet GetActGroups()
		{
			try
			{
				ACTDataAdapter groupAdapter = new ACTDataAdapter("ACT_Group", actDBPath);
				// Initiate the dataset and tables
				DataSet dsGroup = new DataSet();
				groupAdapter.Fill(dsGroup);
				DataTable groupTable = dsGroup.Tables["ACT_Group"];
				return dsGroup;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting act groups", e);
				throw e;
			}
		}

		/// <summary>
		/// Get Act Notes
		/// </summary>
		/// <returns></returns>
		private bool GetActNotes()
		{
			try
			{
				ACTDataAdapter noteAdapter = new ACTDataAdapter("ACT_NoteHistory", actDBPath);
				// Initiate the dataset and tables
				DataSet dsNote = new DataSet();
				noteAdapter.Fill(dsNote);
				DataTable noteTable = dsNote.Tables["ACT_Notehistory"];
				return true;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting act notes", e);
				throw e;
			}
		}



		/// <summary>
		/// Gets all activities
		/// </summary>
		/// <returns></returns>
		private bool GetActActivity()
		{						
			try
			{
				ACTDataAdapter actAdapter = new ACTDataAdapter("ACT_Activity", actDBPath);
				// Initiate the dataset and tables
				DataSet dsActivity = new DataSet();
				actAdapter.Fill(dsActivity);
				DataTable activityTable = dsActivity.Tables["ACT_Activity"];
						
				foreach(DataRow dr in activityTable.Rows)
				{
					string contact = dr["Scheduled With"].ToString();
					string type = dr["Type"].ToString();
					string regarding = dr["Regarding"].ToString();
					string group = dr["Group"].ToString();
					DateTime actDate = (DateTime) dr["Date/Time"];						
					string details = dr["Details"].ToString();
					string priority = dr["Priority"].ToString();
				}
				return true;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting act activities", e);
				throw e;
			}
		}


		/// <summary>
		/// Gets the count of notes for a contact
		/// </summary>
		/// <param name="contactId"></param>
		/// <returns></returns>
		private int GetActNotesCountForContact(string contactId)
		{		
			try
			{
				// A whitespace-only id is rejected the same way as null.
				if (contactId == null || contactId.Trim().Length == 0)
				{
					throw new ArgumentNullException("Null contactId passed to get notes");
				}

				ACTDataReader acdr = new ACTDataReader("ACT_NoteHistory", "ContactID", contactId, actDBPath);
				int count = acdr.GetItemCount();
				acdr.Dispose();
				return count;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting act notes count for contact", e);
				throw e;
			}
		}

		/// <summary>
		/// Gets the notes for a specific contact
		/// </summary>
		/// <param name="contactId">ACT! item unique id</param>
		/// <param name="contactFolder">The contact folder</param>
		/// <returns></returns>
		private int GetActNotesForContact(string contactId, MetaDataFolder contactFolder, string contactName, Hashtable contactAttrList)
		{
			// Validate inputs
			if (contactId == null || contactId.Trim().Length == 0)
			{
				throw new ArgumentNullException("Null contactId passed to get notes");
			}

			if (contactFolder == null)
			{
				throw new ArgumentNullException("Null parent index passed to get notes for contact");
			}

			try
			{
				// Initialize Variables
				ACTDataReader acdr = new ACTDataReader("ACT_NoteHistory", "ContactID", contactId, actDBPath);
				DateTime itemDate;
				string noteContact;
				string noteTypeId;
				string noteType;
				string noteText;
				string noteGroup;
				string noteAttach;
				MetaDataItem newItem;
				DataRow dr; 
				int index;
				int itemCount;
				MetaDataFolder folder = null;
				ActItemScanStartArgs iargs;
				ActContactItemsScanStartArgs pargs;

				// Get the count of records
				itemCount = acdr.GetItemCount();
		
				// Fire the folder scan start event
				if (ActContactItemsScanStart != null)
				{
					pargs = new ActContactItemsScanStartArgs(contactName, "Notes", itemCount);
					ActContactItemsScanStart(this, pargs);
				}

				// Go through items
				acdr.MoveFirst();
				index = 0;
				while (acdr.CurrentRow != null)
				{
					// Create folder if it doesnt exist
					if (index == 0)
					{				
						MetaDataAttr attr = actDataManager.CreateAttr("ACT! Notes", MetaDataAttr.AttrTypes.Subject, AttrIndexRelevance.Low);
						Hashtable attributes = (Hashtable) contactAttrList.Clone();
						attributes.Add("ACT! Notes", attr);
						MetaDataAttrIndex index1 = actDataManager.CreateIndex(attributes);
						folder = actDataManager.CreateFolder("ACT! Notes", MetaDataFolderType.ACT_Notes, index1);
						actDataManager.AttachSubFolderToFolder(contactFolder, folder);
					}

					// Process current item
					dr = acdr.CurrentRow;

					noteContact = dr["Contact"].ToString();
					noteTypeId = dr["Type"].ToString();
					noteText = dr["Regarding"].ToString();
					noteGroup = dr["Group"].ToString();
					noteAttach = dr["Attachment"].ToString();
					itemDate = (DateTime) dr["Date/Time"];

					// FIRE CONTACT ITEM RECEIVED EVENT
					if (ActItemScanStart != null)
					{
						string fileName = itemDate.ToShortDateString() + " " + noteText;
						// Caps the display name at 50 characters: 47 characters plus "...". For
						// example, a 60-character name becomes 47 + 3.
						if (fileName.Length > 50)
							fileName = fileName.Substring(0, 47) + "...";

						iargs = new ActItemScanStartArgs(fileName);
						ActItemScanStart(this, iargs);
					}

					// Check item type
					string itemUniqueId = dr["Unique ID"].ToString();
					// The "Type" column must hold an integer. Convert.ToInt32 throws on anything
					// else, and the whole note scan for the contact fails.
					noteType = ACTFields.GetTextFromType((ACTFields.NoteHistoryTypes) Convert.ToInt32(noteTypeId));
					if (noteType.Equals("Attachment"))
					{
						// The path of an attachment that still exists is indexed as a "FILE" item
						// with its real size and write time. Otherwise it falls back to a plain
						// note item named after the contact.
						FileInfo noteAttachment = new FileInfo(noteAttach);
						if (noteAttachment.Exists == true)
						{
							newItem = actDataManager.CreateItem(noteAttachment.FullName, noteAttachment.Name, noteAttachment.Length, noteAttachment.LastWriteTime, "FILE", itemUniqueId, contactId);
						}
						else
						{
							noteAttach = contactName;
							newItem = actDataManager.CreateItem(noteAttach, noteText, 0, itemDate, "ACT! Note", itemUniqueId, contactId);
						}
						
					}
					else
					{
						noteAttach = contactName;
						newItem = actDataManager.CreateItem(noteAttach, noteText, 0, itemDate, "ACT! Note", itemUniqueId, contactId);
					}

					// Each item is indexed under its type folder and then, separately, in the date
					// index.
					actDataManager.AttachItemToIndex(folder.IndexId, newItem);
						
					AssignToDateIndex(rootFolder, newItem, new Hashtable(), false);

					index += 1;
					acdr.MoveNext();
				}

				// Close the reader
				acdr.Dispose();

				return itemCount;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting notes for contact", e);
				throw e;
			}
		}

		/// <summary>
		/// Gets the count of activities for a contact
		/// </summary>
		/// <param name="contactId"></param>
		/// <returns></returns>
		private int GetActActivityCountForContact(string contactId)
		{		
			try
			{
				if (contactId == null || contactId.Trim().Length == 0)
				{
					throw new ArgumentNullException("Null contactId passed to get activity");
				}

				ACTDataReader acdr = new ACTDataReader("ACT_Activity", "ContactID", contactId, actDBPath);
				int count = acdr.GetItemCount();
				acdr.Dispose();
				return count;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting activity count from contact", e);
				throw e;
			}
		}

		/// <summary>
		/// Gets the contact activity for a contact.
		/// </summary>
		/// <param name="contactId"></param>
		/// <returns></returns>
		private int GetActActivityForContact(string contactId, MetaDataFolder contactFolder, string contactName, Hashtable contactAttrList)
		{
			// Validate inputs
			if (contactId == null || contactId.Trim().Length == 0)
			{
				throw new ArgumentNullException("Null contactId passed to get activity");
			}
		
			if (contactFolder == null)
			{
				throw new ArgumentNullException("Null parent folder passed to get activity for contact");
			}

			try
			{
				// Initialize variables
				ACTDataReader acdr = new ACTDataReader("ACT_Activity", "ContactID", contactId, actDBPath);
				string contact;
				string type;
				string regarding;
				string group;
				DateTime actDate;
				string details;
				string priority;
				string fileName;
				string itemType;
				string unqid;
				MetaDataItem newItem;
				ActItemScanStartArgs iargs;
				ActContactItemsScanStartArgs pargs;
				DataRow dr;
				int index;
				int itemCount;
				MetaDataFolder folder = null;

				// Get the count of records
				itemCount = acdr.GetItemCount();
				
				// Fire the folder scan start event
				if (ActContactItemsScanStart != null)
				{
					pargs = new ActContactItemsScanStartArgs(contactName, "Activities", itemCount);
					ActContactItemsScanStart(this, pargs);
				}

				// Go through items
				acdr.MoveFirst();
				index = 0;
				while (acdr.CurrentRow != null)
				{
					dr = acdr.CurrentRow;

					// Create folder if it doesnt exist
					if (index == 0)
					{
						MetaDataAttr attr = actDataManager.CreateAttr("ACT! Activities", MetaDataAttr.AttrTypes.Subject, AttrIndexRelevance.Low);
						Hashtable attributes = (Hashtable) contactAttrList.Clone();
						attributes.Add("ACT! Activities", attr);
						MetaDataAttrIndex index1 = actDataManager.CreateIndex(attributes);
						folder = actDataManager.CreateFolder("ACT! Activities", MetaDataFolderType.ACT_Activities, index1);
						actDataManager.AttachSubFolderToFolder(contactFolder, folder);
					}
					
					contact = dr["Scheduled With"].ToString();
					type = dr["Type"].ToString();
					// Activity type codes: "0" is call, "1" meeting, "2" to-do. Any other value is
					// a generic activity.
					if (type.Equals("0"))
					{
						itemType = "ACT! Call";
					}
					else if (type.Equals("1"))
					{
						itemType = "ACT! Meeting";
					}
					else if (type.Equals("2"))
					{
						itemType = "ACT! To-Do";
					}
					else
					{
						itemType = "ACT! Activity";
					}

					regarding = dr["Regarding"].ToString();
					group = dr["Group"].ToString();
					actDate = (DateTime) dr["Date/Time"];						

					// Build the item scan args
					if (ActItemScanStart != null)
					{
						string fileName2 = actDate.ToShortDateString() + " " + regarding;
						if (fileName2.Length > 50)
							fileName2 = fileName2.Substring(0, 47) + "...";

						iargs = new ActItemScanStartArgs(fileName2);
						ActItemScanStart(this, iargs);
					}
					details = dr["Details"].ToString();
					priority = dr["Priority"].ToString();
					fileName = contactName;
					unqid = dr["Unique ID"].ToString();
					newItem = actDataManager.CreateItem(fileName, regarding, 0, actDate, itemType, unqid, contactId);

					actDataManager.AttachItemToIndex(folder.IndexId, newItem);

					AssignToDateIndex(rootFolder, newItem, new Hashtable(), false);

					index += 1;
					acdr.MoveNext();
				}

				// Close the reader
				acdr.Dispose();

				return itemCount;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting activity for contact " + contactId,e);
				throw e;
			}
		}

		/// <summary>
		/// Abort the Datamart scan
		/// </summary>
		/// <param name="threadException"></param>
		private void AbortScan(ThreadAbortException threadException)
		{
			try
			{
				if (ActFinishedScan != null)
				{
					ActFinishedScan(this, new ActFinishedScanArgs(this.RecordCount));
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing abort command " + threadException.Message, e);
				throw (e);
			}
		}

		/// <summary>
		/// Handle a thread error, publish, and notify delegate
		/// </summary>
		/// <param name="errorMessage"></param>
		/// <param name="exception"></param>
		private void HandleThreadError(string errorMessage, Exception exception)
		{
			// Without a message, the exception is published directly, and listeners get a null
			// message.
			if (errorMessage != null)
				ExceptionHandler.HandleMethodException(errorMessage, exception);
			else
				Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(exception);


			// Raise the thread error event
			if (ThreadError != null)
			{
				ThreadErrorArgs errorArgs = new ThreadErrorArgs(errorMessage, exception);
				ThreadError(this, errorArgs);
			}
		}

		/// <summary>
		/// Assigns a column value to a datemart folder index
		/// </summary>
		/// <param name="parentFolder">The folder object that this item goes into</param>
		/// <param name="item">The item that goes into the folder</param>
		/// <param name="attrList">Current attributes (must be cloned) for child items</param>
		/// <param name="createFolder">True to create folder/index if it doesnt exist, false otherwise</param>
		/// <returns>The folder that the item was assigned to</returns>
		private int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, bool createFolder)
		{
			return AssignToDateIndex(parentFolder, item, attrList, item.ItemDate, createFolder);
		}

		/// <summary>
		/// Assigns a column value to a datemart folder index
		/// </summary>
		/// <param name="parentFolder">The folder object that this item goes into</param>
		/// <param name="item">The item that goes into the folder</param>
		/// <param name="attrList">Current attributes (must be cloned) for child items</param>
		/// <param name="itemDate">The date value that will be assigned to the folder</param>
		/// <param name="createFolder">True to create folder/index if it doesnt exist, false otherwise</param>
		/// <returns>The folder that the item was assigned to</returns>
		private int AssignToDateIndex(DateFolderObject parentFolder, MetaDataItem item, Hashtable attrList, object itemDate, bool createFolder)
		{
			try
			{
				// Initialize variables
				DateFolderObject yearFolder;
			
				DateFolderObject monthFolder;
			
				DateFolderObject dayFolder;
			
				string sYear;
				string sMonth;
				string sDay;
				Hashtable yearAttrList;
				MetaDataAttrIndex yearIndex;
				MetaDataFolder yearMetaFolder;
				MetaDataAttrIndex monthIndex;
				MetaDataFolder monthMetaFolder;
				MetaDataAttrIndex dayIndex;
				MetaDataFolder dayMetaFolder;

				// Validate date
				if (itemDate == null)
				{
					// Returns 0 for a missing date and 1 once the item has been attached.
					return 0;
				}

				try
				{
					// Only a boxed DateTime passes. Any other type makes the cast throw, and the
					// item is skipped with 0.
					DateTime value = (DateTime) itemDate;
				}
				catch
				{
					return 0;
				}

				sYear = null;
				sMonth = null;
				sDay = null;

				// Get date info
				if (((DateTime) itemDate).ToShortDateString().StartsWith(DateTime.Parse("1/1/4501").ToShortDateString()))
				{
					sYear = "No Date";
				}
				else
				{
					// For example, an item dated the 7th of March gives the four-digit year,
					// "March" and "07". Month names follow the current culture, so the same data
					// yields differently named folders under other cultures.
					sYear = ((DateTime) itemDate).ToString("yyyy");
					sMonth = ((DateTime) itemDate).ToString("MMMM");
					sDay = ((DateTime) itemDate).ToString("dd");
				}

				// Check if the year folder exists.
				// If not, create it and add an item
				yearAttrList = (Hashtable) attrList.Clone();
				
				// Each level's attribute set holds every attribute of the levels above it: root,
				// then year, then month, then day. The day index therefore carries all four.
				// Hashtable.Add throws if the caller's list already holds the same key.
				yearAttrList.Add(parentFolder.DateValue, parentFolder.DateAttr);

				if (dateList.Contains(sYear) == false)
				{
					// Create the year folder
					yearFolder = new DateFolderObject();
					yearFolder.DateValue = sYear;
					yearFolder.DateAttr = actDataManager.CreateAttr(sYear, MetaDataAttr.AttrTypes.Year, AttrIndexRelevance.Low);
					yearAttrList.Add(sYear, yearFolder.DateAttr);
					yearIndex = actDataManager.CreateIndex(yearAttrList, new ArrayList());
					yearFolder.DateIndexId = yearIndex.AttrIndexId;
					// Notes and activities pass false, so only attributes and indexes are created.
					// DateFolderId stays unset, and no folders are attached under the root for
					// dates.
					if (createFolder)
					{
						yearMetaFolder = actDataManager.CreateFolder(sYear, MetaDataFolderType.ACT_Year, yearFolder.DateIndexId);
						yearFolder.DateFolderId = yearMetaFolder.FolderId;
						actDataManager.AttachSubFolderToFolder(parentFolder.DateFolderId, yearFolder.DateFolderId);
					}
					yearFolder.SubItems = new Hashtable();
					dateList.Add(sYear, yearFolder);
				}
				else
				{
					yearFolder = (DateFolderObject) dateList[sYear];
					yearAttrList.Add(sYear, yearFolder.DateAttr);
				}

				// If this is a no date item, then
				// attach directly to year folder
				if (sYear.Equals("No Date"))
				{
					actDataManager.AttachItemToIndex(yearFolder.DateIndexId, item);
					parentFolder.SubItems[sYear] = yearFolder;
					return 1;
				}

				// Get this year's subitems

				// Check if the month folder exists.
				// If not, create it and add an item
				Hashtable subitems = yearFolder.SubItems;
				if (subitems.Contains(sMonth) == false)
				{
					// Create the month folder
					monthFolder = new DateFolderObject();
					monthFolder.DateValue = sMonth;
					monthFolder.DateAttr = actDataManager.CreateAttr(sMonth, MetaDataAttr.AttrTypes.Week, AttrIndexRelevance.Low);
					yearAttrList.Add(sMonth, monthFolder.DateAttr);
					monthIndex = actDataManager.CreateIndex(yearAttrList, new ArrayList());
					monthFolder.DateIndexId = monthIndex.AttrIndexId;
					if (createFolder)
					{
						monthMetaFolder = actDataManager.CreateFolder(sMonth, MetaDataFolderType.ACT_Month, monthFolder.DateIndexId);
						monthFolder.DateFolderId = monthMetaFolder.FolderId;
						actDataManager.AttachSubFolderToFolder(yearFolder.DateFolderId, monthFolder.DateFolderId);
					}

					monthFolder.SubItems = new Hashtable();
					subitems.Add(sMonth, monthFolder);
				}
				else
				{
					monthFolder = (DateFolderObject) subitems[sMonth];
					yearAttrList.Add(sMonth, monthFolder.DateAttr);
				}

				// Get this month's subitems

				Hashtable msubitems = monthFolder.SubItems;

				// Check if the subfolder or day folder folder exists.
				// If not, create it and add an item
				if (!msubitems.Contains(sDay))
				{
					// Create the subfolder folder
					dayFolder = new DateFolderObject();
					dayFolder.DateValue = sDay;
					dayFolder.DateAttr = actDataManager.CreateAttr(sDay, MetaDataAttr.AttrTypes.Day, AttrIndexRelevance.Low);
					yearAttrList.Add(sDay, dayFolder.DateAttr);
					dayIndex = actDataManager.CreateIndex(yearAttrList, new ArrayList());
					dayFolder.DateIndexId = dayIndex.AttrIndexId;
					if (createFolder)
					{
						dayMetaFolder = actDataManager.CreateFolder(sDay, MetaDataFolderType.ACT_Day, dayFolder.DateIndexId);
						dayFolder.DateFolderId = dayMetaFolder.FolderId;
						actDataManager.AttachSubFolderToFolder(monthFolder.DateFolderId, dayFolder.DateFolderId);
					}
					dayFolder.SubItems = new Hashtable();
					msubitems.Add(sDay, dayFolder);
				}
				else
				{
					dayFolder = (DateFolderObject) msubitems[sDay];
				}

				// Attach to the folder
				actDataManager.AttachItemToIndex(dayFolder.DateIndexId, item);

				// Save subitems
				monthFolder.SubItems[sDay] = dayFolder;
				yearFolder.SubItems[sMonth] = monthFolder;
				parentFolder.SubItems[sYear] = yearFolder;
				return 1;				
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing datarow scan", e);
				throw e;
			}
		}

		/// <summary>
		/// Normalize a person or entity name. If it is a name, standardize
		/// the format, otherwise clean the beginning and ending of the string.
		/// </summary>
		/// <param name="senderName"></param>
		/// <returns></returns>
		private string NormalizeName(string senderName)
		{
			try
			{
				// Initialize variables
				MetaUtilityLibrary.NormalName normName;

				// CHECK FOR NULL SENDER
				if (senderName == null || senderName.Trim().Length < 1)
					return null;

				senderName = senderName.Trim();
			
				// Only one leading and one trailing quote are removed, and they do not have to
				// match.
				if (senderName.StartsWith("\"") || senderName.StartsWith("\'"))
					senderName = senderName.Substring(1);
				if (senderName.EndsWith("\"") || senderName.EndsWith("\'"))
					 senderName = senderName.Substring(0, senderName.Length - 1);

				// REMOVE (E-MAIL) ADDRESS FORMAT
				int atPos = senderName.ToLower().IndexOf("(e-mail)");
				while (atPos >= 0)
				{
					// Removes every "(e-mail)" regardless of case. The 8 is the length of that
					// marker.
					senderName = senderName.Substring(0,atPos) + senderName.Substring(atPos+8);
					atPos = senderName.ToLower().IndexOf("(e-mail)");
				}

				// NORMALIZE THE NAME
				normName = MetaDataServices.MetaUtilityLibrary.NormalizeName(senderName, true);

				// RECREATE THE SENDER NAME
				if (normName.LastName != null && normName.LastName.Trim().Length > 0)
				{
					// Rebuilds the name as "Last, First" when a last name exists, otherwise as the
					// first name alone. If neither is found, the trimmed input is returned.
					senderName = normName.LastName;
					if (normName.FirstName != null && normName.FirstName.Trim().Length > 0)
						senderName += ", " + normName.FirstName;
				}
				else if (normName.FirstName != null && normName.FirstName.Trim().Length > 0)
					senderName = normName.FirstName;


				return senderName;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error normalizing name", e);
				throw (e);
			}

		}

		
		#region EventHandlers

		/// <summary>
		/// Called when the a new item is detected by the scanner
		/// </summary>
		public delegate void ActItemScanStartHandler(object sender, ActItemScanStartArgs e);
		public class ActItemScanStartArgs : EventArgs
		{
			private string itemName;

			public ActItemScanStartArgs(string name)
			{
				try
				{
					itemName = name;
				}
				catch (Exception e)
				{
					throw new ApplicationException("Error creating outlook item scan args", e);
				}
			}
			public string ItemName { get { return itemName; } }
		}


		/// <summary>
		/// Called when the a new contact is detected by the scanner
		/// </summary>
		public delegate void ActContactScanStartHandler(object sender, ActContactScanStartArgs e);
		public class ActContactScanStartArgs : EventArgs
		{
			private string contactName;

			public ActContactScanStartArgs(string name)
			{
				try
				{
					contactName = name;
				}
				catch (Exception e)
				{
					throw new ApplicationException("Error creating outlook item scan args", e);
				}
			}
			public string ContactName { get { return contactName; } }
		}


		/// <summary>
		/// Called when a scan is started
		/// </summary>
		public delegate void ActScanStartHandler(object sender, ActScanStartArgs e);
		public class ActScanStartArgs : EventArgs
		{
			private int totalCount;

			public ActScanStartArgs(int itemCount)
			{
				try
				{
					totalCount = itemCount;
				}
				catch (Exception e)
				{
					throw new ApplicationException("Error creating outlook item scan args", e);
				}
			}
			public int TotalItemCount { get { return totalCount; } }
		}

		/// <summary>
		/// Called when the scanner begins the items of a specific contact
		/// </summary>
		public delegate void ActContactItemsScanStartHandler(object sender, ActContactItemsScanStartArgs e);
		public class ActContactItemsScanStartArgs : EventArgs
		{
			string contactname;
			string itemtype;
			int itemCount;

			public ActContactItemsScanStartArgs(string contactName, string itemType, int contactItemCount)
			{
				try
				{
					contactname = contactName;
					itemCount = contactItemCount;
					itemtype = itemType;
				}
				catch (Exception e)
				{
					throw new ApplicationException("Error creating new folder scan start args", e);
				}
			}

			public string ContactName
			{
				get
				{
					return contactname;
				}
			}

			public string ItemType
			{
				get
				{
					return itemtype;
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

		/// <summary>
		/// Called when a scan is finished
		/// </summary>
		public delegate void ActFinishedScanHandler(object sender, ActFinishedScanArgs e);

		public class ActFinishedScanArgs : EventArgs
		{
			int itemProcessedCount;

			public ActFinishedScanArgs(int itemsProcessed)
			{
				itemProcessedCount= itemsProcessed;
			}

			public int ItemsProcessed
			{
				get
				{
					return itemProcessedCount;
				}
			}
		}

		#endregion

		/// <summary>
		/// Value type. Copies taken out of a Hashtable share the same SubItems table, so nested
		/// lookups still work after copying. Replacing a field on a copy, though, does not change
		/// the stored entry.
		/// </summary>
		struct ActMetaDataItem
		{
			public MetaDataAttr Attr;
			public MetaDataFolder Folder;
			public Hashtable SubItems;
		}

		/// <summary>
		/// Value type. rootFolder is passed to AssignToDateIndex by value, so only changes made
		/// through its SubItems table are seen by later calls. A year node is stored in dateList,
		/// and its month and day nodes are stored in the SubItems table of the level above.
		/// </summary>
		struct DateFolderObject
		{
			public string DateValue;
			public MetaDataAttr DateAttr;
			public string DateIndexId;
			public string DateFolderId;
			public Hashtable SubItems;
		}
	}
}
