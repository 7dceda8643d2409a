/*
 * Handles list view items dropped onto an explorer tree node. DragDropListViewItems first checks
 * whether the drop would merge company or person attribute items into a matching attribute folder.
 * If it would, the user is asked once to confirm, and answering No cancels the whole drop.
 * Otherwise, or after a Yes, each selected item is passed in selection order to
 * DragDropListViewItem. That method either links a folder under the target or adds the item to the
 * target's index, first entering a dropped disk file when no record is found for it. Errors are
 * logged through ExceptionHandler and rethrown to the caller.
 */
using System;





using System.Windows.Forms;



using System.Web;

using System.Xml.Xsl;

using System.Xml.Schema;



using MetaDataServices;

using Microsoft.Win32;

using MetaDataExceptionManagement;

using Microsoft.Office.Interop.Outlook;


namespace MetaDataForms
{
	public partial class DragDropManager
	{
		#region Drag Drop listview items
		/// <summary>
		/// Only the target's node type and each item's ItemType decide whether a prompt is shown;
		/// sourceNode is just passed on. The oc field is closed and cleared after the items are
		/// handled, even when the prompt is refused, but not when an exception is thrown.
		/// </summary>
		public void DragDropListViewItems( ExplorerNode targetNode, ExplorerNode sourceNode, ListView.SelectedListViewItemCollection selectedItems ) 
		{
			try
			{
				bool mergeItems = false;
				// Targets other than the six attribute folder types below leave mergeItems false,
				// so their items are filed with no prompt.
				MetaDataFolderType targetNodeType = targetNode.nodeType;
				switch(targetNodeType)
				{
					case MetaDataFolderType.MetaData_Attributes_Company:
					case MetaDataFolderType.MetaData_Attribute_Directory:
					case MetaDataFolderType.MetaData_Attribute_Organization:
						foreach(ListViewItem lvItem in selectedItems)
						{						
							// The exact runtime type name is compared, so only items whose type is
							// exactly MetaDataListViewItem are checked here.
							if(lvItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem")
							{
								MetaDataListViewItem mdItem = (MetaDataListViewItem) lvItem;
								switch(mdItem.ItemType)
								{
									case "MDAttr_Company":
									case "MDAttr_Company_Attributes":
									case "MDAttr_Company_Directory":
										// One matching item is enough to require the prompt; later
										// items in the loop cannot clear the flag.
										mergeItems = true;
										break;
								}
							}
						}						
						break;
					case MetaDataFolderType.MetaData_Attributes_People:
					case MetaDataFolderType.MetaData_Attribute_Person:
					case MetaDataFolderType.MetaData_Attribute_Directory_People:
						foreach(ListViewItem lvItem in selectedItems)
						{						
							if(lvItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem")
							{
								MetaDataListViewItem mdItem = (MetaDataListViewItem) lvItem;
								switch(mdItem.ItemType)
								{
									case "MDAttr_Person":
									case "MDAttr_Person_Attributes":
									case "MDAttr_Person_Directory":
										mergeItems = true;
										break;
								}
							}
						}						
						break;
				}
				if(mergeItems)
				{
					// prompt and warn them about trying to merge some objects					
					if(selectedItems.Count == 1)
					{
						// With a single selected item the prompt names it, for example "merge A
						// into B", where A is the item's text and B is the target's text.
						if(MessageBox.Show("Are you sure you want to merge " + selectedItems[0].Text + " into " + targetNode.Text , "Warning!",  MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
						{
							foreach(ListViewItem lvItem in selectedItems)
							{					
								DragDropListViewItem(targetNode, sourceNode, lvItem);							
							}
						}
					}
					else
					{
						if(MessageBox.Show("Are you sure you want to merge the selected items into " + targetNode.Text , "Warning!",  MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
						{
							foreach(ListViewItem lvItem in selectedItems)
							{					
								DragDropListViewItem(targetNode, sourceNode, lvItem);							
							}
						}
					}
					
				}
				else
				{
					foreach(ListViewItem lvItem in selectedItems)
					{					
						DragDropListViewItem(targetNode, sourceNode, lvItem);							
					}
				}
				if(oc != null)
				{
					oc.Close();
					oc = null;
				}
			}
			catch(System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing dragged list view items in treeview", ex);
				throw ex;
			}

		}

		/// <summary>
		/// Files one list item under targetNode: a folder row is linked as a sub folder of the
		/// target, any other item is linked into the target's index, a disk file first entered
		/// as a FILE item.
		/// </summary>
		public void DragDropListViewItem(ExplorerNode targetNode, ExplorerNode sourceNode, ListViewItem lvItem)
		{
			try
			{
				// Every item must be a ListViewDataItem; any other type makes this cast throw,
				// which the catch logs and rethrows.
				ListViewDataItem dataItem = (ListViewDataItem)lvItem;
				MetaDataFolder folder = db.GetFolderById(dataItem.UniqueId);
				if (folder != null)
				{
					// The link is skipped when the folder is the target itself or the target
					// already has a sub folder of the same name; either way the method returns
					// without touching the index.
					if (folder.FolderId != targetNode.uniqueId && db.GetSubFolderByName(targetNode.uniqueId, folder.FolderName) == null)
						db.InsertObject(new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, folder.FolderId));
					return;
				}
				MetaDataItem item = db.GetObjectFromId(dataItem.UniqueId);
				// A file row with no record under its id is looked up by full path, so dropping
				// the same disk file again reuses that record.
				if (item == null && lvItem is FileListViewItem)
				{
					System.IO.FileInfo file = new System.IO.FileInfo(((FileListViewItem)lvItem).FilePath);
					item = db.GetObjectFromPath(file.FullName);
					if (item == null)
					{
						// The new record takes the file's full path, name, size in bytes and last
						// write time, with type FILE.
						item = new MetaDataItem(Guid.NewGuid().ToString(), file.FullName, file.Name, file.Length, file.LastWriteTime, "FILE", null, null);
						db.InsertObject(item);
					}
				}
				// Items that match no record and are not file rows are skipped without any
				// message.
				if (item == null)
					return;
				MetaDataIndexItem indexItem = new MetaDataIndexItem(targetNode.indexId, item.ItemId);
				// The same index and item pair is deleted before it is inserted, so any earlier
				// link for that pair is cleared before the new one is added.
				db.DeleteObject(indexItem);
				db.InsertObject(indexItem);
			}
			catch(System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing dragged list view item", ex);
				throw;
			}
		}
		#endregion
	}
}
