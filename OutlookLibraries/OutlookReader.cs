using System;
using System.Data;
using MetaDataExceptionManagement;

namespace OutlookLibraries{
	/// <summary>
	///  A class for iterating through the contents of an outlook folder
	/// </summary>
	public class OutlookReader{
		/// <summary>
		/// The folder is owned by this reader. Close disposes it, so callers must not dispose it
		/// separately.
		/// </summary>
		private OutlookFolder folder = null;

		private DataTable itemTable = null;
		private DataTable attachmentTable = null;
		private DataTable recipientTable = null;

		/// <summary>
		/// This row is built from itemTable but never added to it. Each move replaces it, so
		/// callers must copy any values they want to keep.
		/// </summary>
		private DataRow currentRow = null;

		public DataRow CurrentRow{
			get{ return currentRow;}
		}

		/// <summary>
		/// These rows are built lazily on first read and cached until the next move. Every Move
		/// method resets the cache to null so the next read rebuilds it for the new position.
		/// </summary>
		private DataRow[] attachmentRows = null;
		public DataRow[] CurrentAttachments{
			get{
				// Without an attachment table there is nowhere to build rows, so the property
				// stays null.
				if (attachmentRows == null && attachmentTable != null){
					try{
						// In array mode the items stay open and belong to the reader, so they are
						// used without disposal. In folder mode each item is fetched fresh and
						// disposed straight after use.
						if (itemArray != null){
							OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
							if (currentItem != null && currentItem.HasAttachments())
								attachmentRows = currentItem.GetAttachmentRows(attachmentTable);
						}
						else {
							// Folder mode addresses items by 1-based index, the same convention
							// the Move methods use.
							if (folder != null && folder.GetCount() > 0){
								OutlookItem currentItem = folder.GetItem(currentIndex);
								if (currentItem != null && currentItem.HasAttachments())
									attachmentRows = currentItem.GetAttachmentRows(attachmentTable);
								currentItem.Dispose();
								currentItem = null;
							}
						}
					}
					catch (Exception e){
						// A failure is reported and leaves the cache empty, so the next read tries
						// again.
						ExceptionHandler.HandleMethodException("Error processing outlook attachments", e);
						attachmentRows = null;
					}
				}
				return attachmentRows;
			}
		}

		/// <summary>
		/// Recipient rows follow the same lazy, per-position caching as attachment rows.
		/// </summary>
		private DataRow[] recipientRows = null;
		public DataRow[] CurrentRecipients{
			get{
				// Without a recipient table the property stays null.
				if (recipientRows == null && recipientTable != null){
					try{
						if (itemArray != null){
							OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
							if (currentItem != null)
								recipientRows = currentItem.GetRecipientRows(recipientTable);
						}
						else {
							if (folder != null && folder.GetCount() > 0){
								OutlookItem currentItem = folder.GetItem(currentIndex);
								if (currentItem != null)
									recipientRows = currentItem.GetRecipientRows(recipientTable);
								currentItem.Dispose();
								currentItem = null;
							}
						}
					}
					catch (Exception e){
						ExceptionHandler.HandleMethodException("Error getting recipients from outlook mail item", e);
						recipientRows = null;
					}
				}
				return recipientRows;
			}
		}

		/// <summary>
		/// In folder mode this is 1-based, in step with folder.GetItem. In array mode it is
		/// 0-based. The item-array constructors start it at -1 so that the first MoveNext lands on
		/// element 0.
		/// </summary>
		private int currentIndex = 0;

		/// <summary>
		/// When this is non-null, every navigation method works over these items instead of the
		/// folder.
		/// </summary>
		private OutlookItem[] itemArray = null;

		/// <summary>
		/// Constructor for the reader, gets a column list for the attachment and recipient tables.
		/// </summary>
		/// <param name="outlookConnection">The outlook connection in which the data will be read from</param>
		/// <param name="folderEntryId">The Id of the folder to be read from</param>
		/// <param name="folderStoreId">The store Id of the folder</param>
		public OutlookReader(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId) : this(outlookConnection, folderEntryId, folderStoreId, null){}

