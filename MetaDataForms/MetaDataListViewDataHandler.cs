/*
 * Fills a WinForms ListView with the items stored under the selected ExplorerNode, builds the list
 * of type names offered for filtering, and hides or shows rows by moving ListViewItem objects
 * between the view and two inherited buffers: lvAFBuffer holds rows hidden by the text filter and
 * lvItemBuffer holds rows hidden by the type or date filter. Refresh drives AddItemList, which
 * turns each stored item into a row through CreateListViewDataItem and gathers listBoxArray, and
 * then AddSubNodes, which adds the node's child folders as rows. ReturnItemTypes later hands
 * listBoxArray to the caller. Opening, deleting and dropping route on node type, row class name,
 * ItemType string or image index, and report back to the host through OnUpdateCaller messages such
 * as REFRESHNODE. State carried between calls includes sFilterText, sDDFilterType, currentNode and
 * the batch-delete flags.
 */
using System;
using System.IO;
using System.Web;
using System.Drawing;
using System.Data;
using System.Resources;
using System.Security.Principal;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections;
using MetaDataServices;
using static MetaDataServices.MetaUtilityLibrary;
using MetaDataExceptionManagement;
using OutlookScannerLibraries;
using OutlookLibraries;
using Win32Library;
using ActScannerLibraries;
using ActDatabaseLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for MetaDataListViewDataHandler.
	/// </summary>
	public class MetaDataListViewDataHandler : ListViewHandler
	{
		/// <summary>
		/// Ordered list of filter choices with no duplicates, filled by AddItemList and copied out
		/// by ReturnItemTypes. Group entries come first, in the order they are met, then the sorted
		/// raw item types, then the sorted friendly file type names.
		/// </summary>
		private ArrayList listBoxArray;
		/// <summary>
		/// Cache from an extension string to its friendly type name, filled by
		/// GetFileExtensionType. It is static, but the constructor assigns a new Hashtable, so each
		/// new handler starts the shared cache again.
		/// </summary>
		protected static Hashtable typeTable;		
		/// <summary>
		/// Loaded on first use by AddItemList or AddSubNodes, and passed to the feed unsubscribe
		/// call in RemoveListViewItem.
		/// </summary>
		private MetaDataPref mdPref;
		/// <summary>
		/// Set by RemoveListViewItem when the multi-item prompt returns OK, so later news rows in
		/// the same batch are unsubscribed (this flag) or purged (deleteAll) without being asked.
		/// DeleteListViewItems sets both back to false at the start of every batch.
		/// </summary>
		private bool unSubscribeAll = false;
		private bool deleteAll = false;
		/// <summary>
		/// Count of selected rows not yet handled in the current delete batch. RemoveListViewItem
		/// shows the multi-item MessageBoxForm while it is above 1 and the plain Yes/No/Cancel box
		/// otherwise. With 3 rows selected, the first call sees 3, the second 2 and the third 1.
		/// </summary>
		private int listCount = 0;
		/// <summary>
		/// While groupAdd is true, AddItemList records each ItemId it adds in groupHash and skips
		/// ids it has already seen, so an item reached through several sub-folders of a grouped
		/// node is listed once.
		/// </summary>
		private bool groupAdd = false;
		private Hashtable groupHash = null;

		/// <summary>
		/// Initializes the meta data list view data handler.
		/// </summary>
		/// <param name="listView"></param>
		/// <param name="database"></param>
		/// <param name="metaDataRuleServer"></param>
		/// <param name="imageHandler"></param>
		public MetaDataListViewDataHandler(ListView listView, MetaDatabase database, MetaDataRuleServer metaDataRuleServer, FileImageHandler imageHandler) : base(listView, database, metaDataRuleServer, imageHandler)
		{
			// The base constructor runs first. Image lists are attached before any rows exist,
			// because the ImageIndex values set later by CreateListViewDataItem and AddSubNodes
			// are positions in these lists.
			try
			{
				// Starts empty. ActiveFilter and Filter insert a default ascending sort on column
				// 0 when it is still empty.
				columnSort = new ArrayList();
				listBoxArray = new ArrayList();
				typeTable = new Hashtable();

				listView.SmallImageList = this.b.SmallIconImageList;
				listView.LargeImageList = this.b.LargeIconImageList;

				// Registers the four columns. CreateListViewDataItem builds rows by walking these
				// columns, so their order fixes which SubItems index holds each value.
				AddDefaultColumns();
			}
			catch(System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing FileListViewDataHandler constructor", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Refreshes the node selected
		/// </summary>
		/// <param name="nodeSelected"></param>
		/// <param name="includeSubItems"></param>
		public override void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
		{
			try
			{
				// The base class refreshes first. Painting is then suspended while the list is
				// rebuilt from scratch for nodeSelected.
				base.Refresh (nodeSelected, includeSubItems);

				//load the item list
				Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				this.lView.BeginUpdate();
				listBoxArray.Clear();
				// Passes clearListView as true, so existing rows and the type list are dropped
				// before the node's items are added.
				this.AddItemList(nodeSelected, includeSubItems);

				// Child folders become rows only in single-level mode. In include-all mode their
				// items are already merged in, and AllFiles nodes never list sub nodes.
				if ( !includeSubItems && nodeSelected.nodeType != MetaDataFolderType.AllFiles )
					this.AddSubNodes( nodeSelected );

			
				this.lView.EndUpdate();
				Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error refreshing outlook list view data handler", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Causes the listview items to be filtered based on the string filter passed.
		/// </summary>
		/// <param name="filterText">The string filter</param>
		public override void ActiveFilter(string filterText)
		{
			int count = 0;
			string lvItemName = null;
			string description = null;

			// The sorter is removed so rows can be added and removed without re-sorting. It is put
			// back at the end only when count is above zero.
			lView.ListViewItemSorter = null;

			try
			{
                //ex filterText = abc, item filterText = a, remove items
                //ex filterText = a, item filterText = abc, add items

                if (filterText != null)
                {
                    // The filter is upper-cased once. sFilterText keeps this upper-case form, so
                    // the StartsWith tests below ignore case.
                    filterText = filterText.ToUpper();
                }

                // Narrowing case: the new text extends the previous one, e.g. "AB" then "ABC". A
                // row hidden by "AB" also fails "ABC", so only the visible rows are tested, and
                // the rows that fail move into lvAFBuffer.
                if (this.sFilterText != null && filterText.StartsWith(this.sFilterText) && this.lView.Items.Count > 0)
                {
					if (lvAFBuffer == null)
						lvAFBuffer = new ArrayList();

					//remove items from lvItem
					this.lView.BeginUpdate();
                    for (int i = 0; i < lView.Items.Count; i++)
                    {
						// A row stays if its Text contains the filter. Otherwise its description
						// decides.
						MetaDataListViewItem mdItem = (MetaDataListViewItem)this.lView.Items[i];
						if (mdItem.Text == null || mdItem.Text.ToUpper().IndexOf(filterText.ToUpper()) < 0)
                        {                            
                            // The description column depends on the row's class, matched by full
                            // type name: SubItems[4] for FileListViewItem, SubItems[1] for
                            // MetaDataListViewItem and OutlookListViewItem. A missing sub item
                            // gives an empty description.
                            if (mdItem.GetType().ToString() == "MetaDataForms.FileListViewItem")
                            {
                                try
                                {
                                    if (mdItem.SubItems.Count > 4)
                                        description = mdItem.SubItems[4].Text;
                                    else
                                        description = "";
                                }
                                catch
                                {
                                    description = "";
                                }
                            }
                            else if (mdItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem" || mdItem.GetType().ToString() == "MetaDataForms.OutlookListViewItem")
                            {
                                try
                                {
                                    if (mdItem.SubItems.Count > 1)
                                        description = mdItem.SubItems[1].Text;
                                    else
                                        description = "";
                                }
                                catch
                                {
                                    description = "";
                                }

                            }

                            // A row whose name has already failed is hidden when its description
                            // is blank, or when its description does not contain the filter
                            // either.
                            if (description != null && description.Trim().Length > 0)
                            {
                                description = description.ToUpper();
                                if (description.IndexOf(filterText) < 0)
                                {
                                    lvAFBuffer.Add(mdItem);
                                    this.lView.Items.RemoveAt(i);
                                    // RemoveAt shifts the next row down to index i, so i is
                                    // stepped back to test that row on the next pass.
                                    i--;
                                }
                            }
                            else
                            {
                                lvAFBuffer.Add(mdItem);
                                this.lView.Items.RemoveAt(i);
                                i--;
                            }
                        }
                    }
                    sFilterText = filterText;
                }
                else if (this.sFilterText != null && this.sFilterText.StartsWith(filterText))
                {
					// Fresh lookup caches for this pass. IsListViewItemInType fills them when they
					// are empty, so one pass loads each set at most once.
					Hashtable mailAccountCache = new Hashtable();
					Hashtable mailItemCache = new Hashtable();
					Hashtable otherOutlookItemCache = new Hashtable();
					CommonFileExtensions extensions = new CommonFileExtensions();

                    if (lvAFBuffer == null)
                        lvAFBuffer = new ArrayList();
                    //add items from lvItem
					this.lView.BeginUpdate();
                    for (int i = 0; i < this.lvAFBuffer.Count; i++)
                    {
                        MetaDataListViewItem mdItem = (MetaDataListViewItem)this.lvAFBuffer[i];
                        lvItemName = mdItem.Text.ToUpper();
                        try
                        {
							if(mdItem.GetType().ToString() == "MetaDataForms.FileListViewItem")
							{
								try
								{
									if (mdItem.SubItems.Count > 4)
										description = mdItem.SubItems[4].Text;
									else
										description = "";
								}
								catch
								{
									description = "";
								}
							}
							else if(mdItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem" || mdItem.GetType().ToString() == "MetaDataForms.OutlookListViewItem")
							{
								try
								{
									if (mdItem.SubItems.Count > 1)
										description = mdItem.SubItems[1].Text;
									else
										description = "";
								}
								catch
								{
									description = "";
								}
							}
                        }
                        catch
                        {
                            description = "";
                        }

                        if (description == null)
                            description = "";

                        description = description.ToUpper();
                        filterText = filterText.ToUpper();
                        // The non-short-circuit | evaluates both tests. Both strings are non-null
                        // here, so the result is the same as with ||.
                        if (lvItemName.IndexOf(filterText) >= 0 | description.IndexOf(filterText) >= 0)
                        {
                            //check filter
							if (IsListViewItemInType(mdItem, sDDFilterType, extensions, mailAccountCache, mailItemCache, otherOutlookItemCache))
                            {
                                lView.Items.Add(mdItem);
                                count++;
                                // The row leaves lvAFBuffer on both paths, and the shared i--
                                // below keeps the next buffered row from being skipped.
                                lvAFBuffer.RemoveAt(i);
                            }
                            else
                            {
                                if (lvItemBuffer == null)
                                    lvItemBuffer = new ArrayList();
                                lvItemBuffer.Add(mdItem);
                                lvAFBuffer.RemoveAt(i);
                            }

                            i--;
                        }
                    }
                    sFilterText = filterText;
                }
                else if (lView.Items.Count > 0 || (lvAFBuffer != null && lvAFBuffer.Count > 0))
                {
                    //remove and restore all items
                    if (lvAFBuffer == null)
                        lvAFBuffer = new ArrayList();
                    this.lView.BeginUpdate();
                    Hashtable restoreActCache = new Hashtable();
                    Hashtable restoreOutlookCache = new Hashtable();
                    Hashtable restoreOfficeCache = new Hashtable();
                    // Separate caches for this branch. They work the same way as the caches built
                    // in the widening branch.
                    CommonFileExtensions restoreExtensions = new CommonFileExtensions();
                    for (int i = 0; i < lvAFBuffer.Count; i++)
                    {
                        MetaDataListViewItem afItem = (MetaDataListViewItem)this.lvAFBuffer[i];
                        if (IsListViewItemInType(afItem, sDDFilterType, restoreExtensions, restoreActCache, restoreOutlookCache, restoreOfficeCache))
                        {
                            this.lView.Items.Add(afItem);
                            count++;
                        }
                        else
                        {
                            if (lvItemBuffer == null)
                                lvItemBuffer = new ArrayList();
                            lvItemBuffer.Add(afItem);
                        }
                    }

                    // Emptied after the restore, so the loop below refills it only with rows that
                    // fail the new text.
                    lvAFBuffer.Clear();
                    //remove items from lvItem
                    for (int i = 0; i < this.lView.Items.Count; i++)
                    {
						MetaDataListViewItem mdItem = (MetaDataListViewItem)this.lView.Items[i];						
						if(mdItem.GetType().ToString() == "MetaDataForms.FileListViewItem")
						{
							try
							{
								if (mdItem.SubItems.Count > 4)
									description = mdItem.SubItems[4].Text;
								else
									description = "";
							}
							catch
							{
								description = "";
							}
						}
						else if(mdItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem" || mdItem.GetType().ToString() == "MetaDataForms.OutlookListViewItem")
						{
							try
							{
								if (mdItem.SubItems.Count > 1)
									description = mdItem.SubItems[1].Text;
								else
									description = "";
							}
							catch
							{
								description = "";
							}
						}

                        // A row is hidden only when neither its name nor its description contains
                        // the filter.
                        if (mdItem.Text.ToUpper().IndexOf(filterText.ToUpper()) < 0 && description.ToUpper().IndexOf(filterText.ToUpper()) < 0)
                        {
                            lvAFBuffer.Add(mdItem);
                            this.lView.Items.RemoveAt(i);
                            i--;
                        }
                    }

                    sFilterText = filterText;
                }

                // count only counts rows put back into the view in this call. A pure narrowing
                // pass leaves it at 0, so the view stays without a sorter.
                if (count > 0)
                {
                    if (columnSort.Count <= 0)
                        columnSort.Insert(0,new MetaListViewColumnSort(0, SortOrder.Ascending));
                    // The sorter reads columnTypes to compare each column as a string, date or
                    // number.
                    MetaListViewSorter lvSort = new MetaListViewSorter(this.columnSort,this.columnTypes);
                    this.lView.ListViewItemSorter = lvSort;
                }
				this.lView.EndUpdate();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error filtering list view items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Causes the listview items to be filtered based on the item type passed.
		/// </summary>
		/// <param name="itemType">The item type</param>
		public override void Filter(string itemType)
		{
			// Lookup caches for IsListViewItemInType, shared by every row tested in this call.
			Hashtable mailAccountCache = new Hashtable();
			Hashtable mailItemCache = new Hashtable();
			Hashtable otherOutlookItemCache = new Hashtable();
			CommonFileExtensions extensions = new CommonFileExtensions();

			//remove lvItems from listview and add them to lvItems buffer
			lView.ListViewItemSorter = null;
			int count = 0;
			try
			{
				// Stored first so that later ActiveFilter widening passes keep honouring this
				// type.
				sDDFilterType = itemType;
				if (lvItemBuffer == null)
					lvItemBuffer = new ArrayList();

				
				// Every row in lvItemBuffer is first returned. Those that fail the active text
				// filter go to lvAFBuffer instead, so the text filter stays in force. The type
				// test below then re-hides rows.
				string filterText = sFilterText;
				this.lView.BeginUpdate();
				for (int i = 0; i < lvItemBuffer.Count; i++)
				{
					if (filterText != null && filterText.Trim().Length > 0)
					{
						ListViewItem tempLv = (ListViewItem)this.lvItemBuffer[i];
						string itemName = tempLv.Text.ToUpper();
						string itemDescription = "";
						try
						{
							// Unlike ActiveFilter, the description is always read from
							// SubItems[1], whatever the row's class. A missing sub item counts as
							// an empty description.
							itemDescription = tempLv.SubItems[1].Text;
						}
						catch
						{
							itemDescription = "";
						}
						itemDescription = itemDescription.ToUpper();
						filterText = filterText.ToUpper();

						if (itemName.IndexOf(filterText) >= 0 || itemDescription.IndexOf(filterText) >= 0)
						{
							this.lView.Items.Add((MetaDataListViewItem)this.lvItemBuffer[i]);
						}
						else
						{
							this.lvAFBuffer.Add((MetaDataListViewItem)this.lvItemBuffer[i]);
						}
					}
					else
					{
						this.lView.Items.Add((MetaDataListViewItem)this.lvItemBuffer[i]);
					}

					// Incremented for every buffered row, including those sent to lvAFBuffer, so
					// any non-empty buffer puts the sorter back.
					count++;
				}

				// Emptied before the loop below, so each row hidden by type ends up in the buffer
				// once.
				lvItemBuffer.Clear();

				//remove items from lvItem
				if (!itemType.Equals("All Types"))
				{
					for (int i = 0; i < this.lView.Items.Count; i++)
					{
						MetaDataListViewItem tempLv = (MetaDataListViewItem)this.lView.Items[i];
						
						// Non-matching rows are parked in lvItemBuffer, and i is stepped back
						// after each RemoveAt.
						if (!IsListViewItemInType(tempLv, itemType, extensions, mailAccountCache, mailItemCache, otherOutlookItemCache))
						{
							lvItemBuffer.Add(tempLv);
							this.lView.Items.RemoveAt(i);
							i--;
						}
					}
				}
				
				if (count > 0)
				{
					if (columnSort.Count <= 0)
						columnSort.Insert(0,new MetaListViewColumnSort(0, SortOrder.Ascending));
					MetaListViewSorter lvSort = new MetaListViewSorter(this.columnSort,this.columnTypes);
					this.lView.ListViewItemSorter = lvSort;
				}
				this.lView.EndUpdate();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error filtering list view items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Causes the listview items to be filtered based on date.
		/// </summary>
		/// <param name="startDate"></param>
		/// <param name="endDate"></param>
		/// <param name="filterText"></param>
		public override void DateFilter(DateTime startDate, DateTime endDate, string filterText)
		{
			// Returns every row held in lvItemBuffer to the view, including rows that were hidden
			// by the type filter. Then it hides the rows whose Date column does not parse or falls
			// outside the half-open range from startDate to endDate. Rows in lvAFBuffer are not
			// touched.
			try
			{			
				//remove and restore all items
				if (this.lvItemBuffer == null)
					this.lvItemBuffer = new ArrayList();
				this.lView.BeginUpdate();
				for (int i = 0; i < this.lvItemBuffer.Count; i++)
				{
					this.lView.Items.Add((MetaDataListViewItem)this.lvItemBuffer[i]);
				}

				lvItemBuffer.Clear();

				//remove items from lvItem
				if (filterText != "All Dates")
				{
					for (int i = 0; i < this.lView.Items.Count; i++)
					{
						MetaDataListViewItem tempLv = (MetaDataListViewItem)this.lView.Items[i];
						// The initial value is never compared. A failed parse hides the row and
						// moves on through continue.
						DateTime itemDate = DateTime.Now;
						try
						{
							// SubItems[2] is the Date column when the default columns are in use.
							// CreateListViewDataItem writes it with the short date and time
							// formats of the current culture, which DateTime.Parse also uses. A
							// blanked date (a year outside 1901 to 2050) fails the parse, so that
							// row is hidden.
							DateTime d = DateTime.Parse(tempLv.SubItems[2].Text);
							itemDate = d;							
						}
						catch
						{
							//parse error, remove
							lvItemBuffer.Add(tempLv);
							this.lView.Items.RemoveAt(i);
							i--;
							continue;
						}
						// The end is exclusive. For a range from 1 Jan 00:00 to 2 Jan 00:00, a row
						// dated 2 Jan 00:00 is hidden and one dated 1 Jan 23:59 stays.
						if (!((itemDate >= startDate) && (itemDate < endDate)))
						{
							lvItemBuffer.Add(tempLv);
							this.lView.Items.RemoveAt(i);
							i--;
						}
					}
				}
				
				this.lView.EndUpdate();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error filtering list view items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Returns the item types of the listview
		/// </summary>
		/// <returns></returns>
		public override string[] ReturnItemTypes()
		{
			try
			{
				// Copies listBoxArray in order into a new array. An empty list gives an empty
				// array.
				string[] itypes = new string[listBoxArray.Count];
				for (int i=0; i < listBoxArray.Count; i++)
					itypes[i] = (string)listBoxArray[i];

				return itypes;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error returning item types", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Processes double click event on list view
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public override void DoubleClick(object sender, EventArgs e)
		{
			try
			{
				// Only the first selected row is opened. The cursor is set back to the default on
				// both the normal path and the error path.
				Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				ListView tempListView = (ListView)sender;

				if (tempListView.SelectedItems.Count > 0)
				{
					MetaDataListViewItem clickedItem = (MetaDataListViewItem)tempListView.SelectedItems[0];
					OpenListViewItem(clickedItem);
				}

				Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
			catch (Exception ex)
			{
				Cursor.Current = System.Windows.Forms.Cursors.Default;
				ExceptionHandler.HandleMethodException("Error processing double click on listview", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Processes drag drop event on list view
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public override void DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				// Drops of the handler's own clipboard types, or of an ExplorerNode, go to the
				// base class. Only outside data is handled here.
				if (e.Effect != System.Windows.Forms.DragDropEffects.None)
				{
					if (e.Data.GetDataPresent(typeof(ListViewSelectedClipboardCollection)) ||
						e.Data.GetDataPresent(typeof(GoogleSelectedClipboardCollection)) ||
						e.Data.GetDataPresent(typeof(ExplorerNode)))
					{
						base.DragDrop(sender, e);
					}
					else
					{
						Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
						// Files dropped from the shell are checked first. A URL drop needs both
						// the URL and file-group formats. A drop that matches none of these
						// formats adds nothing, but still causes the refresh below.
						if (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop, false))
						{
							//drag drop of a file from the os
							dropManager.DragDropOutsideObject(currentNode, "FileObject", e.Data);
						}
						else if (e.Data.GetDataPresent("RenPrivateMessages"))
						{
							//drag drop of an item from outlook
							dropManager.DragDropOutsideObject(currentNode, "OutlookMessages", e.Data);
						}
						else if (e.Data.GetDataPresent("UniformResourceLocator") && e.Data.GetDataPresent("FileGroupDescriptor"))
						{
							//drag drop of a url
							dropManager.DragDropOutsideObject(currentNode, "URL", e.Data);
						}

						e.Effect = System.Windows.Forms.DragDropEffects.None;
						// The host refreshes the tree node first. The list is then rebuilt with
						// includeSubItems set to currentNode.allFilesAdded, so it keeps the same
						// mode.
						UpdateCallerArgs ucArgs = new UpdateCallerArgs("REFRESHNODE", currentNode);
						OnUpdateCaller(ucArgs);

						//refresh
						Refresh(currentNode, currentNode.allFilesAdded);

						Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error dropping object " + e.Data.ToString() + " for MetaDataListViewHandler.", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Processes drag enter event on list view
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public override void DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				//can drag and drop os files
				if (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop, false) ||
					e.Data.GetDataPresent(typeof(ListViewSelectedClipboardCollection)) ||
					e.Data.GetDataPresent("UniformResourceLocator") ||
					e.Data.GetDataPresent("RenPrivateMessages"))
				{
					e.Effect = System.Windows.Forms.DragDropEffects.All;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error setting drag drop effects in drag enter", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Processes object selected event on list view
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public override void SelectedIndexChanged(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Gets a friendly file extenstion type
		/// </summary>
		/// <param name="fileExt"></param>
		/// <returns></returns>
		private string GetFileExtensionType(string fileExt)
		{
			try
			{
				// The checks run in order: any tag containing "DRIVE", then the ROOT, DIRECTORY
				// and METADATA tags, then the cache, then the Win32 lookup. The fixed tags are
				// answered without being cached.
				if (fileExt.IndexOf("DRIVE") >= 0)
					return "Disk Drive";
				else if (fileExt.Equals("ROOT") || fileExt.Equals("DIRECTORY"))
					return "File Folder";
				else if (fileExt.Equals("METADATA"))
					return "Virtual Folder";
				else if (typeTable.ContainsKey(fileExt))
					return (string)typeTable[fileExt];
					
				//get the file ext from windows
				string ext = Win32Functions.GetExtensionType(fileExt);

				// Fallback when the lookup returns null, e.g. ".xyz" gives ".XYZ File". The key is
				// stored exactly as passed and the Hashtable compares case-sensitively, so ".doc"
				// and ".DOC" are cached separately.
				if (ext == null)
					ext = fileExt.ToUpper() + " File";
				typeTable.Add(fileExt, ext);
				return ext;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting extension type", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Creates a CreateListViewDataItem for the object
		/// </summary>
		/// <param name="item"></param>
		/// <returns></returns>
		public override ListViewDataItem CreateListViewDataItem(MetaDataItem item)
		{
			try
			{
				// The message text says "mail items", but this check applies to every kind of
				// item.
				if (item == null)
				{
					throw new ArgumentNullException("Null item passed to add mail items");
				}

				MetaDataListViewItem lvItem = null;
				// Columns are walked in display order. The first of Name, Description or Date
				// creates the row with that value as its Text, and later columns append sub items.
				// With only the four default columns, the result is Text = name, SubItems[1] =
				// description, SubItems[2] = date and SubItems[3] = size.
				foreach (ColumnHeader chItem in this.lView.Columns)
				{
					switch (chItem.Text)
					{
						case "Name":
						{
							//check to see if item is already there...
							if (lvItem == null)
								lvItem = new MetaDataListViewItem(item.ItemName, item.ItemId, item.ItemFirstApplicationId, item.ItemType, item.ItemSecondApplicationId);
							else
								lvItem.SubItems.Add(item.ItemName);
							break;
						}
						case "Description":
						{
							if (lvItem == null)
								lvItem = new MetaDataListViewItem(item.ItemDescription, item.ItemId, item.ItemFirstApplicationId, item.ItemType, item.ItemSecondApplicationId);
							else
								lvItem.SubItems.Add(item.ItemDescription);
							break;
						}
						case "Date":
						{
							string itemDate = item.ItemDate.ToShortDateString() + " " + item.ItemDate.ToShortTimeString();

							// Dates outside 1901 to 2050 are shown blank; DateTime.MinValue, for
							// example, has year 1. DateFilter then treats a blank date as
							// unparseable.
							if (item.ItemDate.Year > 2050 || item.ItemDate.Year < 1901)
							{
								itemDate = "";
							}

							if (lvItem == null)
								lvItem = new MetaDataListViewItem(itemDate, item.ItemId, item.ItemFirstApplicationId, item.ItemType, item.ItemSecondApplicationId);
							else
								lvItem.SubItems.Add(itemDate);
							break;
						}
						case "Size":
						{
							// The size is divided by 1024 to give kilobytes. A positive size that
							// comes out as zero is shown as 1 KB. Zero or negative sizes leave the
							// cell empty. Math.Round on a decimal rounds halves to the even digit.
							decimal tempNum = (decimal)(item.ItemNumeric/1024);
							if (tempNum == 0 && item.ItemNumeric > 0)
								tempNum = 1;
							if (tempNum > 0)
								lvItem.SubItems.Add(Convert.ToString(Math.Round(tempNum,0)) + " KB");
							else
								lvItem.SubItems.Add("");
							break;
						}
					}
				}

				if (lvItem != null)
				{
					//get the image index
					int imageIndex = 0;
					// For FILE and URL rows the description holds the path or address. It is
					// copied into FirstApplicationID, which IsListViewItemInType later reads to
					// find the extension.
					if (item.ItemType.Equals("FILE") || item.ItemType.Equals("URL"))
					{
						//(if file in first application id)
						lvItem.FirstApplicationID = item.ItemDescription;
						//get the item's image
						if (item.ItemDescription.StartsWith("http://"))
							imageIndex = b.GetImageIndex(".url", item.ItemDescription);
						else
							imageIndex = b.GetImageIndex(Path.GetExtension(item.ItemDescription), item.ItemDescription);
					}
					else if (item.ItemType.Equals("Outlook Attachment"))
					{
						string name = item.ItemName;
						string ext = null;
						try
						{
							// If Path.GetExtension throws, the extension is cut from the last dot.
							// A name with no dot then makes Substring(-1) throw, and the outer
							// catch logs and rethrows that exception.
							ext = Path.GetExtension(name);
						}
						catch
						{
							ext = name.Substring(name.LastIndexOf("."));
						}

						imageIndex = b.GetImageIndex(ext, item.ItemName);
					}
					else
					{
						// Other item kinds pass their ItemType string as the icon key.
						imageIndex = b.GetImageIndex(item.ItemType, item.ItemName);
					}

					lvItem.ImageIndex = imageIndex;
					return lvItem;
				}
				else
					return null;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating list view data item", ex);
				// The bare throw rethrows the original exception with its stack trace unchanged.
				throw;
			}
		}

		/// <summary>
		/// Deletes items from the list view
		/// </summary>
		public override void DeleteListViewItems()
		{
			try
			{
				// Both "apply to all" flags are cleared so answers from an earlier batch do not
				// carry over.
				unSubscribeAll = false;
				deleteAll = false;
				//delete name keys for all items selected
				//ask the user if they are sure if there are files in the list
				switch (this.currentNode.nodeType)
				{
					case MetaDataFolderType.Outlook_Calendar:
					case MetaDataFolderType.Outlook_Day:
					case MetaDataFolderType.Outlook_Month:
					case MetaDataFolderType.Outlook_Today:
					case MetaDataFolderType.Outlook_Year:
					case MetaDataFolderType.UserDefined:
					case MetaDataFolderType.MDAttr_Day:
					case MetaDataFolderType.MDAttr_Day_Attributes:
					case MetaDataFolderType.MDAttr_Day_Directory:
					case MetaDataFolderType.MDAttr_Month:
					case MetaDataFolderType.MDAttr_Month_Attributes:
					case MetaDataFolderType.MDAttr_Month_Directory:
					case MetaDataFolderType.MDAttr_Year:
					case MetaDataFolderType.MDAttr_Year_Attributes:
					case MetaDataFolderType.MDAttr_Year_Directory:
					case MetaDataFolderType.MDDate_LastMonth:
					case MetaDataFolderType.MDDate_LastWeek:
					case MetaDataFolderType.MDDate_ThisMonth:
					case MetaDataFolderType.MDDate_ThisWeek:
					case MetaDataFolderType.MDDate_Today:
					case MetaDataFolderType.MDDate_Yesterday:
					case MetaDataFolderType.MDFolder_Day_Attributes:
					case MetaDataFolderType.MDFolder_Month_Attributes:
					case MetaDataFolderType.MDFolder_Year_Attributes:
						// Date and calendar node types get a stronger warning and are followed
						// only by a REFRESHNODE message.
						if (MessageBox.Show("Deleting Calendar items permanently removes them from all Jalrolio folders. Are you sure you want to delete the selected item(s)?", "Warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
						{
							//delete selected items
							listCount = this.lView.SelectedItems.Count;
							// listCount falls by one after each row. A result of 2 means the user
							// chose Cancel in a news prompt, which ends the batch. Rows handled
							// before that stay deleted, and the refresh still runs.
							foreach (ListViewItem selectedItem in this.lView.SelectedItems)
							{
								int removeResults = RemoveListViewItem(selectedItem);
								listCount--;
								if (removeResults == 2)
									break;
							}

							UpdateCallerArgs ucArgs = new UpdateCallerArgs("REFRESHNODE", currentNode);
							OnUpdateCaller(ucArgs);
						}

						break;
					default:
						if (MessageBox.Show("Are you sure you want to delete the selected item(s)?", "Warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
						{
							//delete selected items
							listCount = this.lView.SelectedItems.Count;
							foreach (ListViewItem selectedItem in this.lView.SelectedItems)
							{
								int removeResults = RemoveListViewItem(selectedItem);
								listCount--;
								if (removeResults == 2)
									break;
							}

							// ENABLECHECKNEWS is sent after the batch. RemoveListViewItem may have
							// sent DISABLECHECKNEWS while removing news rows.
							UpdateCallerArgs ucArgs = new UpdateCallerArgs("ENABLECHECKNEWS", null);
							OnUpdateCaller(ucArgs);

							ucArgs = new UpdateCallerArgs("REFRESHNODE", currentNode);
							OnUpdateCaller(ucArgs);
						}
						break;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error deling list view items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Opens a selected ListViewItem
		/// </summary>
		/// <param name="lvItem"></param>
		protected override void OpenListViewItem(ListViewItem lvItem)
		{
			try
			{
				MetaDataListViewItem item = (MetaDataListViewItem)lvItem;
				string folderName = lvItem.Text;

				// The switch is on ImageIndex, so the ActItemTypes, OutlookItemTypes,
				// SimpleMapiItemType and MetaDataFolderDefault values serve as image indexes here.
				// The order of the cases matters only for the goto case below.
				switch (item.ImageIndex)
				{
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.CALL:
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.CONTACT:
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.GROUP:
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.MEETING:
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.NOTE:
					case (int)ActDatabaseLibraries.ActDatabase.ActItemTypes.TODO:
						//open in Act!
						ActListViewDataHandler.OpenMetaDataListViewItem(item);
						break;
					case (int)OutlookItemTypes.AppointmentItem:
					case (int)OutlookItemTypes.Contact:
					case (int)OutlookItemTypes.JournalItem:
					case (int)OutlookItemTypes.MailItem:
					case (int)OutlookItemTypes.NoteItem:
					case (int)OutlookItemTypes.TaskItem:
                        //open in outlook
                        if (item.Text.Equals("Contacts") ||
                            item.Text.Equals("Calendar") ||
                            item.Text.Equals("Outlook Calendar") ||
                            item.Text.Equals("Tasks") ||
                            item.Text.Equals("Journal"))
                        {
                            //open as folder
                            goto case (int)MetaDataFolderDefault.APP;
                        }
                        else
                        {
                            // When the item cannot be opened, the user may delete it. Its UniqueId
                            // is then passed to db.DeleteItemFromDatabase, and the row is removed
                            // from the view.
                            if (!OutlookListViewDataHandler.OpenMetaDataListViewItem(item))
                            {
                                DialogResult result = MessageBox.Show("Could not find the item \"" + item.Text + "\" in Outlook. Would you like to delete this item from Jalrolio?", "Could not find item", MessageBoxButtons.YesNo);
                                if (result == DialogResult.Yes)
                                {
                                    this.db.DeleteItemFromDatabase(item.UniqueId);
                                    item.Remove();
                                }
                            }
                        }
						break;
					case (int)SimpleMapiItemType.MapiAddressEntry:
					case (int)SimpleMapiItemType.MapiFile:
					case (int)SimpleMapiItemType.MapiMessage:						
					case (int)SimpleMapiItemType.MapiRecipient:
					case (int)SimpleMapiItemType.MapiSender:					
						SimpleMapiListViewHandler.OpenMetaDataListViewItem(this.lView.Handle, item);
						break;
					case (int)MetaDataFolderDefault.APP:
					case (int)MetaDataFolderDefault.ATTR:
					case (int)MetaDataFolderDefault.DATA_SOURCES:
					case (int)MetaDataFolderDefault.DATABASES:
					case (int)MetaDataFolderDefault.DATABASE_TABLE:
					case (int)MetaDataFolderDefault.FILE:
					case (int)MetaDataFolderDefault.MD_SERVICES:
					case (int)MetaDataFolderDefault.MD_SOURCES:
					case (int)MetaDataFolderDefault.METADATA:
					case (int)MetaDataFolderDefault.METADATA_RULE:
					case (int)MetaDataFolderDefault.OUTLOOK_FOLDERS:
					case (int)MetaDataFolderDefault.OUTLOOK_MAIL_FOLDER:
					case (int)MetaDataFolderDefault.RULE_SERVER:
					case (int)MetaDataFolderDefault.SUB_DATA_SOURCES:
					case (int)MetaDataFolderDefault.SUB_RULE_SERVER:
					case (int)MetaDataFolderDefault.URL:
					case (int)MetaDataFolderDefault.URL_LINK:
					case (int)MetaDataFolderDefault.URL_RULE:
					case (int)MetaDataFolderDefault.WEBSERVICE:

						//folder
						ExplorerNode tNode = this.currentNode;
						// Expands the current tree node, finds the first child whose Text equals
						// the row's text, and asks the host to select and expand it. If no child
						// matches, the loop ends with selectedIndex equal to Nodes.Count. The
						// lookup then throws, and the inner catch logs it without rethrowing.
						if (tNode != null)
						{
							try
							{
								tNode.Expand();

								if (tNode.Nodes.Count > 0)
								{
									int selectedIndex = 0;
									for (selectedIndex = 0; selectedIndex < tNode.Nodes.Count; selectedIndex++)
									{
										if (tNode.Nodes[selectedIndex].Text.Equals(folderName))
											break;
									}

									ExplorerNode newNode = (ExplorerNode)tNode.Nodes[selectedIndex];
									UpdateCallerArgs ucArgs = new UpdateCallerArgs("SELECTANDEXPANDNODE", newNode);
									OnUpdateCaller(ucArgs);						
								}
							}
							catch (Exception ex)
							{
								ExceptionHandler.HandleMethodException("Error opening folder item", ex);
							}
						}

						break;
					default:
						// Rows not matched by image index are routed by ItemType. Attachments open
						// through the Outlook handler. Folders and drives are found among the
						// current node's children. Anything else opens as a file.
						if (item.ItemType.Equals("Outlook Attachment"))
						{
							OutlookListViewDataHandler.OpenMetaDataListViewItem(item);
						}
						else if (item.ItemType.StartsWith("MDFolder_") || item.ItemType.Equals("OS_Drive"))
						{
							//folder
							ExplorerNode node = this.currentNode;
							if (node != null)
							{
								try
								{
									node.Expand();

									if (node.Nodes.Count > 0)
									{
										int selectedIndex = 0;
										for (selectedIndex = 0; selectedIndex < node.Nodes.Count; selectedIndex++)
										{
											if (node.Nodes[selectedIndex].Text.Equals(folderName))
												break;
										}

										ExplorerNode newNode = (ExplorerNode)node.Nodes[selectedIndex];
										UpdateCallerArgs ucArgs = new UpdateCallerArgs("SELECTANDEXPANDNODE", newNode);
										OnUpdateCaller(ucArgs);						
									}
								}
								catch (Exception ex)
								{
									ExceptionHandler.HandleMethodException("Error opening folder item", ex);
								}
							}
						}
						else
						{
							//file or default data item
							FileListViewDataHandler.OpenMetaDataListViewItem(item);
						}
						break;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error opening list view item", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Removes selected item from database
		/// </summary>
		/// <param name="selectedItem"></param>
		public override int RemoveListViewItem(System.Windows.Forms.ListViewItem selectedItem)
		{
			int display = 0;
			try
			{
				switch (this.currentNode.nodeType)
				{
					case MetaDataFolderType.Outlook_Calendar:
					case MetaDataFolderType.Outlook_Day:
					case MetaDataFolderType.Outlook_Month:
					case MetaDataFolderType.Outlook_Today:
					case MetaDataFolderType.Outlook_Year:
					case MetaDataFolderType.UserDefined:
					case MetaDataFolderType.MDAttr_Day:
					case MetaDataFolderType.MDAttr_Day_Attributes:
					case MetaDataFolderType.MDAttr_Day_Directory:
					case MetaDataFolderType.MDAttr_Month:
					case MetaDataFolderType.MDAttr_Month_Attributes:
					case MetaDataFolderType.MDAttr_Month_Directory:
					case MetaDataFolderType.MDAttr_Year:
					case MetaDataFolderType.MDAttr_Year_Attributes:
					case MetaDataFolderType.MDAttr_Year_Directory:
					case MetaDataFolderType.MDDate_LastMonth:
					case MetaDataFolderType.MDDate_LastWeek:
					case MetaDataFolderType.MDDate_ThisMonth:
					case MetaDataFolderType.MDDate_ThisWeek:
					case MetaDataFolderType.MDDate_Today:
					case MetaDataFolderType.MDDate_Yesterday:
					case MetaDataFolderType.MDFolder_Day_Attributes:
					case MetaDataFolderType.MDFolder_Month_Attributes:
					case MetaDataFolderType.MDFolder_Year_Attributes:
						// For date and calendar node types, the row's UniqueId is passed to
						// db.DeleteItemFromDatabase. The row itself is not removed from lView in
						// this branch.
						ListViewDataItem lvItem = (ListViewDataItem)selectedItem;
						this.db.DeleteItemFromDatabase(lvItem.UniqueId);
						break;
					default:
						// Rows are matched by the full name of their runtime class. Any other
						// class skips the database work but is still removed from the view at the
						// end.
						string itemClass = selectedItem.GetType().ToString();
						switch (itemClass)
						{
							case "MetaDataForms.FileListViewItem":
								FileListViewItem fItem = (FileListViewItem)selectedItem;
								// Image indexes 0 and 1 mark folder rows. A folder loses its link
								// to currentNode, and any other file row goes through
								// MoveItemUpIndex instead.
								if (fItem.ImageIndex == 0 || fItem.ImageIndex == 1)
								{
									//its a added folder
									string id = Guid.NewGuid().ToString();
									MetaDataFolderHierarchy folder = new MetaDataFolderHierarchy(id, this.currentNode.uniqueId, fItem.UniqueId);
									this.db.DeleteObject(folder);
								}
								else
								{
									//its a file
									string indexId = this.currentNode.indexId;
									string uniqueId = this.currentNode.uniqueId;
									this.db.MoveItemUpIndex(indexId, uniqueId, fItem.UniqueId);
								}
								break;
							case "MetaDataForms.OutlookListViewItem":
							{
								OutlookListViewItem oItem = (OutlookListViewItem)selectedItem;
								string tempId = Guid.NewGuid().ToString();
								MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, oItem.UniqueId);
								this.db.DeleteObject(dfolder);

								string indexId2 = this.currentNode.indexId;
								string uniqueId2 = this.currentNode.uniqueId;
								this.db.MoveItemUpIndex(indexId2, uniqueId2, oItem.UniqueId);
								break;
							}
							case "MetaDataForms.MetaDataListViewItem":
								MetaDataListViewItem mItem = (MetaDataListViewItem)selectedItem;

								// The inner switch picks what to undo from the row's ItemType
								// string. An ItemType not listed here changes nothing in the
								// database, but the row is still removed from the view.
								switch (mItem.ItemType)
								{
									case "Outlook_Mail_Sender":
									case "Outlook_MailItems":
									case "Outlook Attachment":
									case "Outlook_Notes":
									case "Outlook_Tasks":
									case "Outlook_Journals":
									case "Outlook_Inbox":
									case "Outlook_Contacts":
									{
										//folder or list item
										//remove from currentnode
										string indexId = this.currentNode.indexId;
										string uniqueId = this.currentNode.uniqueId;
										this.db.MoveItemUpIndex(indexId, uniqueId, mItem.UniqueId);

										//remove parent relationship to currentNode
										string tempId = Guid.NewGuid().ToString();
										MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
										this.db.DeleteObject(dfolder);
										break;
									}
									case "OS_Directory":
									case "OS_Drive":
									{
										string indexId = this.currentNode.indexId;
										string uniqueId = this.currentNode.uniqueId;
										this.db.MoveItemUpIndex(indexId, uniqueId, mItem.UniqueId);
										
										//remove parent relationship to currentNode
										string tempId = Guid.NewGuid().ToString();
										MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
										this.db.DeleteObject(dfolder);
										break;
									}
									case "MDAttr_Project":
									case "MDAttr_Project_Attributes":
									case "MDAttr_Project_Directory":
									case "MDAttr_Grouping":
									case "MDAttr_Grouping_Attributes":
									case "MDAttr_Grouping_Directory":
									{
										//remove parent relationship to currentNode
										string tempId = Guid.NewGuid().ToString();
										MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
										this.db.DeleteObject(dfolder);
										break;
									}
									case "MDAttr_Day":
									case "MDAttr_Day_Attributes":
									case "MDAttr_Day_Directory":
									case "MDAttr_Month":
									case "MDAttr_Month_Attributes":
									case "MDAttr_Month_Directory":
									case "MDAttr_Year":
									case "MDAttr_Year_Attributes":
									case "MDAttr_Year_Directory":
									case "MDDate_LastMonth":
									case "MDDate_LastWeek":
									case "MDDate_ThisMonth":
									case "MDDate_ThisWeek":
									case "MDDate_Today":
									case "MDDate_Yesterday":
									case "MDSpecial_Calendar":
									case "MDFolder_Day_Attributes":
									case "MDFolder_Month_Attributes":
									case "MDFolder_Year_Attributes":
									case "Outlook_Calendar":
									case "Outlook_Day":
									case "Outlook_Month":
									case "Outlook_Today":
									case "Outlook_Year":
									{
										// Date-style entries lose their link only when the current
										// node is a DateFolder.
										if (this.currentNode.nodeType == MetaDataFolderType.DateFolder)
										{
											//remove parent relationship to currentNode
											string tempId = Guid.NewGuid().ToString();
											MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
											this.db.DeleteObject(dfolder);
										}
										else
											display = 1;
										break;
									}
									case "MDAttr_News":
									case "MDAttr_News_Attributes":
									case "MDAttr_News_Directory":
									{
										// Outside the Companies and Contacts branches, a news row
										// is unsubscribed and/or purged according to the prompts.
										// Inside those branches, with a parent ExplorerNode, only
										// the search link is removed.
										if (this.currentNode != null && this.currentNode.FullPath != null && this.currentNode.FullPath.StartsWith("Jalrolio\\Companies") == false && this.currentNode.FullPath.StartsWith("Jalrolio\\Contacts") == false)
										{
											UpdateCallerArgs ucd = new UpdateCallerArgs("DISABLECHECKNEWS", null);
											OnUpdateCaller(ucd);

											//remove the news item
											DialogResult result = DialogResult.None;
											// The unsubscribe prompt appears only at a ROOT index.
											// Example: with 3 rows selected, the first row gets
											// the multi-item prompt; an OK answer sets
											// unSubscribeAll, and rows 2 and 3 are unsubscribed
											// without asking. The Yes/No/Cancel MessageBox never
											// returns OK.
											if (this.currentNode != null && this.currentNode.indexId.Equals("ROOT"))
											{
												if (!unSubscribeAll)
												{
													if (listCount > 1)
														result = MessageBoxForm.Show("Would you like to unsubscribe from " + mItem.Text + "?", "Delete News Site", MessageBoxIcon.Question );
													else
														result = MessageBox.Show("Would you like to unsubscribe from " + mItem.Text + "?", "Delete News Site", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question );
												}
                                        
												if (unSubscribeAll || result == System.Windows.Forms.DialogResult.Yes || result == DialogResult.OK)
												{
													// After an OK answer the flag is set, so later news items
													// in the same batch are unsubscribed without asking.
													if (result == DialogResult.OK)
														unSubscribeAll = true;
													RssScannerLibraries.RssWatcher.UnSubscribeToRssFeed( mItem.Text, mdPref );
												}
												else if (result == DialogResult.No)
												{
													//go to next item in list view
													display = 1;
												}
												else if (result == DialogResult.Cancel)
													return 2;
											
											}

											// The second prompt overwrites result. Once deleteAll
											// is set, the prompt is skipped and result keeps the
											// first prompt's answer.
											if (!deleteAll)
											{
												if (listCount > 1)
													result = MessageBoxForm.Show("Would you like to delete all the existing news items for " + mItem.Text + "?", "Delete News Site", MessageBoxIcon.Question );
												else
													result = MessageBox.Show("Would you like to delete all the existing news items for " + mItem.Text + "?", "Delete News Site", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question );
											}											

											// The attribute is looked up by the row's display text
											// before the answer is acted on. It is used on both
											// the purge path and the keep path.
											MetaDataAttr mdAttrToDelete = this.db.GetAttrByName(mItem.Text);
											if (deleteAll || result == System.Windows.Forms.DialogResult.Yes || result == DialogResult.OK)
											{
												// Purge path: every index item under the row's
												// UniqueApplicationId is deleted, followed by the
												// attribute.
												ArrayList items = this.db.GetAllIndexItems(mItem.UniqueApplicationId);
												if (items != null && items.Count > 0)
												{
													//delete each item
													this.db.DeleteObjects(items);
												}

												//get the attr and remove it
												if (mdAttrToDelete != null)
													this.db.DeleteAttr(mdAttrToDelete.AttrId);

												if (result == DialogResult.OK)
													deleteAll = true;
											}
											else if (result == DialogResult.Cancel)
												return 2;
											else
											{
												// Keep path, reached through No or with no prompt
												// shown: the attribute is kept but its type is
												// changed to SourceSite.
												if (mdAttrToDelete != null)
												{
													//update attr
													mdAttrToDelete.AttrType = MetaDataAttr.AttrTypes.SourceSite;
													this.db.UpdateObject(mdAttrToDelete);
												}
											}
											//remove parent relationship to currentNode
											if (currentNode != null)
											{
												string tempId = Guid.NewGuid().ToString();
												MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
												this.db.DeleteObject(dfolder);
											}
											
										}
										else if (currentNode != null && currentNode.Parent != null && currentNode.Parent.GetType().Equals(typeof(ExplorerNode)))
										{
											//remove search relationship
											ExplorerNode p = (ExplorerNode)currentNode.Parent;											
											db.RemoveAttrFromIndexesWithAttr(p.uniqueId, mItem.UniqueId);

											// When the current node has exactly one child, it is
											// also unlinked from its parent and removed from the
											// tree. The parent is reset so its children reload,
											// and it becomes currentNode.
											if (currentNode.Nodes.Count == 1)
											{
												//delete relationship
												string tempId = Guid.NewGuid().ToString();
												MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, p.uniqueId, currentNode.uniqueId);
												this.db.DeleteObject(dfolder);

												//remove node
												currentNode.Remove();
												p.currentState = ExplorerNode.NodeState.NONE;
												p.Nodes.Clear();
												currentNode = p;
											}
										}
										break;
									}								
									case "MDAttr_EmailAddress":
									case "MDAttr_EmailAddress_Attributes":
									case "MDAttr_EmailAddress_Directory":
									case "MDAttr_Website":
									case "MDAttr_Website_Attributes":
									case "MDAttr_Website_Directory":
									case "MDAttr_Application":
									case "MDAttr_Application_Attributes":
									case "MDAttr_Application_Directory":
									case "MDAttr_Directory":
									case "MDAttr_Directory_Attributes":
									case "MDAttr_Directory_Directory":
									{
										//delete attr
										if (this.currentNode != null && this.currentNode.FullPath != null && this.currentNode.FullPath.StartsWith("Jalrolio\\Companies") == false && this.currentNode.FullPath.StartsWith("Jalrolio\\Contacts") == false)
										{
											// Outside Companies and Contacts, the attribute found
											// by the row's UniqueId is kept, with its type changed
											// to SourceSite, and then unlinked from the current
											// node.
											MetaDataAttr mdAttrToDelete = this.db.GetAttrById(mItem.UniqueId);
											//update attr
											mdAttrToDelete.AttrType = MetaDataAttr.AttrTypes.SourceSite;
											this.db.UpdateObject(mdAttrToDelete);
											//remove parent relationship to currentNode
											if (currentNode != null)
											{
												string tempId = Guid.NewGuid().ToString();
												MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
												this.db.DeleteObject(dfolder);
											}
										}
										else if (currentNode != null && currentNode.Parent != null && currentNode.Parent.GetType().Equals(typeof(ExplorerNode)))
										{
											//remove search relationship
											ExplorerNode p = (ExplorerNode)currentNode.Parent;											
											db.RemoveAttrFromIndexesWithAttr(mItem.UniqueId, p.uniqueId);

											if (currentNode.Nodes.Count == 1)
											{
												//delete relationship
												string tempId = Guid.NewGuid().ToString();
												MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, p.uniqueId, currentNode.uniqueId);
												this.db.DeleteObject(dfolder);

												//remove node
												currentNode.Remove();
												p.currentState = ExplorerNode.NodeState.NONE;
												p.Nodes.Clear();
												currentNode = p;
											}
										}
										break;
									}
									case "MDAttr_Company":
									case "MDAttr_Company_Attributes":
									case "MDAttr_Company_Directory":
									{
										//delete folder
										string tempId = Guid.NewGuid().ToString();
										MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
										this.db.DeleteObject(dfolder);
										break;
									}
									case "MDAttr_Person":
									case "MDAttr_Person_Attributes":
									case "MDAttr_Person_Directory":
									{
										// The enum name of the current node type. Both branches
										// below make the same RemoveSubFolder call.
										string currentNodeContextDirectory = Enum.GetName(typeof(MetaDataFolderType), this.currentNode.nodeType) as string;

										if (currentNodeContextDirectory.EndsWith("_Directory") || currentNodeContextDirectory.EndsWith("_SubDirectories"))
										{
											//only delete the relationship
											this.db.RemoveSubFolder(this.currentNode.uniqueId, mItem.UniqueId);
										}
										else
											this.db.RemoveSubFolder(this.currentNode.uniqueId, mItem.UniqueId);

										break;
									}
									case "ACT! Call":
									case "ACT! Contact":
									case "ACT! Meeting":
									case "ACT! Note":
									case "ACT! To-Do":
									case "FILE":
									case "URL":
									case "Outlook Contact":
									case "Outlook Mail":
									case "News Update":
									{
										//remove from currentnode
										string indexId = this.currentNode.indexId;
										string uniqueId = this.currentNode.uniqueId;
										this.db.MoveItemUpIndex(indexId, uniqueId, mItem.UniqueId);

										//remove parent relationship to currentNode
										string tempId = Guid.NewGuid().ToString();
										MetaDataFolderHierarchy dfolder = new MetaDataFolderHierarchy(tempId, this.currentNode.uniqueId, mItem.UniqueId);
										this.db.DeleteObject(dfolder);

										break;
									}
								}
								break;
							default:
								break;
						}

						//remove the item from the view
						this.lView.Items.Remove(selectedItem);
						display = 0;
						break;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error removing list view item", ex);
				throw ex;
			}

			return display;
		}

		/// <summary>
		/// Adds the item list
		/// </summary>
		/// <param name="node"></param>
		/// <param name="includeAllItems"></param>
		private void AddItemList(ExplorerNode node, bool includeAllItems)
		{
			// The public entry point always clears the view. Only the recursive grouped load
			// passes false.
			AddItemList(node, includeAllItems, true);
		}

		/// <summary>
		/// Adds the item list
		/// </summary>
		/// <param name="node"></param>
		/// <param name="includeAllItems"></param>
        /// <param name="clearListView"></param>
		private void AddItemList(ExplorerNode node, bool includeAllItems, bool clearListView)
		{
			try
			{
				currentNode = node;

				//add items to cache table for quick access
				ArrayList items = new ArrayList();
				ArrayList types = new ArrayList();
				Hashtable actItems = new Hashtable();
				Hashtable outlookItems = new Hashtable();
				Hashtable officeItems = new Hashtable();
				CommonFileExtensions extensions = new CommonFileExtensions();

				if (this.mdPref == null)
					this.mdPref = MetaDataPref.GetMetaDataPref();
				// The return value is not used here. AddSubNodes uses it to decide whether to ask
				// for a repopulate.
				this.mdPref.RefreshIndex(node.indexId);

				//add additional items to the view based on the node type
				switch (node.nodeType)
				{
					case MetaDataFolderType.AllFiles:
						// AllFiles nodes list their search index items.
						items = db.GetSearchIndexItems(node.indexId);
						break;

					case MetaDataFolderType.CalendarDate:
					case MetaDataFolderType.MD_ATTR_INDEX:
						// Date-indexed nodes are sorted newest first, then by name.
						MetaDataItem.MetaDataItemSort sortDate = new MetaDataItem.MetaDataItemSort("ItemDate", "DESC");
						MetaDataItem.MetaDataItemSort sortName = new MetaDataItem.MetaDataItemSort("ItemName", "ASC");
						if (includeAllItems)
						{
							items = db.GetAllIndexItems(node.indexId, new MetaDataItem.MetaDataItemSort[]{sortDate, sortName});
						}
						else
						{
							items = db.GetIndexItems(node.indexId);
						}

						// When an include-all load finds nothing, a feed check runs for the node's
						// text and the query is repeated once.
						if (includeAllItems && items.Count == 0)
						{
							//scan the items for the selected date
							RssScannerLibraries.RssWatcher scanRss = new RssScannerLibraries.RssWatcher(db.Server, db.Database, db.DbType);
							scanRss.CheckNewsSite(node.Text);
							scanRss.Dispose();
							scanRss = null;
							items = db.GetAllIndexItems(node.indexId, new MetaDataItem.MetaDataItemSort[]{sortDate, sortName});
						}
						
						break;
					case MetaDataFolderType.AllIndexAttributes:
					case MetaDataFolderType.AllGroupings:
					case MetaDataFolderType.AllEmailAddresses:
					case MetaDataFolderType.AllCompanies:
					case MetaDataFolderType.AllContacts:
					case MetaDataFolderType.AllEvents:
						// Grouped node types in include-all mode clear the view once at the top
						// level, then load each sub-folder into the same view with clearListView
						// set to false. Both rows and type names accumulate, and groupHash drops
						// repeat ItemIds.
						if (includeAllItems)
						{
							//clear list view of default items and sub nodes
							if (clearListView)
							{
								this.listBoxArray.Clear();
								foreach (ListViewItem lv in new ArrayList(lView.Items))
									lv.Remove();
							}

							groupAdd = true;
							groupHash = new Hashtable();
							//add the nodes sub folders
							ArrayList subFolders = this.db.GetSubFolders(node.uniqueId);
							
							if (subFolders != null)
							{
								foreach (MetaDataFolder subFolder in subFolders)
								{
									//populate for each node
									ExplorerNode enTemp = new ExplorerNode(subFolder.FolderName, subFolder.FolderId, subFolder.IndexId, subFolder.FolderType, VirtualFolders.None);
									AddItemList(enTemp, includeAllItems, false);
								}
							}
							currentNode = node;

							//add the item list to the view
							items = db.GetIndexItems(node.indexId, true);//do not use GetAllIndexItems as this will pickup all folders
                            // groupAdd is reset before this node's own items are added, so those
                            // items skip the duplicate check. clearListView is set to false so the
                            // clear below keeps the rows already loaded.
                            groupAdd = false;
                            groupHash = null;
                            clearListView = false;
						}
						else
						{
							items = db.GetIndexItems(node.indexId, true);
						}

						break;
					case MetaDataFolderType.MDDate_Today:
						// Each fixed date range fills items through the ref parameter.
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.Today, ref items);
						break;
					case MetaDataFolderType.MDDate_Yesterday:
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.Yesterday, ref items);
						break;
					case MetaDataFolderType.MDDate_ThisWeek:
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.ThisWeek, ref items);
						break;
					case MetaDataFolderType.MDDate_LastWeek:
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.LastWeek, ref items);
						break;
					case MetaDataFolderType.MDDate_ThisMonth:
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.ThisMonth, ref items);
						break;
					case MetaDataFolderType.MDDate_LastMonth:
						db.GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes.LastMonth, ref items);
						break;
					case MetaDataFolderType.MDFolder_Application_Attributes:
						//get all files with the extensions of the file group
						CommonFileExtensions groupExtensions = new CommonFileExtensions();
						// The node's indexId is used as a file-group name. All FILE items with
						// that group's extensions are listed. allFilesAdded is set, so AddSubNodes
						// skips the populate request and DragDrop refreshes in include-all mode.
						Hashtable groupExtensionTable = groupExtensions.GetExtensionsFromGroupNames(new string[] { node.indexId });
						node.allFilesAdded = true;
						items = db.GetAllItemsFromTypes("FILE", groupExtensionTable);
						break;
					case MetaDataFolderType.UserDefined:
					case MetaDataFolderType.MDSpecial_Calendar:
					case MetaDataFolderType.MDFolder_ScannedContent:
					case MetaDataFolderType.MDFolder_Contacts:
					case MetaDataFolderType.MDFolder_Companies:
					case MetaDataFolderType.MDFolder_EmailAddresses:
					case MetaDataFolderType.MDFolder_Groupings:
					case MetaDataFolderType.MDFolder_NewsSites:
					case MetaDataFolderType.MDFolder_Day_Attributes:
					case MetaDataFolderType.MDFolder_Month_Attributes:
					case MetaDataFolderType.MDFolder_Year_Attributes:
					case MetaDataFolderType.MDFolder_Projects:
					case MetaDataFolderType.MDFolder_WebSites:
						switch (node.Text)
						{
							case "Calendar":
							case "Scanned Content":
							case "Contacts":
							case "Companies":
							case "Email Addresses":
							case "Groupings":
							case "News Sites":
							case "Projects":
								// These named top folders show no items at the ROOT index, so
								// items stays an empty list.
								if (node.indexId.Equals("ROOT"))	//dont want to see files in top level
									break;

								if (includeAllItems)
									items = this.db.GetAllIndexItems(node.indexId);
								else
									items = this.db.GetIndexItems(node.indexId);

								break;
							case "Web Sites":
								if (node.indexId.Equals("ROOT"))	//dont want to see files in top level
									break;

								// In include-all mode, Web Sites lists only URL objects.
								if (includeAllItems)
									items = this.db.GetAllIndexItemsByObjectType(node.indexId, "URL", null);
								else
									items = this.db.GetIndexItems(node.indexId);
								break;
							default: //else, get all items
								if (includeAllItems)
									items = this.db.GetAllIndexItems(node.indexId);
								else
									items = this.db.GetIndexItems(node.indexId);
								break;
						}
						break;
					default:
						if (includeAllItems)
							items = this.db.GetAllIndexItems(node.indexId);
						else
							items = this.db.GetIndexItems(node.indexId);
						break;
				}

                //clear default items and subnodes
                if (clearListView)
                {
                    // The clear runs after the query, so the old rows stay visible while the query
                    // runs. Errors from the clear are ignored.
                    try
                    {
                        listBoxArray.Clear();
                        lView.Items.Clear();
                    }
                    catch { }
                }

				//get item types
				ArrayList typeCache = new ArrayList();
				// The three lookup sets are loaded only when there is something to classify.
				if (items.Count > 0)
				{
					extensions.GetActItemTypes(actItems);
					extensions.GetOutlookItemTypes(outlookItems);
					extensions.GetMicrosoftOfficeExtensions(officeItems);
				}

				//add the item to the system
				for (int i = 0; i < items.Count; i++)
				{
					MetaDataItem mdItem = (MetaDataItem)items[i];
					//if group add, we must check to make sure we do not have a duplicate node item
					if (groupAdd && groupHash != null)
					{
						// In grouped mode, items with a null ItemId are skipped entirely.
						if (mdItem.ItemId != null && !groupHash.Contains(mdItem.ItemId))
						{
							groupHash.Add(mdItem.ItemId, null);
							//add the item to the list view
							AddListViewItem(mdItem);
						}
					}
					else
					{
						//add the item to the list view
						AddListViewItem(mdItem);
					}

					// Check types of items
					string t = mdItem.ItemType;
					// FILE items are grouped by the text from the last dot of the description. For
					// example, "C:\docs\report.DOCX" gives ".DOCX", which adds "All Office
					// Documents" if it is in the Office set and adds its friendly name to
					// typeCache. With no dot, "Unknown" is used.
					if (t.Equals("FILE"))
					{
						if (typeCache == null)
							typeCache = new ArrayList();

						string desc = mdItem.ItemDescription;
						int ind = desc.LastIndexOf('.');
						string tExt = null;
						
						if (ind > -1)
							tExt = desc.Substring(ind);
						else
							tExt = "Unknown";

						if (officeItems.Contains(tExt.ToUpper()))
						{
							if (!listBoxArray.Contains("All Office Documents"))
								listBoxArray.Add("All Office Documents");
						}

						string tType = GetFileExtensionType(tExt);
						if (!typeCache.Contains(tType))
							typeCache.Add(tType);
					}
					else if (t.Equals("News Update"))
					{
						// News items add the "All News Sites" entry plus one "News: " entry for
						// each distinct ItemSecondApplicationId. IsListViewItemInType strips that
						// prefix again.
						if (!listBoxArray.Contains("All News Sites"))
							listBoxArray.Add("All News Sites");
						
						if (mdItem.ItemSecondApplicationId != null && !listBoxArray.Contains("News: " + mdItem.ItemSecondApplicationId))
							listBoxArray.Add("News: " + mdItem.ItemSecondApplicationId);
					}
					else if (t.Equals("URL"))
					{
						if (!listBoxArray.Contains("Web Sites"))
							listBoxArray.Add("Web Sites");
					}
					else if (outlookItems.Contains(t.ToUpper()) && !listBoxArray.Contains("All Outlook Items"))
					{
						listBoxArray.Add("All Outlook Items");
					}
					else if (actItems.Contains(t.ToUpper()) && !listBoxArray.Contains("All Act! Items"))
					{
						listBoxArray.Add("All Act! Items");
					}
					else
					{
						if (!types.Contains(t))
							types.Add(t);
					}
				}//end of for

				// Raw types are added sorted after the group entries, followed by the sorted
				// friendly file type names.
				types.Sort();
				for (int i=0; i < types.Count; i++)
				{
					string type = (string)types[i];                    
					if (!listBoxArray.Contains(type))
						listBoxArray.Add(type);
				}

				typeCache.Sort();
				for (int i=0; i < typeCache.Count; i++)
				{
					string type = (string)typeCache[i];                    
					if (!listBoxArray.Contains(type))
						listBoxArray.Add(type);
				}

				// Forces a collection of the generation that holds the item list.
				GC.Collect(GC.GetGeneration(items));
				items = null;
				types = null;
				actItems = null;
				outlookItems = null;
				officeItems = null;
				typeCache = null;
			}
			catch (System.IO.IOException ioex)
			{
                // Both catch blocks clear the grouping state so a failed grouped load does not
                // leave duplicate filtering on. A "device is not ready" IOException is absorbed
                // without logging.
                groupAdd = false;
                groupHash = null;
				//not ready
				if (!ioex.Message.StartsWith("The device is not ready."))
				{
					ExceptionHandler.HandleMethodException("IO Error adding item list", ioex);
					throw ioex;
				}
			}
			catch (Exception ex)
			{
                groupAdd = false;
                groupHash = null;
				ExceptionHandler.HandleMethodException("Error adding item list", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Adds the sub nodes as items 
		/// </summary>
		/// <param name="node"></param>
		private void AddSubNodes(ExplorerNode node)
		{
			try
			{
				//clear the list view sorter first.
				this.lView.ListViewItemSorter = null;
				if (this.mdPref == null)
					this.mdPref = MetaDataPref.GetMetaDataPref();
                            
				// The host is asked to populate children when the node has none and is not in
				// all-files mode, or when its only child is the "$CHILD$" placeholder.
				if ((node.Nodes.Count == 0 && node.allFilesAdded == false) || (node.Nodes.Count == 1 && node.Nodes[0].Text.Equals("$CHILD$")))
				{
					this.mdPref.RefreshIndex(node.indexId);
					UpdateCallerArgs ucArgs = new UpdateCallerArgs("POPULATESUBNODES", node);
					OnUpdateCaller(ucArgs);
				}
                            
				// If the node still has no children and RefreshIndex reports true, the host is
				// asked once more.
				if (node.Nodes.Count == 0 && node.allFilesAdded == false && this.mdPref.RefreshIndex(node.indexId))
				{
					UpdateCallerArgs ucArgs = new UpdateCallerArgs("POPULATESUBNODES", node);
					OnUpdateCaller(ucArgs);
				}

				// Add sub nodes that are already there
				if (node.FirstNode != null)
				{
					// Each existing child folder becomes a row carrying its text, uniqueId,
					// indexId and the enum name of its node type. It keeps the tree node's image
					// index, which OpenListViewItem later dispatches on.
					for (ExplorerNode tempNode = (ExplorerNode)node.FirstNode; tempNode != null; tempNode = (ExplorerNode)tempNode.NextNode)
					{
						//add the item
						MetaDataListViewItem tempLV = null;
						foreach (ColumnHeader chItem in this.lView.Columns)
						{
							switch (chItem.Text)
							{
								case "Name":
								{
									if (tempLV == null)
									{
										string itemType = Enum.GetName(typeof(MetaDataFolderType), tempNode.nodeType);
										tempLV = new MetaDataListViewItem(tempNode.Text, tempNode.uniqueId, tempNode.indexId, itemType);
									}
									
									break;
								}
								case "Description":
								{
									if (tempLV == null)
									{
										string itemType = Enum.GetName(typeof(MetaDataFolderType), tempNode.nodeType);
										tempLV = new MetaDataListViewItem(tempNode.Text, tempNode.uniqueId, tempNode.indexId, itemType);
									}

									break;
								}
							}
						}
						tempLV.ImageIndex = tempNode.ImageIndex;

						lView.Items.Add(tempLV);
					}
				}
			}
			catch (IOException ioex)
			{
				if (!ioex.Message.StartsWith("The device is not ready."))
				{
					ExceptionHandler.HandleMethodException("Error adding sub nodes", ioex);
					throw ioex;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error adding sub nodes", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Adds the columns to the list view
		/// </summary>
		protected override void AddDefaultColumns()
		{
			try
			{
				// The base columns are added first. Each column added here is registered with a
				// type tag, which MetaListViewSorter receives through columnTypes, and with the
				// MetaDataItem property it shows.
				base.AddDefaultColumns();
				
				this.lView.Columns.Add("Name", 150, HorizontalAlignment.Left);
				this.columnTypes.Add(0,"STRING");
				this.columnMapping.Add(0,"ItemName");

				this.lView.Columns.Add("Description", 300, HorizontalAlignment.Left);
				this.columnTypes.Add(1,"STRING");
				this.columnMapping.Add(1,"ItemDescription");

				this.lView.Columns.Add("Date", 130, HorizontalAlignment.Left);
				this.columnTypes.Add(2,"DATETIME");
				this.columnMapping.Add(2,"ItemDate");

				this.lView.Columns.Add("Size", 60, HorizontalAlignment.Left);
				this.columnTypes.Add(3,"NUMERIC");
				this.columnMapping.Add(3,"ItemNumeric");
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Returns item's type name for the selected outlook item
		/// </summary>
		/// <param name="item"></param>
		/// <returns></returns>
		private string GetTypeFromImageIndex(OutlookListViewItem item)
		{
			try
			{
				// Maps an Outlook row's image index to a type label. All mail-like variants give
				// "Outlook MailItem", and unknown indexes give null.
				if (item == null)
					return null;

				switch (item.ImageIndex)
				{
					case (int)OutlookItemTypes.AppointmentItem:
						return ("Outlook Appt"); 
					case (int)OutlookItemTypes.Contact:
						return ("Outlook Contact");
					case (int)OutlookItemTypes.JournalItem:
						return ("Outlook Journal"); 
					case (int)OutlookItemTypes.MailItem: 
					case (int)OutlookItemTypes.FailedMessage:
					case (int)OutlookItemTypes.SentMessage:
					case (int)OutlookItemTypes.UnsentMessage:
					case (int)OutlookItemTypes.Message:
						return ("Outlook MailItem"); 
					case (int)OutlookItemTypes.NoteItem:						
						return ("Outlook Note"); 
					case (int)OutlookItemTypes.TaskItem:
						return ("Outlook Task"); 
					default: 
						return null;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting type from image index", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Adds an item to the list view
		/// </summary>
		/// <param name="item"></param>
		private void AddListViewItem(MetaDataItem item)
		{
			try
			{
				// CreateListViewDataItem returns null when none of the Name, Description or Date
				// columns exist. Such items are not added.
				ListViewDataItem lvItem = CreateListViewDataItem(item);
				if (lvItem != null)
					lView.Items.Add(lvItem);
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error adding task item to list view", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Check if the list view item is in the item type.
		/// </summary>
		/// <param name="mdItem"></param>
		/// <param name="itemType"></param>
		/// <returns></returns>
		private bool IsListViewItemInType(MetaDataListViewItem mdItem, string itemType, CommonFileExtensions mdItemTypes, Hashtable actItems, Hashtable outlookItems, Hashtable officeItems)
		{
			//pass in caches for quick look ups, these get populated if empty
			try
			{
				// The three cache tables are filled in place when empty, so repeated calls in one
				// filter pass reuse them. Blank, null or "All Types" always matches.
				if (mdItem == null)
					throw new ArgumentNullException("mdItem");

				if (itemType == null || itemType.Trim().Length == 0 || itemType.Equals("All Types"))
					return true;

				//check item
				string listViewItemType = mdItem.ItemType;

				if (mdItemTypes == null)
					mdItemTypes = new CommonFileExtensions();

				// Group entries are checked by set membership on the upper-cased ItemType or
				// extension.
				if (itemType.Equals("All Act! Items"))
				{
					if (actItems == null || actItems.Count == 0)
						mdItemTypes.GetActItemTypes(actItems);
						
                    if (!actItems.Contains(listViewItemType.ToUpper()))
						return false;
				}
				else if (itemType.Equals("All Outlook Items"))
				{
					if (outlookItems == null || outlookItems.Count == 0)
						mdItemTypes.GetOutlookItemTypes(outlookItems);

					if (!outlookItems.Contains(listViewItemType.ToUpper()))
						return false;
				}
				else if (itemType.Equals("All Office Documents"))
				{
					if (officeItems == null || officeItems.Count == 0)
						mdItemTypes.GetMicrosoftOfficeExtensions(officeItems);
						
					string desc = null;
					if (mdItem.ItemType.Equals("Outlook Attachment"))
					{
						// Attachments take their extension from the row text, and other rows from
						// FirstApplicationID. For FILE and URL rows, CreateListViewDataItem set
						// that field to the description.
						desc = mdItem.Text;
					}
					else
					{
						desc = mdItem.FirstApplicationID;
					}

					int ind = desc.LastIndexOf('.');
					string tExt = null;
						
					if (ind > -1)
						tExt = desc.Substring(ind);
					else
						tExt = "Unknown";						
					
					if (!officeItems.Contains(tExt.ToUpper()))
						return false;
				}
				else if (itemType.Equals("All News Sites"))
				{
					if (listViewItemType == null || !listViewItemType.Equals("News Update"))
						return false;
				}
				else if (itemType.Equals("Web Sites"))
				{
					if (!listViewItemType.Equals("URL"))
						return false;
				}
				else if (itemType.StartsWith("News: "))
				{
					// Example: "News: Daily" gives "Daily", which must equal the row's
					// SecondApplicationID. The row must also be a News Update.
					string news = itemType.Substring(6);
					if (!listViewItemType.Equals("News Update"))
						return false;

					if (mdItem.SecondApplicationID == null || !mdItem.SecondApplicationID.Equals(news))
						return false;
				}
				else if (!itemType.Equals("FILE") && !itemType.Equals("Outlook Attachment"))
				{
					if (listViewItemType.Equals("FILE") || listViewItemType.Equals("Outlook Attachment"))
					{
						string desc = null;
						if (listViewItemType.Equals("Outlook Attachment"))
						{
							desc = mdItem.Text;
						}
						else
						{
							desc = mdItem.FirstApplicationID;
						}

						int ind = desc.LastIndexOf('.');
						string tExt = null;
						
						if (ind > -1)
							tExt = desc.Substring(ind);
						else
							tExt = "Unknown";
						
						string tType = GetFileExtensionType(tExt);
						if (!tType.Equals(itemType))
							return false;
					}
					else
					{
						if (!listViewItemType.Equals(itemType))
							return false;
					}
				}
				else if (!listViewItemType.Equals(itemType))
				{
					return false;
				}
				return true;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error checking if list view item type is valid for item", ex);
				throw ex;
			}
		}
	}//end of class
}
