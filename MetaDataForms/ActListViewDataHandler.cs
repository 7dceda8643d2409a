/*
 * Lists contact, company, activity and note records from the metadata database in a Windows Forms
 * ListView, and opens a chosen record in the external application. Refresh clears the view and
 * calls AddItemList. AddItemList fetches the node's items, or its whole subtree, rebuilds the
 * column headers and hands each item to an Add...Item method chosen by its type string. Each
 * Add...Item method reads the current column headers in order, so the headers must be built before
 * any item is added. One static application object is created the first time something is opened
 * and is then shared by the instance opener and the static OpenMetaDataListViewItem.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Runtime.Remoting;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;
using MetaDataServices;
using ActDatabaseLibraries;
using ActScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for ActListViewDataHandler.
	/// </summary>
	public class ActListViewDataHandler : ListViewHandler
	{
		/// <summary>
		/// Holds the "File Folder" and "Virtual Folder" labels recorded by AddSubNodes. Refresh and
		/// AddItemList both clear it, so it only describes the most recent population of the view.
		/// </summary>
		private ArrayList listBoxArray;
		protected static Hashtable typeTable;

		/// <summary>
		/// Static, so it is shared by every instance and by the static opener. It is built from the
		/// stored database-file preference the first time an item is opened, and it is reused after
		/// that because nothing shown here resets it.
		/// </summary>
		private static ActApplicationObject actApp;

		/// <summary>
		/// The this(...) call runs the four-argument constructor first, so the image lists and
		/// headers are set up before the tooltip is stored.
		/// </summary>
		public ActListViewDataHandler(ListView listView, ToolTip toolTip, MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler):this(listView, database, ruleserver, imageHandler)
		{
			try
			{
				listViewToolTip = toolTip;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing ActListViewDataHandler constructor",e);
				throw(e);
			}
		}
		
		/// <summary>
		/// The base constructor runs before this body. The five headers added here are only a
		/// starting set: every column builder clears lView.Columns, so AddItemList replaces them on
		/// the first refresh.
		/// </summary>
		public ActListViewDataHandler(ListView listView, MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler):base(listView, database, ruleserver, imageHandler)
		{
			try
			{
				db = database;
				b = imageHandler;
				this.columnSort = new ArrayList();
				this.listBoxArray = new ArrayList();

				b = imageHandler;
				typeTable = new Hashtable();

				// Both image lists come from imageHandler. This lets the ImageIndex values
				// returned by GetImageIndex show an icon in both the small-icon and large-icon
				// views.
				listView.SmallImageList = this.b.SmallIconImageList;
				listView.LargeImageList = this.b.LargeIconImageList;

				this.lView.Columns.Add		("Name", 150, HorizontalAlignment.Left);				
				this.lView.Columns.Add		("Type", 120, HorizontalAlignment.Left);
				this.lView.Columns.Add		("Size", 60, HorizontalAlignment.Right);
				this.lView.Columns.Add		("Last Modified", 100, HorizontalAlignment.Left);
				this.lView.Columns.Add		("Path",250, HorizontalAlignment.Left);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing FileListViewDataHandler constructor",e);
				throw(e);
			}
		}

		public override void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				// BeginUpdate stops repainting while every row is removed and re-added. EndUpdate
				// on the normal path shows the result in one repaint.
				lView.BeginUpdate();
				// AddItemList clears this list again. Clearing it here as well keeps it empty even
				// if AddItemList fails before reaching its own clear.
				this.listBoxArray.Clear();
				this.AddItemList(nodeSelected, includeSubItems);
			
				lView.EndUpdate();
				Cursor.Current = Cursors.Default;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error refreshing outlook list view data handler",e);
				throw(e);
			}		
		}
		
		/// <summary>
		/// Expects sender to be the ListView and its first selected item to be an ActListViewItem,
		/// as the Add...Item methods build them. On any failure the cursor is reset before the
		/// exception is logged and rethrown.
		/// </summary>
		public override void DoubleClick(object sender, EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				ListView s = (ListView)sender;

				
				// When several rows are selected, only the first one is opened.
				ActListViewItem lvItem = (ActListViewItem)s.SelectedItems[0];
				OpenListViewItem(lvItem);

				Cursor.Current = Cursors.Default;

			}
			catch(Exception exp)
			{
				Cursor.Current = Cursors.Default;
				ExceptionHandler.HandleMethodException("Error processing double click on listview",exp);
				throw(exp);
			}
		}

		/// <summary>
		/// Dispatches on the item's type string. The contact type calls OpenContact with StoreID
		/// alone. The activity, to-do, call and meeting types all call OpenActivity with StoreID
		/// and SecondID. Note and "FILE" items call OpenNote. Any other type, such as company,
		/// reaches default and does nothing. Each failure is rethrown as an ApplicationException
		/// that keeps the original as its inner exception.
		/// </summary>
		protected override void OpenListViewItem(ListViewItem lvItem)
		{
			ActListViewItem item = (ActListViewItem) lvItem;
				
			// Lazy creation: the preference is read and the application object is built only on
			// the first open after start-up.
			if(actApp == null)
			{
				MetaDataPref pref = MetaDataPref.GetMetaDataPref();
				string fileName = pref.GetPref("ACT! Database");
				actApp = new ActApplicationObject(fileName);
			}

			switch(item.ActObjectType)
			{
				case "ACT! Contact":
					try
					{
						actApp.OpenContact(item.StoreID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Contact", excp);
					}
					
					break;
				case "ACT! Activity":
					try
					{
						actApp.OpenActivity(item.StoreID, item.SecondID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Activity", excp);
					}
					
					break;
				case "ACT! To-Do":
					try
					{
						actApp.OpenActivity(item.StoreID, item.SecondID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Activity", excp);
					}
					
					break;
				case "ACT! Call":
					try
					{
						actApp.OpenActivity(item.StoreID, item.SecondID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Activity", excp);
					}
					
					break;
				case "ACT! Meeting":
					try
					{
						actApp.OpenActivity(item.StoreID, item.SecondID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Activity", excp);
					}
					
					break;
				// "FILE" shares the note branch, matching AddItemList, which sends "FILE" items to
				// AddNoteItem. A listed attachment therefore opens through OpenNote with the same
				// two IDs a note uses.
				case "FILE":
				case "ACT! Note":
					try
					{
						actApp.OpenNote(item.StoreID, item.SecondID);
					}
					catch(Exception excp)
					{
						throw new ApplicationException("Error opening ACT! Note", excp);
					}
					
					break;
				default:
					break;
					

				
			}
		}
				
		#region Private Methods

		/// <summary>
		/// With includeAllItems the items come from GetAllIndexItems and the default headers are
		/// always used. Otherwise the items come from GetIndexItems and the headers depend on
		/// nodeType. For example, an ACT_Contact node shown alone gets Contact Name, Company, Email
		/// Address and Modified. The same node with includeAllItems gets Name, Description and
		/// Modified.
		/// </summary>
		private void AddItemList(ExplorerNode node, bool includeAllItems)
		{
			try
			{
				currentNode = node;
				// This empty list is replaced by whichever branch below runs.
				ArrayList items = new ArrayList();
				if(includeAllItems)
				{
					items = this.db.GetAllIndexItems(node.indexId);
				}
				else
				{
					items = this.db.GetIndexItems(node.indexId);
				}
				

				listBoxArray.Clear();
				// Loops over a copy of lView.Items, because Remove changes the live collection and
				// enumerating it while it changes would throw.
				foreach(System.Windows.Forms.ListViewItem lvItem in new ArrayList(lView.Items))
				{
					lvItem.Remove();
				}

				// Headers are rebuilt before the items are added. Each Add...Item method decides
				// which cells to fill by matching the header texts present at that moment.
				if(!includeAllItems)
				{

					switch(node.nodeType)
					{
						case MetaDataFolderType.ACT_Directory:
							this.AddDirectoryItemColumns();
							break;
						case MetaDataFolderType.ACT_Company:
							this.AddCompanyItemColumns();
							break;
						case MetaDataFolderType.ACT_Contact:
							this.AddContactItemColumns();
							break;						
						case MetaDataFolderType.ACT_Activities:
							this.AddActivityItemColumns();
							break;		
						case MetaDataFolderType.ACT_Notes:
							this.AddNoteItemColumns();
							break;	
						default:
							this.AddDefaultColumns();
							break;
					}		
				}
				else
				{
					this.AddDefaultColumns();
				}
			
				// Each item is routed by its ItemType string. A type that matches no case, such as
				// a directory item, adds no row. An empty result leaves the view with headers
				// only.
				for(int i=0; i<items.Count; i++)
				{
					// Every element must be a MetaDataItem, otherwise this cast throws and the
					// exception is published and rethrown.
					MetaDataItem item = (MetaDataItem) items[i];

					switch(item.ItemType)
					{
						case "ACT! Company":
							AddCompanyItem(item);
							break;
						case "ACT! Contact":
							AddContactItem(item);
							break;
						case "ACT! Call":
							AddActivityItem(item);
							break;
						case "ACT! Meeting":
							AddActivityItem(item);
							break;
						case "ACT! To-Do":
							AddActivityItem(item);
							break;
						case "ACT! Activity":
							AddActivityItem(item);
							break;
						// The ACT! scan files a note's attachment that exists as a "FILE" item.
						case "FILE":
						case "ACT! Note":
							this.AddNoteItem(item);
							break;
					}
				}
			}
			catch(System.IO.IOException exp)
			{
				if(!exp.Message.StartsWith("The device is not ready."))
				{
					MessageBox.Show(exp.Message);
				}
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(e);
				throw(e);
			}
		}
		
		/// <summary>
		/// Raises a "POPULATESUBNODES" update with the node before walking its child nodes. It then
		/// adds one row per child with these cells: name, blank, type name, blank size, and path.
		/// </summary>
		private void AddSubNodes(ExplorerNode node)
		{
			try
			{			
				// Removing the sorter keeps the rows in the order the child nodes are walked,
				// because a ListView with a sorter re-sorts as items are added.
				this.lView.ListViewItemSorter = null;
				UpdateCallerArgs ucArgs = new UpdateCallerArgs("POPULATESUBNODES", node);
				OnUpdateCaller(ucArgs);	
						
				bool hasFolder = false;
				bool hasVirtualFolder = false;

				if(node.FirstNode != null)
				{
					for(ExplorerNode a=(ExplorerNode)node.FirstNode; a!=null; a= (ExplorerNode)a.NextNode)
					{
						System.Windows.Forms.ListViewItem itm = new System.Windows.Forms.ListViewItem(a.Text);
						itm.SubItems.Add("");
						// Children with a meta icon count as virtual folders and get a blank path
						// cell. The others count as file folders and show GetPath(). Both branches
						// write the folder-type name of the parent node, so every child row shows
						// the same type.
						if(this.b.HasMetaIcon(a))
						{
							itm.SubItems.Add(Enum.GetName(typeof(MetaDataFolderType),node.nodeType));
							hasVirtualFolder = true;
						}
						else
						{
							itm.SubItems.Add(Enum.GetName(typeof(MetaDataFolderType),node.nodeType));
							hasFolder = true;
						}
						itm.SubItems.Add(""); //Size
						if(!this.b.HasMetaIcon(a))
						{
							itm.SubItems.Add(a.GetPath());
						}
						else
						{
							itm.SubItems.Add("");
						}

																		
						itm.ImageIndex = a.ImageIndex;
						lView.Items.Add(itm);
					}
				}
				// The flags add each label at most once per call, however many children of that
				// kind there are.
				if(hasFolder)
				{
					listBoxArray.Add("File Folder");
				}
				if(hasVirtualFolder)
				{
					listBoxArray.Add("Virtual Folder");
				}
			}
			catch(System.IO.IOException exp)
			{
				if(!exp.Message.StartsWith("The device is not ready."))
				{
					MessageBox.Show(exp.Message);
				}
			}
			catch(Exception e)
			{
				ExceptionManager.Publish(e);
				throw(e);
			}
		}

		/// <summary>
		/// Clears the headers and columnTypes together, so each key in columnTypes stays the
		/// position of the matching header. Each value is a type tag, either "STRING" or
		/// "DATETIME".
		/// </summary>
		protected override void AddDefaultColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();		
				// The texts "Name", "Description" and "Modified" are matched by case labels in the
				// contact, activity and note adders. Renaming a header here changes which cells
				// those methods fill.
				this.lView.Columns.Add("Name", 150, HorizontalAlignment.Left);	
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Description", 360, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");

				this.lView.Columns.Add("Modified", 125, HorizontalAlignment.Right);
				this.columnTypes.Add(2,"DATETIME");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Default item columns to listview",e);
				throw(e);
			}
		}

		private void AddDirectoryItemColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();
				// Of the shown adders, only AddDirectoryItem matches "Name or Subject".
				this.lView.Columns.Add("Name or Subject", 100, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Description", 120, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");

				this.lView.Columns.Add("Type", 50, HorizontalAlignment.Left);
				this.columnTypes.Add(2,"STRING");

				this.lView.Columns.Add("Modified", 60, HorizontalAlignment.Right);	
				this.columnTypes.Add(3,"DATETIME");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Directory item columns to listview",e);
				throw(e);
			}
		}

		/// <summary>
		/// Walks the headers in order. The first header that matches creates the row, using that
		/// value as the row's main text, and each later match appends a sub-item. With Name or
		/// Subject, Description, Type and Modified, the row reads: ItemName, then ItemDescription,
		/// ItemType and the date. A header with no case adds no cell, so the values after it move
		/// one column left.
		/// </summary>
		private void AddDirectoryItem(MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add ACT! items");
				}

				MetaDataItem metaDataItem = item;

				ActListViewItem lvItem = null;

				foreach(ColumnHeader header in this.lView.Columns)
				{
					switch(header.Text)
					{
						case "Name or Subject":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemName, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemName);
							}
							break;
						case "Type":

							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemType, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemType);
							}
							break;
						case "Description":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemDescription, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemDescription);
							}
							break;
						case "Modified":
							// Joins the short date and short time with a space. Both parts follow
							// the current culture's formats.
							string date = metaDataItem.ItemDate.ToShortDateString() + " " + metaDataItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(date, metaDataItem.ItemId, metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(date);
							}	
							break;
					}
				}

				// If no header matched, lvItem is still null and the item is skipped without any
				// error.
				if(lvItem != null)
				{
					// The icon is looked up from the item's type and name.
					// OpenMetaDataListViewItem later dispatches on the resulting ImageIndex.
					int imageIndex = this.b.GetImageIndex(metaDataItem.ItemType, metaDataItem.ItemName);
					lvItem.ImageIndex = imageIndex;
					this.lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! directory to list view",e);
				throw(e);
			}
		}
	
		private void AddCompanyItemColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();

				// Only "Email Address" and "Contact Name" are set here. Whether a company row gets
				// any cells depends on which of these texts AddCompanyItem matches.
				this.lView.Columns.Add("Contact Name", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Email Address", 400, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Company item columns to listview",e);
				throw(e);
			}
		}
		
		/// <summary>
		/// Matches only the "Company Name", "WebAddress" and "Modified" headers, in the order the
		/// headers appear. Any header the view lacks contributes nothing. If none matches, no row
		/// is added.
		/// </summary>
		private void AddCompanyItem(MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add company items");
				}

				MetaDataItem metaDataItem = item;

				ActListViewItem lvItem = null;

				foreach(ColumnHeader header in this.lView.Columns)
				{
					switch(header.Text)
					{
						case "Company Name":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemName, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemName);
							}
							break;
						case "WebAddress":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemDescription, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemDescription);
							}
							break;
						case "Modified":
							string date = metaDataItem.ItemDate.ToShortDateString() + " " + metaDataItem.ItemDate.ToShortTimeString();
					
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(date, metaDataItem.ItemId, metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(date);
							}	

							break;
					}
				}

				if(lvItem != null)
				{
					int imageIndex = this.b.GetImageIndex(metaDataItem.ItemType, metaDataItem.ItemName);
					lvItem.ImageIndex = imageIndex;
					this.lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! company item to list view",e);
				throw(e);
			}
		}
	
		private void AddContactItemColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();
				
				this.lView.Columns.Add("Contact Name", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Company", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");

				this.lView.Columns.Add("Email Address", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(2,"STRING");

				this.lView.Columns.Add("Modified", 50, HorizontalAlignment.Right);	
				this.columnTypes.Add(3,"DATETIME");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Contact item columns to listview",e);
				throw(e);
			}
		}

		private void AddContactItem(MetaDataItem item)
		{
			try
			{
				// The cells depend entirely on lView.Columns, so AddContactItemColumns or
				// AddDefaultColumns must run first.
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add contact items");
				}

				MetaDataItem metaDataItem = item;
				ActListViewItem lvItem = null;

				// "Name" and "Description" also match, so contacts fill the default columns too.
				// The company is not kept with a contact item, so its cell stays blank. There is
				// no "Modified" case, so the date column stays empty.
				foreach(ColumnHeader header in this.lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Contact Name":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemName, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemName);
							}
							break;
						case "Company":
							// This case assumes a name header came earlier in the header order and
							// already created lvItem.
							lvItem.SubItems.Add("");
							break;
						case "Description":
						case "Email Address":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemDescription, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemDescription);
							}
							break;
						
					}
				}

				if(lvItem != null)
				{
					int imageIndex = this.b.GetImageIndex(metaDataItem.ItemType, metaDataItem.ItemName);
					lvItem.ImageIndex = imageIndex;
					this.lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Contact item to list view",e);
				throw(e);
			}
		}

		private void AddActivityItemColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();
				// "Regarding", "Contact", "Company", "Type" and "Modified" are the header texts
				// AddActivityItem matches. Their order here is the order of the cells in each
				// activity row.
				this.lView.Columns.Add("Regarding", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Contact", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");

				this.lView.Columns.Add("Company", 150, HorizontalAlignment.Left);
				this.columnTypes.Add(2,"STRING");
				
				this.lView.Columns.Add("Type", 50, HorizontalAlignment.Left);
				this.columnTypes.Add(3,"STRING");

				this.lView.Columns.Add("Modified", 50, HorizontalAlignment.Right);	
				this.columnTypes.Add(4,"DATETIME");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Activity item columns to listview",e);
				throw(e);
			}
		}

		/// <summary>
		/// With the activity headers the row reads: ItemName, then ItemDescription, an empty
		/// company cell, ItemType and the date. With the default headers it reads: ItemName, then
		/// ItemDescription and the date.
		/// </summary>
		private void AddActivityItem(MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add activity items");
				}

				MetaDataItem metaDataItem = item;

				ActListViewItem lvItem = null;

				// Fills the activity columns and the default ones (Name, Description, Modified). The
				// ACT! scan keeps the contact's name as the item's path (its description); the
				// company is not kept with an activity, so its cell stays blank.
				foreach(ColumnHeader header in this.lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Regarding":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemName, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemName);
							}
							break;
						case "Description":
						case "Contact":
							// This case appends without checking lvItem, so a name header must
							// come before "Description" or "Contact".
							lvItem.SubItems.Add(metaDataItem.ItemDescription);
							break;
						case "Company":
							lvItem.SubItems.Add("");
							break;
						case "Type":

							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemType, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemType);
							}
							break;
						case "Modified":
							string date = metaDataItem.ItemDate.ToShortDateString() + " " + metaDataItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(date, metaDataItem.ItemId, metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(date);
							}	
							break;
					}
				}
				if(lvItem != null)
				{
					int imageIndex = this.b.GetImageIndex(metaDataItem.ItemType, metaDataItem.ItemName);
					lvItem.ImageIndex = imageIndex;
					lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Activity item to list view",e);
				throw(e);
			}
		}

		private void AddNoteItemColumns()
		{
			try
			{
				this.lView.Columns.Clear();
				this.columnTypes.Clear();
				// This is the same shape as the activity headers, with "Subject" in place of
				// "Regarding". AddNoteItem fills the columns in the same way AddActivityItem fills
				// the activity ones.
				this.lView.Columns.Add("Subject", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");

				this.lView.Columns.Add("Contact", 200, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");

				this.lView.Columns.Add("Company", 150, HorizontalAlignment.Left);
				this.columnTypes.Add(2,"STRING");
				
				this.lView.Columns.Add("Type", 50, HorizontalAlignment.Left);
				this.columnTypes.Add(3,"STRING");

				this.lView.Columns.Add("Modified", 50, HorizontalAlignment.Right);	
				this.columnTypes.Add(4,"DATETIME");
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Contact item columns to listview",e);
				throw(e);
			}
		}

		/// <summary>
		/// This also receives "FILE" items from AddItemList, so attachments are listed with the
		/// type text "FILE". With the note headers the row reads: ItemName, then ItemDescription,
		/// an empty cell, ItemType and the date.
		/// </summary>
		private void AddNoteItem(MetaDataItem item)
		{
			try
			{
				if(item == null)
				{
					throw new ArgumentNullException("Null item passed to add note items");
				}

				MetaDataItem metaDataItem = item;
				ActListViewItem lvItem = null;

				foreach(ColumnHeader header in this.lView.Columns)
				{
					switch(header.Text)
					{
						case "Name":
						case "Subject":
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemName, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId, metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemName);
							}
							break;
						case "Description":
						case "Contact":
							// This appends to a row that an earlier "Name" or "Subject" header
							// must already have created.
							lvItem.SubItems.Add(metaDataItem.ItemDescription);
							break;
						case "Company":
							lvItem.SubItems.Add("");
							break;
						case "Type":

							if(lvItem == null)
							{
								lvItem = new ActListViewItem(metaDataItem.ItemType, metaDataItem.ItemId,  metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(metaDataItem.ItemType);
							}
							break;
						case "Modified":
							string date = metaDataItem.ItemDate.ToShortDateString() + " " + metaDataItem.ItemDate.ToShortTimeString();
							if(lvItem == null)
							{
								lvItem = new ActListViewItem(date, metaDataItem.ItemId, metaDataItem.ItemFirstApplicationId, metaDataItem.ItemSecondApplicationId,metaDataItem.ItemType);
							}
							else
							{
								lvItem.SubItems.Add(date);
							}	
							break;
					}
				}

				if(lvItem != null)
				{
					int imageIndex = this.b.GetImageIndex(metaDataItem.ItemType, metaDataItem.ItemName);
					lvItem.ImageIndex = imageIndex;
					this.lView.Items.Add(lvItem);
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding ACT! Note item to list view",e);
				throw(e);
			}
		}

		
		#endregion

		/// <summary>
		/// Dispatches on ImageIndex rather than on a type string. Index 5 calls OpenContact with
		/// FirstApplicationID. Indexes 6, 7, 8 and 9 call OpenActivity with both IDs. Index 10
		/// calls OpenNote. Any other index does nothing. The icon numbering assigned to these items
		/// has to stay in step with these cases.
		/// </summary>
		public static void OpenMetaDataListViewItem(MetaDataListViewItem lvItem)
		{
			try
			{
				// Shares the same lazily created application object as OpenListViewItem.
				if(actApp == null)
				{
					MetaDataPref pref = MetaDataPref.GetMetaDataPref();
					string fileName = pref.GetPref("ACT! Database");
					actApp = new ActApplicationObject(fileName);
				}

				switch(lvItem.ImageIndex)
				{
					case 5:
						try
						{
							actApp.OpenContact(lvItem.FirstApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Contact", excp);
						}
						
						break;
					case 9:
						try
						{
							actApp.OpenActivity(lvItem.FirstApplicationID, lvItem.SecondApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Activity", excp);
						}
						
						break;
					case 8:
						try
						{
							actApp.OpenActivity(lvItem.FirstApplicationID, lvItem.SecondApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Activity", excp);
						}
						
						break;
					case 6:
						try
						{
							actApp.OpenActivity(lvItem.FirstApplicationID, lvItem.SecondApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Activity", excp);
						}
						
						break;
					case 7:
						try
						{
							actApp.OpenActivity(lvItem.FirstApplicationID, lvItem.SecondApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Activity", excp);
						}
						
						break;
					case 10:
						try
						{
							actApp.OpenNote(lvItem.FirstApplicationID, lvItem.SecondApplicationID);
						}
						catch(Exception excp)
						{
							throw new ApplicationException("Error opening ACT! Note", excp);
						}
						
						break;
					default:
						break;
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error opening meta data list view item", e);
				throw(e);
			}
		}
	}

}