		/// <summary>
		/// The constructor for the reader
		/// </summary>
		/// <param name="outlookConnection">The outlook connection in which the data will be read from</param>
		/// <param name="folderEntryId">The Id of the folder to be read from</param>
		/// <param name="folderStoreId">The store Id of the folder</param>
		/// <param name="columns">The list of columns to create a data set around</param>
		public OutlookReader(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, string[] columns){
			// All three arguments are checked before the connection is touched, so an invalid call
			// never opens Outlook.
			if (outlookConnection == null){
				throw new ArgumentNullException("Null outlook connection passed to OutlookReader constructor");
			}

			if (folderEntryId == null || folderEntryId.Length == 0){
				throw new ArgumentNullException("Null folder entry id passed to OutlookReader constructor");
			}

			if (folderStoreId == null || folderStoreId.Length == 0){
				throw new ArgumentNullException("Null folder store id passed to OutlookReader constructor");
			}

			try{
				//open the outlook connection if it is not already opened
				if (!outlookConnection.IsOpen())
					outlookConnection.Open();

				// The connection is open at this point, so the folder lookup can run.
				folder = outlookConnection.GetOutlookFolder(folderEntryId, folderStoreId);

				//get the schema for the folder
				DataSet folderDataSet = new DataSet();

				string attachmentTableName = null;
				string recipientTableName = null;
				// Goes in as the folder name. CreateDataSetForFolder may replace all three names
				// through the ref parameters.
				string itemTableName = folder.FolderName;

				// The attachment and recipient table names stay null when the schema has no such
				// tables, and the checks below depend on that.
				outlookConnection.CreateDataSetForFolder(folderDataSet, folder, columns, ref itemTableName, ref attachmentTableName, ref recipientTableName);

				this.itemTable = folderDataSet.Tables[itemTableName];

				//the reader class will fill the tables with the appropriate extended properties for the items
				if (attachmentTableName != null)
					attachmentTable = folderDataSet.Tables[attachmentTableName];

				if (recipientTableName != null)
					recipientTable = folderDataSet.Tables[recipientTableName];
			}
			catch (Exception e){
				// The error is reported and then rethrown, so a half-built reader is never
				// returned.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error constructing new OutlookReader", e);
				throw e;
			}
		}

		/// <summary>
		/// The constructor for the reader with date restriction.
		/// </summary>
		/// <param name="outlookConnection">The outlook connection in which the data will be read from</param>
		/// <param name="folderEntryId">The Id of the folder to be read from</param>
		/// <param name="folderStoreId">The store Id of the folder</param>
		/// <param name="restrictToDate">The date to resrict the items too of this folder</param>
		public OutlookReader(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, DateTime restrictToDate) : this(outlookConnection, folderEntryId, folderStoreId, null, restrictToDate){}

		/// <summary>
		/// The constructor for the reader with date restriction.
		/// </summary>
		/// <param name="outlookConnection">The outlook connection in which the data will be read from</param>
		/// <param name="folderEntryId">The Id of the folder to be read from</param>
		/// <param name="folderStoreId">The store Id of the folder</param>
		/// <param name="columns">The list of columns to create a data set around</param>
		/// <param name="restrictToDate">The date to restrict the items to</param>
		public OutlookReader(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, string[] columns, DateTime restrictToDate){
			if (outlookConnection == null){
				throw new ArgumentNullException("Null outlook connection passed to OutlookReader constructor");
			}

			if (folderEntryId == null || folderEntryId.Length == 0){
				throw new ArgumentNullException("Null folder entry id passed to OutlookReader constructor");
			}

			if (folderStoreId == null || folderStoreId.Length == 0){
				throw new ArgumentNullException("Null folder store id passed to OutlookReader constructor");
			}

			try{
				//open the outlook connection if it is not already opened
				if (!outlookConnection.IsOpen())
					outlookConnection.Open();

				folder = outlookConnection.GetOutlookFolder(folderEntryId, folderStoreId);

				// The date restriction must be applied before the schema is built and before any
				// counting or navigation, so every later GetCount and GetItem sees only the
				// restricted items.
				folder.RestrictFolderByDate(restrictToDate);

				//get the schema for the folder
				DataSet folderDataSet = new DataSet();

				string attachmentTableName = null;
				string recipientTableName = null;
				string itemTableName = folder.FolderName;

				outlookConnection.CreateDataSetForFolder(folderDataSet, folder, columns, ref itemTableName, ref attachmentTableName, ref recipientTableName);

				this.itemTable = folderDataSet.Tables[itemTableName];

				//the reader class will fill the tables with the appropriate extended properties for the items
				if (attachmentTableName != null)
					attachmentTable = folderDataSet.Tables[attachmentTableName];

				if (recipientTableName != null)
					recipientTable = folderDataSet.Tables[recipientTableName];
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error constructing new OutlookReader", e);
				throw e;
			}
		}

		/// <summary>
		/// The holder constructor - this assumes that the outlook connection is open
		/// </summary>
		/// <param name="outlookFolder">The outlook folder for the results</param>
		/// <param name="itemDataTable">The item DataTable for the results</param>
		/// <param name="attachmentDataTable">The attachment DataTable for the results</param>
		/// <param name="recipientDataTable">The recipient DataTable for the results</param>
		internal OutlookReader(OutlookFolder outlookFolder, DataTable itemDataTable, DataTable attachmentDataTable, DataTable recipientDataTable){
			// The tables are taken as given. A null attachment or recipient table simply disables
			// the matching property.
			if (outlookFolder == null){
				throw new ArgumentNullException("Null outlook folder passed to OutlookReader constructor");
			}

			try{
				folder = outlookFolder;
				itemTable = itemDataTable;
				attachmentTable = attachmentDataTable;
				recipientTable = recipientDataTable;
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error constructing new OutlookReader", e);
				throw e;
			}
		}

