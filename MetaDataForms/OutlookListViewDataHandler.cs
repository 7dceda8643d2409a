/*
 * Fills a Windows Forms list view with Outlook metadata items, and opens or collects Outlook items
 * through one static OutlookConnection that every instance and static method shares. Refresh
 * clears the view. AddItemList then loads the node's items from the metadata database, picks a
 * column layout from the node type, and passes each item by type to an Add...Item method. Each
 * such method builds its row cell by cell in column-header order. The static methods create and
 * open the shared connection when needed, but only OpenMetaDataListViewItem closes and discards
 * it. GetDragDropItems turns Outlook's current selection into MetaDataItem records.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Data;
using MetaDataServices;
using OutlookLibraries;
using OutlookScannerLibraries;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for OutlookListViewDataHandler.
	/// </summary>
	public class OutlookListViewDataHandler : ListViewHandler
	{
		/// <summary>
		/// Holds the header labels gathered while listing sub nodes. Refresh clears it, and
		/// AddItemList clears it again before loading.
		/// </summary>
		ArrayList listBoxArray;
		/// <summary>
		/// Static, so constructing any handler replaces the table for every instance.
		/// </summary>
		protected static Hashtable typeTable;
		/// <summary>
		/// One connection shared by all instances and static methods. Each constructor replaces it.
		/// The static helpers recreate it when it is null and open it when it is closed.
		/// OpenMetaDataListViewItem closes it and sets it to null after use.
		/// </summary>
		static OutlookConnection outlookConn;

		#region Constructors, Destructor and Initialization

		/// <summary>
		/// The chained four-argument constructor runs first, so the image lists and the shared
		/// connection are set up before the tooltip is stored.
		/// </summary>
		public OutlookListViewDataHandler(ListView listView, System.Windows.Forms.ToolTip toolTip,
			MetaDataServices.MetaDatabase database, MetaDataServices.MetaDataRuleServer ruleserver, 
			FileImageHandler imageHandler) : this(listView, database, ruleserver, imageHandler)
		{
			try
			{
				listViewToolTip = toolTip;
			}
			catch (Exception e)
			{
				// Reports the error through the shared handler and then rethrows the same
				// exception object; every method here follows this pattern.
				ExceptionHandler.HandleMethodException("Error processing OutlookListViewDataHandler constructor", e);
				throw e;
			}
		}

			/// <summary>
			/// Initializes handler state after the base constructor has run. The list view's small
			/// and large image lists are taken from the image handler stored in b, so the
			/// ImageIndex values that b.GetImageIndex returns later point into these lists.
			/// </summary>
			public OutlookListViewDataHandler(ListView listView, 
			MetaDataServices.MetaDatabase database, MetaDataServices.MetaDataRuleServer ruleserver, 
			FileImageHandler imageHandler) : base(listView, database, ruleserver, imageHandler)
		{
			try
			{
				db = database;
				columnSort = new ArrayList();

				listBoxArray = new ArrayList();
				b = imageHandler;

				//Instantiate the type table
				typeTable = new Hashtable();

				// Because the field is static, a new connection created here replaces the one any
				// other instance was using. It is not opened until a method first needs it.
				outlookConn = new OutlookConnection();

				listView.SmallImageList = b.SmallIconImageList;
				listView.LargeImageList = b.LargeIconImageList;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing OutlookListViewDataHandler constructor", e);
				throw e;
			}
		}
		#endregion

		#region Public Members
		/// <summary>
		/// Lets the base class refresh first, then rebuilds all rows between BeginUpdate and
		/// EndUpdate so the control does not redraw for each added item. includeSubItems makes
		/// AddItemList use GetAllIndexItems with the default column layout instead of GetIndexItems
		/// with a layout chosen by node type.
		/// </summary>
		public override void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
		{
			try
			{
				base.Refresh(nodeSelected, includeSubItems);

				Cursor.Current = Cursors.WaitCursor;
				lView.BeginUpdate();
				listBoxArray.Clear(); 

				AddItemList(nodeSelected, includeSubItems);
				lView.EndUpdate();
				Cursor.Current = Cursors.Default;
			}

			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error refreshing outlook list view data handler", e);
				throw e;
			}
		}

		/// <summary>
		/// Shows the Outlook object that a stored list item refers to, using FirstApplicationID as
		/// the entry id and SecondApplicationID as the store id. It returns whatever
		/// DisplayOutlookObject reports. Afterwards the shared connection is closed and set to
		/// null, so the next caller builds a fresh one.
		/// </summary>
		public static bool OpenMetaDataListViewItem(MetaDataListViewItem listViewItem)
		{
			try
			{
				if(outlookConn == null)
				{
					outlookConn = new OutlookConnection();
				}
				if(!outlookConn.IsOpen())
				{
					outlookConn.Open();
				}
				
				string entryId = listViewItem.FirstApplicationID;
				string storeId = listViewItem.SecondApplicationID;

				bool success = outlookConn.DisplayOutlookObject(entryId, storeId, listViewItem.ItemType);

				outlookConn.Close();
				outlookConn = null;
				return success;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error opening meta data list view item", e);
				throw e;
			}
		}

		/// <summary>
		/// Asks Outlook for the ids of the folder currently shown, looks up that folder's info and
		/// returns its name. The shared connection is left open for later calls.
		/// </summary>
		public static string GetCurrentFolderName()
		{
			try
			{
				if(outlookConn == null)
				{
					outlookConn = new OutlookConnection();
				}
				if(!outlookConn.IsOpen())
				{
					outlookConn.Open();
				}

				string entryId = "";
				string storeId = "";
				outlookConn.GetCurrentFolderIds(ref entryId, ref storeId);

				OutlookFolderInfo folderInfo = outlookConn.GetOutlookFolderInfo(entryId, storeId);
				return folderInfo.FolderName;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting current folder name", e);
				throw e;
			}
		}

		/// <summary>
		/// Converts the items currently selected in Outlook into MetaDataItem records, each with a
		/// new GUID as its id. The item type of the current folder decides two things: which
		/// columns the reader fetches, and how each row's values map onto description, name, size,
		/// date and type. Selected items are read with the current folder's entry and store ids.
		/// </summary>
		public static MetaDataServices.MetaDataItem[] GetDragDropItems()
		{
			try
			{
				if(outlookConn == null)
				{
					outlookConn = new OutlookConnection();
				}
				if(!outlookConn.IsOpen())
				{
					outlookConn.Open();
				}

				OutlookItem[] outlookItems = outlookConn.GetSelectedObjects();
				
				string entryId = null;
				string storeId = null;
				outlookConn.GetCurrentFolderIds(ref entryId, ref storeId);
				string itemType = outlookConn.GetDefaultFolderItemType(entryId, storeId);

				string[] columns = null;
				// The reader is asked for these columns. The row-reading switch below branches on
				// the same folder type to read the values back, so the two switches have to stay
				// in step.
				switch(itemType)
				{
					case OutlookConstants.MAIL_ITEM:
						columns = new String[]{"Subject", "SenderName", "Size", "ReceivedTime", "EntryID", "Attachments"};
						break;
					case OutlookConstants.CONTACT_ITEM:
						columns = new String[]{"Email1Address", "FullName", "EntryID"};
						break;
					case OutlookConstants.TASK_ITEM:
						columns = new String[]{"Subject", "DueDate", "EntryID"};
						break;
					case OutlookConstants.NOTE_ITEM:
						columns = new String[]{"Body", "EntryID"};
						break;
					case OutlookConstants.APPOINTMENT_ITEM:
						columns = new String[]{"Body", "Subject", "Start", "Size", "EntryID"};
						break;
					case OutlookConstants.JOURNAL_ITEM:
						columns = new String[]{"Type", "Subject", "Start", "EntryID"};
						break;
				}

				OutlookReader reader = new OutlookReader(outlookConn, outlookItems, entryId, storeId, columns);
				ArrayList itemList = new ArrayList();

				// Each row yields one MetaDataItem. For mail, every named attachment is added to
				// the list before the message itself, so in the returned array a message follows
				// its attachments.
				while(reader.MoveNext())
				{
					DataRow row = reader.CurrentRow;

					MetaDataItem item = null;
					string itemDescription = null;
					string itemName = null;
					int itemSize = 0;
					// Types that read no date column (contacts and notes) keep this fixed initial
					// date. Contacts, tasks, notes and journal entries keep the size of 0, because
					// only mail and appointments read a size.
					DateTime itemDate = new DateTime(4501, 1, 1);
					string itemType2 = null;
					string appId1 = null;
					string appId2 = null;
					switch(itemType)
					{
						// For mail, the sender becomes the item name and the subject becomes the
						// description, so the generic Name column shows the sender.
						case OutlookConstants.MAIL_ITEM:
							itemDescription = (string)row["Subject"];
							itemName = (string)row["SenderName"];
							itemSize = (int)row["Size"];
							itemDate = (DateTime)row["ReceivedTime"];

							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_MAIL_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);

							// A null attachment array produces no attachment records; the message
							// itself is still added after the switch.
							DataRow[] rows = reader.CurrentAttachments;
							if(rows != null)
							{
								foreach(DataRow aRow in rows)
								{
									//Get the attachment name
									string aName = null;
									// The display name is preferred. A missing or blank display
									// name falls back to the file name, and an attachment with
									// neither is skipped. For example, a blank display name with
									// the file name "a.txt" gives the name "a.txt".
									if(!aRow.IsNull(OutlookConstants.DISPLAY_NAME))
									{
										aName = (string)aRow[OutlookConstants.DISPLAY_NAME];
									}
									if(aName == null || aName.Trim().Length == 0)
									{
										if(!aRow.IsNull(OutlookConstants.FILE_NAME))
										{
											aName = (string)aRow[OutlookConstants.FILE_NAME];
										}
									}
									if(aName == null || aName.Trim().Length == 0)
									{
										continue;
									}
								
									//Get the description
									string aItemDescription = item.ItemDescription;
									// The description is the ATTACHMENT label, a colon and a
									// space, followed by the parent's subject. When the subject is
									// null, the description is the label alone.
									if(aItemDescription != null)
									{
										aItemDescription = OutlookConstants.ATTACHMENT 
											+ ": " + item.ItemDescription;
									}
									else
									{
										aItemDescription = OutlookConstants.ATTACHMENT;
									}

									// The attachment copies the parent's size, date and both
									// application ids, so it points at the same Outlook message.
									// It gets its own GUID and the attachment item type.
									MetaDataItem attachment = new MetaDataItem(System.Guid.NewGuid().ToString(),
										aItemDescription, aName, item.ItemNumeric, 
										item.ItemDate, OutlookConstants.PUBLIC_OUTLOOK_ATTACHMENT_ITEM, 
										item.ItemFirstApplicationId, item.ItemSecondApplicationId);

									itemList.Add(attachment);
								}
							}
							break;
						// Contacts store the first email address as the description and the full
						// name as the name.
						case OutlookConstants.CONTACT_ITEM:
							itemDescription = (string)row["Email1Address"];
							itemName = (string)row["FullName"];
							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_CONTACT_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);
							break;
						// Tasks put the subject in the name and the due date in the date, and
						// leave the description null.
						case OutlookConstants.TASK_ITEM:
							itemName = (string)row["Subject"];
							itemDate = (DateTime)row["DueDate"];
							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_TASK_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);
							break;
						// Notes put the whole body into the name, which is what the single Note
						// column later shows.
						case OutlookConstants.NOTE_ITEM:
							itemName = (string)row["Body"];
							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_NOTE_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);
							break;
						case OutlookConstants.APPOINTMENT_ITEM:
							itemDescription = (string)row["Body"];
							itemName = (string)row["Subject"];
							itemDate = (DateTime)row["Start"];
							itemSize = (int)row["Size"];
							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_APPOINTMENT_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);
							break;
						// Journal entries store the entry type as the description and the subject
						// as the name, dated by their start.
						case OutlookConstants.JOURNAL_ITEM:
							itemDescription = (string)row["Type"];
							itemName = (string)row["Subject"];
							itemDate = (DateTime)row["Start"];
							itemType2 = OutlookConstants.PUBLIC_OUTLOOK_JOURNAL_ITEM;
							appId1 = (string)row["EntryID"];
							appId2 = (string)row["StoreID"];
							item = new MetaDataItem(System.Guid.NewGuid().ToString(),
								itemDescription, itemName, 
								itemSize, itemDate, itemType2, appId1, appId2);
							break;
					}
					itemList.Add(item);
				}
				// Copies the ArrayList into a typed array; when the reader yields no rows, the
				// result is an empty array.
				MetaDataItem[] items = new MetaDataItem[itemList.Count];
				itemList.CopyTo(items, 0);
				return items;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error opening meta data list view item", e);
				throw e;
			}
		}

		#endregion

		#region Overidden and other protected methods
		/// <summary>
		/// Opens a row in Outlook by its stored entry and store ids. The item type is inferred from
		/// the row's icon index through GetTypeFromImageIndex, and the shared connection stays open
		/// afterwards.
		/// </summary>
		protected override void OpenListViewItem(ListViewItem lvItem)
		{
			try
			{
				OutlookListViewItem item = (OutlookListViewItem)lvItem;
				if(outlookConn == null)
				{
					outlookConn = new OutlookConnection();
				}
				if(!outlookConn.IsOpen())
				{
					outlookConn.Open();
				}

				outlookConn.DisplayOutlookObject(item.EntryID, item.StoreID, GetTypeFromImageIndex(item));
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error opening list view item", e);
				throw e;
			}
		}

		/// <summary>
		/// Records the node in currentNode and loads its items from the database. It then removes
		/// every existing row, sets up the column layout and hands each item to the Add method that
		/// matches its ItemType. Items of any other type add no row.
		/// </summary>
		private void AddItemList(ExplorerNode node, bool includeAllItems)
		{
			try
			{
				currentNode = node;

				//Get the associated list of items from the database
				ArrayList itemList = new ArrayList();
				
				if(includeAllItems)
				{
					itemList = db.GetAllIndexItems(node.indexId);
				}
				else
				{
					itemList = db.GetIndexItems(node.indexId);
				}

				//Clear any items in the list box
				listBoxArray.Clear();

				//Clear any existing items
				foreach(ListViewItem item in new ArrayList(lView.Items))
				{
					item.Remove();
				}

				// Only a node's own items get a layout chosen by node type. When all items are
				// included, the default columns are used instead.
				if(!includeAllItems)
				{
					//Add the default columns for the explorer view
					base.AddDefaultColumns();

					//Depending on the node type, 
					//Add the additional columns
					//to the View.
					switch(node.nodeType)
					{
						case MetaDataServices.MetaDataFolderType.JOURNAL:
							AddJournalItemColumns();
							break;
						case MetaDataServices.MetaDataFolderType.CONTACT_MAIL:
							AddContactMailItemColumns();
							break;
						case MetaDataServices.MetaDataFolderType.TASK:
							AddTaskItemColumns();
							break;
						// Appointment folders use the default column layout.
						case MetaDataServices.MetaDataFolderType.APPOINTMENT:
							AddDefaultColumns();
							break;
						case MetaDataServices.MetaDataFolderType.CONTACT:
							AddContactItemColumns();
							break;
						case MetaDataServices.MetaDataFolderType.NOTE:
							AddNoteItemColumns();
							break;
						default:
							AddDefaultColumns();
							break;
					}
				}
				else
				{
					AddDefaultColumns();
				}

				// Each Add method builds its row from the column headers created above, so the
				// layout must be in place before this loop runs.
				for(int i=0;i<itemList.Count;i++)
				{

					//Retrieve the metadata item from the list
					MetaDataItem item = (MetaDataItem)itemList[i];

					switch (item.ItemType)
					{
						case OutlookConstants.PUBLIC_OUTLOOK_APPOINTMENT_ITEM:
							AddAppointmentItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_CONTACT_ITEM:
							AddContactItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_JOURNAL_ITEM:
							AddJournalItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_MAIL_ITEM:
							AddMailItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_ATTACHMENT_ITEM:
							AddAttachmentItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_NOTE_ITEM:
							AddNoteItem(item);
							break;
						case OutlookConstants.PUBLIC_OUTLOOK_TASK_ITEM:
							AddTaskItem(item);
							break;
					}
				}
			}
			catch(System.IO.IOException e)
			{
				//Throw exception
				//Case: Can't load legacy database - device not ready
				if(!e.Message.StartsWith("The device is not ready."))
				{
					// Only reached for IO errors whose message does not start with the
					// device-not-ready text. Errors that do start with it are swallowed, leaving
					// the view with whatever rows and columns were set up before the failure.
					ExceptionHandler.HandleMethodException("Error adding time list to list view", e);
					throw e;
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding time list to list view", e);
				throw e;
			}
		}

		/// <summary>
		/// Lists the child nodes of node as plain rows of five cells: the child's name, a blank,
		/// the folder type name of node itself, a blank, and the child's path (or a blank when the
		/// child has a meta icon). Before adding rows it turns sorting off and notifies listeners
		/// with a POPULATESUBNODES update. It records in listBoxArray which header labels apply.
		/// </summary>
		private void AddSubNodes(ExplorerNode node)
		{
			try
			{
				//Sorting
				lView.ListViewItemSorter = null;

				//Update  the table indicating if the tree node is populated
				UpdateCallerArgs args = new UpdateCallerArgs("POPULATESUBNODES", node);
				OnUpdateCaller(args);

				bool containsJournalItem = false;
				bool containsMetaItem = false;

				if(node.FirstNode != null)
				{
					for(ExplorerNode n = (ExplorerNode)node.FirstNode; n != null; n = (ExplorerNode)n.NextNode)
					{
						ListViewItem item = new ListViewItem(n.Text);
						item.SubItems.Add("");

						// Both branches add the same type name; the icon check only decides which
						// header label gets recorded.
						if(b.HasMetaIcon(n))
						{
							item.SubItems.Add(Enum.GetName(typeof(MetaDataFolderType), node.nodeType));
							containsMetaItem = true;
						}
						else
						{
							item.SubItems.Add(Enum.GetName(typeof(MetaDataFolderType), node.nodeType));
							containsJournalItem = true;
						}
						item.SubItems.Add("");
						if(!b.HasMetaIcon(n))
						{
							item.SubItems.Add(n.GetPath());
						}
						else
						{
							item.SubItems.Add("");
						}
						item.ImageIndex = n.ImageIndex;
						lView.Items.Add(item);
					}
				}

				//Add the header text depending on what is contained in the list view
				if(containsJournalItem)
				{
					// Labels are appended in a fixed order, File Folder before Virtual Folder, and
					// each at most once per call.
					listBoxArray.Add("File Folder");
				}
				if(containsMetaItem)
				{
					listBoxArray.Add("Virtual Folder");
				}
			}
			catch(System.IO.IOException e)
			{
				//Throw exception
				//Case: Can't load legacy database - device not ready
				if(!e.Message.StartsWith("The device is not ready."))
				{
					ExceptionHandler.HandleMethodException("Error adding sub node list to list view", e);
					throw e;
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding sub node list to list view", e);
				throw e;
			}
		}
		#endregion

		#region Column methods
		/// <summary>
		/// Builds the generic four-column layout after the base method runs: Name, Description,
		/// Date and Size at indexes 0 to 3. For each index, columnTypes records the value type and
		/// columnMapping records the metadata field the column shows.
		/// </summary>
		protected override void AddDefaultColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();

				lView.Columns.Add("Name", 150, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_NAME);

				lView.Columns.Add("Description", 300, HorizontalAlignment.Left);
				columnTypes.Add(1, "STRING");
				columnMapping.Add(1, OutlookConstants.ITEM_DESCRIPTION);
				
				lView.Columns.Add("Date", 125, HorizontalAlignment.Right);
				columnTypes.Add(2, "DATETIME");
				columnMapping.Add(2, OutlookConstants.ITEM_DATE);

				lView.Columns.Add("Size", 60, HorizontalAlignment.Left);
				columnTypes.Add(3, "NUMERIC");
				columnMapping.Add(3, OutlookConstants.ITEM_NUMERIC);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", e);
				throw e;
			}
		}
		#endregion

		#region image and other private methods

		/// <summary>
		/// Maps a row's icon index back to an Outlook item type. Five different indexes map to the
		/// mail type. A null item or any index not listed gives null, which callers pass on
		/// unchanged.
		/// </summary>
		private static string GetTypeFromImageIndex(ListViewItem item)
		{
			try
			{
				if(item == null)
				{
					return null;
				}
				switch(item.ImageIndex)
				{
					case 11:
						return OutlookConstants.PUBLIC_OUTLOOK_APPOINTMENT_ITEM;
					case 12:
						return OutlookConstants.PUBLIC_OUTLOOK_CONTACT_ITEM;
					case 15:
						return OutlookConstants.PUBLIC_OUTLOOK_JOURNAL_ITEM;
					case 14:
					case 16:
					case 18:
					case 19:
					case 22:
						return OutlookConstants.PUBLIC_OUTLOOK_MAIL_ITEM;
					case 17:
						return OutlookConstants.PUBLIC_OUTLOOK_NOTE_ITEM;
					case 20:
						return OutlookConstants.PUBLIC_OUTLOOK_TASK_ITEM;
					default:
						return null;
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting type from image index", e);
				throw e;
			}
		}
		#endregion

		#region Appointment methods
		/// <summary>
		/// Builds one row by walking the column headers in order. The first recognised header
		/// creates the OutlookListViewItem, which carries the item id, entry id and store id. Each
		/// later recognised header appends a sub item, so cell order follows column order, and a
		/// header with other text adds no cell. The row's icon comes from the image handler, looked
		/// up by item type and name.
		/// </summary>
		private void AddAppointmentItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Date":
							// The cell joins the current culture's short date and short time with
							// a single space.
							string dateString = outItem.ItemDate.ToShortDateString() + " " + outItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(dateString, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(dateString);
							}
							break;
						case "Size":
							// Converts the byte count to kilobytes; for example, 2048 gives 2 KB.
							// When the size is positive but the quotient is exactly zero, the
							// value is raised to 1 so the cell shows 1 KB, while a size of 0 shows
							// 0 KB. The value is rounded to whole kilobytes.
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							// This case only appends to lvItem, so it relies on an earlier
							// recognised header having already created the row.
							lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding appointment item to list view", e);
				throw e;
			}
		}
		#endregion

		#region Contact methods
		/// <summary>
		/// Two-column contact layout: Contact Name at index 0 shows the item name, and Email
		/// Address at index 1 shows the description.
		/// </summary>
		private void AddContactItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();

				lView.Columns.Add("Contact Name", 200, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_NAME);
				
				lView.Columns.Add("Email Address", 450, HorizontalAlignment.Left);
				columnTypes.Add(1, "STRING");
				columnMapping.Add(1, OutlookConstants.ITEM_DESCRIPTION);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding contact item columns to listview", e);
				throw e;
			}
		}

		/// <summary>
		/// Uses the same header-driven row build as the other Add methods. It accepts the generic,
		/// mail and contact header names, so a contact fits whichever layout is active. In the Size
		/// column it writes two cells: a blank one, then the size.
		/// </summary>
		private void AddContactItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Subject":
						case "Contact Name":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
						case "Email Address":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Size":
							lvItem.SubItems.Add("");
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding contact item to list view", e);
				throw e;
			}
		}
		#endregion

		#region Journal methods

		/// <summary>
		/// Journal layout: Type at index 0 shows the item name, Subject at index 1 shows the
		/// description, and Start at index 2 shows the date.
		/// </summary>
		private void AddJournalItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();

				lView.Columns.Add("Type", 150, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_NAME);
				
				lView.Columns.Add("Subject", 120, HorizontalAlignment.Left);
				columnTypes.Add(1, "STRING");
				columnMapping.Add(1, OutlookConstants.ITEM_DESCRIPTION);
				
				lView.Columns.Add("Start", 60, HorizontalAlignment.Right);
				columnTypes.Add(2, "DATETIME");
				columnMapping.Add(2, OutlookConstants.ITEM_DATE);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding journal item columns to listview", e);
				throw e;
			}
		}

		/// <summary>
		/// Accepts both the generic and the journal header names. Type and Name take the item name,
		/// Subject and Description take the description, and Start and Date take the formatted
		/// date.
		/// </summary>
		private void AddJournalItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add journal items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Type":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
						case "Subject":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Date":
						case "Start":
							string dateString = outItem.ItemDate.ToShortDateString() + " " + outItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(dateString, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(dateString);
							}
							break;
						case "Size":
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding journal item to list view", e);
				throw e;
			}
		}
		#endregion

		#region Mail methods
		/// <summary>
		/// Mail layout of four columns: From, Subject, Received and Size at indexes 0 to 3, mapped
		/// to the name, description, date and numeric fields.
		/// </summary>
		private void AddMailItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();

				lView.Columns.Add("From", 150, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_NAME);
				
				lView.Columns.Add("Subject", 250, HorizontalAlignment.Left);
				columnTypes.Add(1, "STRING");
				columnMapping.Add(1, OutlookConstants.ITEM_DESCRIPTION);
				
				lView.Columns.Add("Received", 100, HorizontalAlignment.Right);
				columnTypes.Add(2, "DATETIME");
				columnMapping.Add(2, OutlookConstants.ITEM_DATE);

				lView.Columns.Add("Size", 60, HorizontalAlignment.Left);
				columnTypes.Add(3, "NUMERIC");
				columnMapping.Add(3, OutlookConstants.ITEM_NUMERIC);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", e);
				throw e;
			}
		}

		/// <summary>
		/// Used for CONTACT_MAIL folders. It matches the mail layout without the sender column, so
		/// Subject moves to index 0 and the remaining indexes shift down by one.
		/// </summary>
		private void AddContactMailItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();
				
				lView.Columns.Add("Subject", 400, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_DESCRIPTION);
				
				lView.Columns.Add("Received", 100, HorizontalAlignment.Right);
				columnTypes.Add(1, "DATETIME");
				columnMapping.Add(1, OutlookConstants.ITEM_DATE);

				lView.Columns.Add("Size", 60, HorizontalAlignment.Left);
				columnTypes.Add(2, "NUMERIC");
				columnMapping.Add(2, OutlookConstants.ITEM_NUMERIC);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", e);
				throw e;
			}
		}

		/// <summary>
		/// Accepts the generic, mail and sender header names. Unlike most Add methods, its Size
		/// case can also create the row, so any recognised header may come first; this is what the
		/// contact-mail layout, which starts with Subject, relies on.
		/// </summary>
		private void AddMailItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}
			

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Sender":
						case "From":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
						case "Subject":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Date":
						case "Received":
							string dateString = outItem.ItemDate.ToShortDateString() + " " + outItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(dateString, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(dateString);
							}
							break;
						case "Size":
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB", 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							}
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item to list view", e);
				throw e;
			}
		}

		/// <summary>
		/// Builds the row the same way as AddMailItem, but chooses the icon from the attachment's
		/// file extension rather than from its item type.
		/// </summary>
		private void AddAttachmentItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Sender":
						case "From":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
						case "Subject":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Date":
						case "Received":
							string dateString = outItem.ItemDate.ToShortDateString() + " " + outItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(dateString, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(dateString);
							}
							break;
						case "Size":
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB", 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							}
							break;
					}
				}
				if(lvItem != null)
				{
					string fName = outItem.Name;
					int imageId = 0;
					// If extracting the extension or looking up its icon throws, the row falls
					// back to fixed index 22, so one bad name does not stop the list from filling.
					// GetTypeFromImageIndex reads index 22 as mail, so opening such a row uses the
					// mail type.
					try
					{
						string iName = System.IO.Path.GetExtension(fName);
						imageId = b.GetImageIndex(iName, outItem.Name);
						lvItem.ImageIndex = imageId;
					}
					catch
					{
						lvItem.ImageIndex = 22;
					}
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item to list view", e);
				throw e;
			}
		}

		#endregion

		#region Note methods
		/// <summary>
		/// A single wide Note column showing the item name, which for items made by
		/// GetDragDropItems holds the note body.
		/// </summary>
		private void AddNoteItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();

				lView.Columns.Add("Note", 650, HorizontalAlignment.Left);
				columnTypes.Add(0, "STRING");
				columnMapping.Add(0, OutlookConstants.ITEM_NAME);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding note item columns to listview", e);
				throw e;
			}
		}

		/// <summary>
		/// Only the Name, Note, Description and Size headers produce cells. With the note layout,
		/// whose only column is Note, a row therefore has a single cell holding the item name.
		/// </summary>
		private void AddNoteItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add note items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);
				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Note":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Size":
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding note item to list view", e);
				throw e;
			}
		}
		#endregion

		#region Task methods
		/// <summary>
		/// Task layout puts the date first at index 0 and the subject, mapped to the item name, at
		/// index 1. Errors here are wrapped in an ApplicationException instead of going through
		/// ExceptionHandler.
		/// </summary>
		private void AddTaskItemColumns()
		{
			try
			{
				//Add the default columns
				base.AddDefaultColumns();
				
				lView.Columns.Add("Date", 150, HorizontalAlignment.Left);
				columnTypes.Add(0, "DATETIME");
				columnMapping.Add(0, OutlookConstants.ITEM_DATE);

				lView.Columns.Add("Subject", 500, HorizontalAlignment.Left);
				columnTypes.Add(1, "STRING");
				columnMapping.Add(1, OutlookConstants.ITEM_NAME);

			}
			catch(Exception e)
			{
				throw new ApplicationException("Error adding mail item columns to listview", e);
			}
		}

		/// <summary>
		/// Accepts a DueDate header as well as Date. With the task layout, the Date header creates
		/// the row with the formatted due date, and Subject then appends the name.
		/// </summary>
		private void AddTaskItem(MetaDataServices.MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}

				//Get the outlook metadata conversion of this item
				OutlookMetaDataItem outItem = new OutlookMetaDataItem(item);

				OutlookListViewItem lvItem = null;
				foreach(ColumnHeader header in lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Subject":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Name, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Name);
							}
							break;
						case "Description":
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(outItem.Description, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(outItem.Description);
							}
							break;
						case "Date":
						case "DueDate":
							string dateString = outItem.ItemDate.ToShortDateString() + " " + outItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new OutlookListViewItem(dateString, 
									outItem.BaseItem.ItemId, outItem.EntryId, outItem.StoreId);
							}
							else
							{
								lvItem.SubItems.Add(dateString);
							}
							break;
						case "Size":
							decimal itemSize = new Decimal(outItem.Size/1024);
							if(itemSize == new Decimal(0) && outItem.Size > 0)
							{
								itemSize = new Decimal(1);
							}
							lvItem.SubItems.Add(System.Convert.ToString(Math.Round(itemSize, 0)) + " KB");
							break;
					}
				}
				if(lvItem != null)
				{
					int imageId = b.GetImageIndex(outItem.ItemType, outItem.Name);
					lvItem.ImageIndex = imageId;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding task item to list view", e);
				throw e;
			}
		}
		#endregion
	}
}