		/// <summary>
		/// The constructor that takes an array of already open outlook items
		/// </summary>
		/// <param name="outlookConnection">The outlook connection the outlook items come from</param>
		/// <param name="outlookItems">The array of outlook items to iterate through</param>
		/// <param name="folderEntryId">The entry id of the folder in which the items in the array exist</param>
		/// <param name="folderStoreId">The store id of the folder in which the items in the array exist</param>
		public OutlookReader(OutlookConnection outlookConnection, OutlookItem[] outlookItems, string folderEntryId, string folderStoreId) : this(outlookConnection, outlookItems, folderEntryId, folderStoreId, null){}

		/// <summary>
		/// The constructor that takes an array of already open outlook items
		/// </summary>
		/// <param name="outlookConnection">The outlook connection the outlook items come from</param>
		/// <param name="outlookItems">The array of outlook items to iterate through</param>
		/// <param name="folderEntryId">The entry id of the folder in which the items in the array exist</param>
		/// <param name="folderStoreId">The store id of the folder in which the items in the array exist</param>
		/// <param name="columns">The list of columns to create a data set around</param>
		public OutlookReader(OutlookConnection outlookConnection, OutlookItem[] outlookItems, string folderEntryId, string folderStoreId, string[] columns) : this(outlookConnection, folderEntryId, folderStoreId, columns){
			// The chained constructor has already opened the connection and built the schema from
			// the folder. This body only switches the reader over to the supplied items.
			try{
				if (outlookItems == null){
					throw new ArgumentNullException("outlookItems");
				}
				
				this.itemArray = outlookItems;
				// Minus one means "before the first item", so a MoveNext loop starts at element 0.
				this.currentIndex = -1;
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating outlook readers", e);
				throw e;
			}
		}

		/// <summary>
		/// Moves the position to the first item in the folder
		/// </summary>
		/// <returns>True if the move occurs, false if the folder is empty</returns>
		public bool MoveFirst(){
			try{
				// Folder mode starts at 1 because the folder is indexed from 1. Array mode
				// overrides this with 0.
				currentIndex = 1;

				if (itemArray != null){
					currentIndex = 0;
					// A null element ends the move with no current row.
					OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
					attachmentRows = null;
					recipientRows = null;

					if (currentItem == null){
						currentRow = null;
						return false;
					}
					PopulateDataRows(currentItem);
					return true;
				}
				else{
					// With an empty folder there is nothing at index 1. All cached state is
					// cleared, and the method returns false.
					if (folder.GetCount() > 0){
						OutlookItem currentItem = folder.GetItem(currentIndex);
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						currentItem.Dispose();
						currentItem = null;
						return true;
					}
					else{
						currentRow = null;
						attachmentRows = null;
						recipientRows = null;
						return false;
					}
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to the first element", e);
				throw e;
			}
		}

		/// <summary>
		/// Moves to the next item in the folder
		/// </summary>
		/// <returns>True if the move occurs, false otherwise (i.e. if at the end of the folder)</returns>
		public bool MoveNext(){
			try{
				// The index is advanced before the bounds check, so a failed move still leaves it
				// past the end.
				currentIndex++;
				if (itemArray != null){
					if (currentIndex < itemArray.GetLength(0)){
						OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);

						return true;
					}
					else
						return false;
				}
				else{
					// Uses less-than-or-equal because folder indices run from 1 to GetCount
					// inclusive. For example, with 3 items the valid indices are 1, 2 and 3.
					if (currentIndex <= folder.GetCount()){
						OutlookItem currentItem = folder.GetItem(currentIndex);
						attachmentRows = null;
						recipientRows = null;

						// In folder mode a null item still returns true with no current row, so a
						// loop skips the gap and keeps going.
						if (currentItem == null){
							currentRow = null;
							return true;
						}
						PopulateDataRows(currentItem);
						currentItem.Dispose();
						currentItem = null;
						return true;
					}
					else{
						currentRow = null;
						attachmentRows = null;
						recipientRows = null;
						return false;
					}
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to the next element", e);
				throw e;
			}
		}

		/// <summary>
		/// Moves to the previous item in the folder (if possible).
		/// </summary>
		/// <returns>True if the move occurs, false otherwise (i.e. if at the beginning of the folder)</returns>
		public bool MovePrevious(){
			try{
				// The index is decremented before the bounds check.
				currentIndex--;

				if (itemArray != null){
					if (currentIndex >= 0){
						OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						return true;
					}
					else
						return false;
				}
				else{
					if (currentIndex > 0){
						OutlookItem currentItem = folder.GetItem(currentIndex);
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						currentItem.Dispose();
						currentItem = null;
						return true;
					}
					else{
						currentRow = null;
						attachmentRows = null;
						recipientRows = null;
						return false;
					}
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to the previous element", e);
				throw e;
			}
		}

		/// <summary>
		/// Move the position to the last element in the folder.
		/// </summary>
		/// <returns>True if the move occurs, false otherwise (i.e. if the folder is empty)</returns>
		public bool MoveLast(){
			try{
				// In folder mode the last item sits at index GetCount, because indexing is
				// 1-based. Array mode replaces this with Length - 1.
				currentIndex = folder.GetCount();
				if (itemArray != null){
					currentIndex = itemArray.GetLength(0) - 1;
					OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
					attachmentRows = null;
					recipientRows = null;

					if (currentItem == null){
						currentRow = null;
						return false;
					}
					PopulateDataRows(currentItem);
					return true;
				}
				else{
					if (currentIndex > 0){
						OutlookItem currentItem = folder.GetItem(currentIndex);
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						currentItem.Dispose();
						currentItem = null;
						return true;
					}
					else{
						currentRow = null;
						attachmentRows = null;
						recipientRows = null;
						return false;
					}
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to the previous element", e);
				throw e;
			}
		}

		/// <summary>
		/// Move the position to the item at the specified index.
		/// </summary>
		/// <param name="index">The index of the item</param>
		/// <returns>True if the move occurs, false otherwise (i.e. if the index is out of range)</returns>
		public bool MoveTo(int index){
			try{

				if (itemArray != null){
					if (index < itemArray.GetLength(0) && index >= 0){
						currentIndex = index;
						OutlookItem currentItem = (OutlookItem) itemArray[currentIndex];
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						return true;
					}
					else
						return false;
				}
				else{
					// The folder accepts 1 through GetCount. The index is stored only once the
					// item has been fetched.
					if (index <= folder.GetCount() && index > 0){
						OutlookItem currentItem = folder.GetItem(index);
						currentIndex = index;
						attachmentRows = null;
						recipientRows = null;

						if (currentItem == null){
							currentRow = null;
							return false;
						}
						PopulateDataRows(currentItem);
						currentItem.Dispose();
						currentItem = null;
						return true;
					}
					else{
						currentRow = null;
						attachmentRows = null;
						recipientRows = null;
						return false;
					}
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to the previous element", e);
				throw e;
			}
		}

		/// <summary>
		/// Gets the number of items in the folder.
		/// </summary>
		/// <returns>The number of items in the folder</returns>
		public int GetItemCount(){
			// Array mode reports the array length. Folder mode reports the count, which is
			// restricted if a date was given.
			try{
				if (itemArray != null){
					return itemArray.GetLength(0);
				}
				else{
					return folder.GetCount();
				}
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting item count", e);
				throw e;
			}
		}

		/// <summary>
		/// Sets which properties of an item should be included in the schema
		/// </summary>
		/// <param name="columns">Which properties to include in the folder item's schema</param>
		public void SetItemColumnList(string[] columns){
		}

		/// <summary>
		/// Sets which properties of an attachment for the items should be included in the schema
		/// </summary>
		/// <param name="columns">Which properties of an attachment for the items should be included in the schema</param>
		public void SetAttachmentColumnList(string[] columns){
		}

		/// <summary>
		/// Sets which properties of an Recipient for the items should be included in the schema
		/// </summary>
		/// <param name="columns">Which properties of an Recipient for the items should be included in the schema</param>
		public void SetRecipientColumnList(string[] columns){
		}
		/// <summary>
		/// Frees up memory and prepares the outlook reader for garbage collection
		/// </summary>
		public void Close(){
			// The reader disposes every item in the array, so callers must not use them after
			// Close. Any failure during cleanup is ignored.
			try{
				if (itemArray != null){
					for (int i = 0; i < itemArray.GetLength(0); i++){
						itemArray[i].Dispose();
						itemArray[i] = null;
					}
					itemArray = null;
				}
				//Dispose the outlook folder
				if (folder != null){
					folder.Dispose();
					folder = null;
				}
			}
			catch{}
		}

		private void PopulateDataRows(OutlookItem currentItem){
			try{
				// NewRow creates a row with itemTable's schema but does not add it to the table.
				currentRow = itemTable.NewRow();
				currentItem.FillDataRow(currentRow);
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error populating data rows", e);
				throw e;
			}
		}
	}
}
