/*
 * Handles the events of a Windows Forms ListView that shows the contents of the selected explorer
 * tree node, and keeps the state shared by sorting, text filtering, drag and drop, clipboard copy
 * and paste, and the context menu. Every handler is virtual, and several do nothing in this class.
 * Edits are handed to a DragDropManager built in the constructor; after each edit the handler
 * raises UpdateCaller with a command string such as REFRESHNODE so the host can reload its tree.
 * Text filtering moves items between the view and two hidden-item buffers. Sorting installs a
 * MetaListViewSorter built from the shared columnSort and columnTypes collections, and most
 * methods log errors through ExceptionHandler and rethrow them.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;
using MetaDataControls;
using MetaDataServices;
using static MetaDataServices.MetaUtilityLibrary;

namespace MetaDataForms
{
    /// <summary>
    /// Class to handle all ListView events
    /// </summary>
    public class ListViewHandler
    {
        #region Events

        /// <summary>
        /// Raised through OnUpdateCaller with an UpdateCallerArgs that carries a command string and
        /// a payload; this class sends REFRESHNODE, GETNODEFROMHANDLE and GOTONODESHOWALL. For
        /// GETNODEFROMHANDLE the caller reads UpdateData back from the same args object after the
        /// event returns, so subscribers answer through that object.
        /// </summary>
        public event UpdateCallerHandler UpdateCaller;

        #endregion
		
        /***GENERAL VARIABLES***/
        #region public Variables
        protected ListView lView;
        /// <summary>
        /// Ordered list of MetaListViewColumnSort entries with the primary key first. ColumnClick
        /// inserts new keys at index 0, and both ColumnClick and ActiveFilter pass this list to a
        /// new MetaListViewSorter together with columnTypes.
        /// </summary>
        protected ArrayList columnSort;
        /// <summary>
        /// This class only creates and clears this table; it goes to every MetaListViewSorter
        /// alongside columnSort, and AddDefaultColumns clears it together with the view's columns.
        /// </summary>
        protected Hashtable columnTypes;
		/// <summary>
		/// Holds items that the widening branch of ActiveFilter set aside because they matched the
		/// text but not the type in sDDFilterType. ClearFilter empties it, and so does Refresh when
		/// the node changes.
		/// </summary>
		protected ArrayList lvItemBuffer;
		/// <summary>
		/// Items hidden by the text filter. It starts null and is created on first use in
		/// ActiveFilter; a longer filter text moves items into it, and a shorter one moves matching
		/// items back into the view.
		/// </summary>
		protected ArrayList lvAFBuffer;
		/// <summary>
		/// When true, clicking a column that is already sorted moves that key to the front of
		/// columnSort and keeps the others; when false, the same click leaves only the clicked
		/// column. A click on an unsorted column adds it to the front in either mode.
		/// </summary>
		protected bool bMultiSort = false;	
		protected Point mouseDownPoint;
        /// <summary>
        /// Upper-cased text of the last applied filter, or null when no filter is active.
        /// ActiveFilter compares each new text with this one by prefix to decide which list it has
        /// to search.
        /// </summary>
        protected string sFilterText = null;
        /// <summary>
        /// Type restriction set by Filter or DDFilterType. Null or the text "All Types" means no
        /// restriction in the widening branch of ActiveFilter.
        /// </summary>
        protected string sDDFilterType = null;
        /// <summary>
        /// Tree node whose contents the view shows. Refresh and the CurrentNode setter set it, and
        /// drops on empty space, pastes and deletes use it as their target.
        /// </summary>
        protected ExplorerNode currentNode;
        /// <summary>
        /// Cache from file extension to type text for GetExtensionType. Being static, it is shared
        /// by every instance, and each constructor replaces it with a new empty table.
        /// </summary>
        protected static System.Collections.Hashtable typeTable;
        protected MetaDatabase db;
        protected MetaDataRuleServer ruleServer;
        protected ListViewItem oldDragItem = null;
        /// <summary>
        /// Created in the constructor and cleared together with the columns in AddDefaultColumns.
        /// </summary>
        protected Hashtable columnMapping;
        /// <summary>
        /// Checked for null in the constructor and passed on to the DragDropManager.
        /// </summary>
        protected FileImageHandler imageHandler;
        /// <summary>The subclasses' name for imageHandler.</summary>
        protected FileImageHandler b
        {
            get { return imageHandler; }
            set { imageHandler = value; }
        }
        /// <summary>
        /// Receives every drop and paste request from this class and answers which drag types a
        /// node or item accepts; it is built with this handler as one of its arguments.
        /// </summary>
        protected DragDropManager dropManager;
        /// <summary>
        /// Set only by the constructor that takes a tooltip; it stays null when the other
        /// constructor is used.
        /// </summary>
        protected ToolTip listViewToolTip;
        /// <summary>
        /// Client coordinates of the last mouse press, stored by MouseDown and exposed through
        /// ContextMenuPosition.
        /// </summary>
        protected Point contextMenuPos;
        #endregion

        /***CONSTRUCTORS***/
        #region Constructors
		public ListViewHandler(ListView listView, ToolTip toolTip, MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler):this(listView, database, ruleserver, imageHandler)
		{
			// The chained constructor has already run every null check and built all state by this
			// point, so this body only stores the tooltip.
			try
			{
				listViewToolTip = toolTip;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error creating new list view handler with tooltip", err);
				throw(err);
			}
		}

		/// <summary>
		/// Checks the three service arguments before any field is set, so a failed check leaves no
		/// partly built handler; listView itself is not checked. Each failure is logged by
		/// HandleMethodException and then rethrown to the caller.
		/// </summary>
		public ListViewHandler(ListView listView, MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler)
		{
			try
			{
                if (database == null)
                {
                    throw new ArgumentNullException("database");
                }
                if (ruleserver == null)
                {
                    throw new ArgumentNullException("ruleserver");
                }
                if (imageHandler == null)
                {
                    throw new ArgumentNullException("imageHandler");
                }

                /**set global variables**/
                this.lView = listView;
                // Assigned before dropManager is built at the end of the constructor, because the
                // manager receives this.imageHandler.
                this.imageHandler = imageHandler;

                /**create variables**/
				columnSort = new ArrayList();
				columnTypes = new Hashtable();
				columnMapping = new Hashtable();
				lvItemBuffer = new ArrayList();
				// Replacing the static cache here discards the extension lookups cached by any
				// other instance.
				typeTable = new Hashtable();

                /**set variables**/
                db = database;
                ruleServer = ruleserver;

                // Built last, once db, ruleServer and imageHandler are set, because it takes all
                // three plus this handler.
                dropManager = new DragDropManager(db, ruleServer, this.imageHandler, this);

			}
            catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating list view handler", e);
				throw(e);
			}
		}
		#endregion

        /***PROPERTIES***/
        #region Properties
		public bool MutlipleSort
		{
			get
			{
				return bMultiSort;
			}
			set
			{
				bMultiSort = value;
			}
		}

        /// <summary>
        /// Unlike Refresh, the setter calls ClearFilter when the node changes, which empties both
        /// hidden-item buffers. If either the old or the new node is null the comparison is skipped
        /// and the filter stays as it was. Any exception in the setter is swallowed.
        /// </summary>
        public ExplorerNode CurrentNode
        {
            get
            {
                return currentNode;
            }
            set
            {
                try
                {
                    if ((value != null) && (currentNode != null))
                    {
                        ExplorerNode tempNode = (ExplorerNode)value;
                        // Nodes are compared by uniqueId rather than by reference, so selecting
                        // the same node again keeps the filter text and the buffers.
                        if (!(tempNode.uniqueId.Equals(currentNode.uniqueId)))
                        {
                            sFilterText = null;
                            ClearFilter();
                        }
                    }
                    currentNode = value;
                }
                catch { }
            }
        }

        /// <summary>
        /// Setting this does not filter anything; it only changes the prefix that the next
        /// ActiveFilter call compares the new text against.
        /// </summary>
        public string ActiveFilterText
        {
            get
            {
                return sFilterText;
            }
            set
            {
                sFilterText = value;
            }
        }

        /// <summary>
        /// Backs the same field that Filter sets; the value is read only by the widening branch of
        /// ActiveFilter.
        /// </summary>
        public string DDFilterType
        {
            get
            {
                return sDDFilterType;
            }
            set
            {
                sDDFilterType = value;
            }
        }

        public ListView CurrentListView
        {
            get
            {
                return lView;
            }
        }

        public Point ContextMenuPosition
        {
            get
            {
                return contextMenuPos;
            }
        }

        #endregion

        #region VIRTUAL METHODS
        /***GENERAL METHODS***/
        #region General Methods
        public virtual void Refresh(ExplorerNode nodeSelected)
		{
            // Delegates with includeSubItems false; the two-argument base version does not read
            // that flag.
            Refresh(nodeSelected, false);
		}

		/// <summary>
		/// When a different node is selected, clears the filter text and empties both buffers;
		/// unlike ClearFilter it does not go through the CurrentNode setter. The sorter is always
		/// removed, and currentNode always takes the new value, even when that value is null.
		/// </summary>
		public virtual void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
        {
            try
            {
                if (nodeSelected != null)
                {
                    if (currentNode != null)
                    {
                        if (!nodeSelected.uniqueId.Equals(currentNode.uniqueId))
                        {
                            sFilterText = null;
                            if (lvAFBuffer != null)
                            {
                                lvAFBuffer.Clear();
                            }
                            if (lvItemBuffer != null)
                            {
                                lvItemBuffer.Clear();
                            }
                        }
                    }
                }
                // Without a sorter the view is no longer kept ordered by MetaListViewSorter until
                // ColumnClick or ActiveFilter installs one again.
                lView.ListViewItemSorter = null;
                currentNode = nodeSelected;

            }
            catch (Exception e)
            {
                // Published straight to the exception manager here instead of going through
                // ExceptionHandler, then rethrown.
                Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(e);
                throw (e);
            }
        }

		/// <summary>
		/// Only records the type; nothing is filtered until the widening branch of ActiveFilter
		/// reads sDDFilterType.
		/// </summary>
		public virtual void Filter(string itemType)
		{
            sDDFilterType = itemType;
		}

		/// <summary>
		/// Filters the view by case-insensitive substring against each item's text and, for the
		/// file, metadata and mail item types, one extra subitem. It picks one of three branches by
		/// comparing the new text with sFilterText: text that starts with the old text only narrows
		/// the visible items, text that is a prefix of the old one only brings items back from
		/// lvAFBuffer, and any other text restores everything and filters from scratch. The count
		/// of items added back decides whether a sorter is installed at the end.
		/// </summary>
		public virtual void ActiveFilter(string filterText)
        {
            // Counts items added back to the view; only a positive count installs a sorter at the
            // end.
            int i = 0;
            string headerText = null;
            string detailText = null;
            string strFirstColumn = null;
            string type = null;
			// Cleared before any item is added or removed so the view does not re-sort while items
			// move; it is set again at the end only if something was added back.
			lView.ListViewItemSorter = null;
            try
            {
                if (filterText != null)
                {
                    // Upper-casing makes every comparison below case-insensitive, since item text
                    // and subitems are upper-cased too; sFilterText is stored in this same form.
                    filterText = filterText.ToUpper();
                }
                ListViewItem item;
                // If still filtering the results of the same search term, search only filtered items
                if (sFilterText != null && filterText.StartsWith(sFilterText) && lView.Items.Count > 0)
                {
                    if (lvAFBuffer == null)
                    {
                        lvAFBuffer = new ArrayList();
                    }
                    lView.BeginUpdate();
                    // An index loop is used because items are removed during the walk; each
                    // removal is followed by j-- so the item that slides into slot j is not
                    // skipped.
                    for (int j = 0; j < lView.Items.Count; j++)
                    {
                        item = lView.Items[j];
                        headerText = item.Text.ToUpper();
                        filterText = filterText.ToUpper();
                        // filter the display named "Text" (either folder or item name)
                        if (headerText.IndexOf(filterText) < 0)
                        {
                            // The item text did not match, so the extra subitem decides whether
                            // the item stays.
                            strFirstColumn = null;
                            // The exact runtime type name chooses which subitem holds the second
                            // value to search; an item of any other type is judged on its text
                            // alone and is hidden here.
                            type = ((object)item).GetType().ToString();
                            // if not found in the display header text, then check the attribute value (for MetaDataForms.ListView only)
                            if (type.Equals("MetaDataForms.FileListViewItem"))
                            {
                                try
                                {
                                    // The fifth subitem is used for file items; a missing subitem
                                    // throws, counts as empty, and so hides the item.
                                    strFirstColumn = item.SubItems[4].Text;
                                }
                                catch
                                {
                                    strFirstColumn = "";
                                }
                            }
                            else if (type.Equals("MetaDataForms.MetaDataListViewItem") || type.Equals("MetaDataForms.OutlookListViewItem"))
                            {
                                try
                                {
                                    // The second subitem is used for the metadata and mail item
                                    // types.
                                    strFirstColumn = item.SubItems[1].Text;
                                }
                                catch
                                {
                                    strFirstColumn = "";
                                }
                            }

                            // A blank second value cannot keep the item, so it is hidden just as
                            // in the else branch below.
                            if (strFirstColumn != null && strFirstColumn.Trim().Length > 0)
                            {
                                strFirstColumn = strFirstColumn.ToUpper();
                                if (strFirstColumn.IndexOf(filterText) < 0)
                                {
                                    // Hidden items go to lvAFBuffer so that a later, shorter text
                                    // can restore them.
                                    lvAFBuffer.Add(item);
                                    lView.Items.RemoveAt(j);
                                    j--;
                                }
                            }
                            else
                            {
                                lvAFBuffer.Add(item);
                                lView.Items.RemoveAt(j);
                                j--;
                            }
                        }
                    }
                    // Stored so the next call can compare prefixes against this text.
                    sFilterText = filterText;
                }
                // If we have backspaced on the search term, then search only the host list
                else if (sFilterText != null && sFilterText.StartsWith(filterText))
                {
                    // Widening: the new text is a prefix of the old one, so every visible item
                    // still matches and only hidden items need checking again. For example, going
                    // from "REP" back to "RE" rescans lvAFBuffer alone, and an empty new text
                    // lands here and brings back every buffered item that passes the type check.
                    string temp = null;
                    int lasti = 0;
                    string extType = null;
                    string nodeType = null;
                    if (lvAFBuffer == null)
                    {
                        lvAFBuffer = new ArrayList();
                    }
                    lView.BeginUpdate();
                    // Walks the buffer by index; a match is removed from it, and the j-- below
                    // makes the loop look at slot j again.
                    for (int j = 0; j < lvAFBuffer.Count; j++)
                    {
                        item = (ListViewItem)lvAFBuffer[j];
                        headerText = item.Text.ToUpper();
                        strFirstColumn = null;
                        type = ((object)item).GetType().ToString();
                        if (type == "MetaDataForms.FileListViewItem")
                        {
                            try
                            {
                                strFirstColumn = item.SubItems[4].Text;
                            }
                            catch
                            {
                                strFirstColumn = "";
                            }
                        }
                        else if (type == "MetaDataForms.MetaDataListViewItem" || type == "MetaDataForms.OutlookListViewItem")
                        {
                            try
                            {
                                strFirstColumn = item.SubItems[1].Text;
                            }
                            catch
                            {
                                strFirstColumn = "";
                            }
                        }
                        if (strFirstColumn == null)
                        {
                            strFirstColumn = "";
                        }
                        strFirstColumn = strFirstColumn.ToUpper();
                        filterText = filterText.ToUpper();
                        // The single | evaluates both tests; a match in either the text or the
                        // second value qualifies the item.
                        if (headerText.IndexOf(filterText) >= 0 | strFirstColumn.IndexOf(filterText) >= 0)
                        {
                            // With a type restriction set, a matching file or metadata item goes
                            // back to the view only if its type equals sDDFilterType. Otherwise it
                            // moves to lvItemBuffer and leaves both the view and lvAFBuffer.
                            if (sDDFilterType != "All Types" && sDDFilterType != null)
                            {
                                if (type == "MetaDataForms.FileListViewItem")
                                {
                                    FileListViewItem fileItem = (FileListViewItem)item;
                                    temp = fileItem.FilePath;
                                    // The extension is taken from the last dot and includes it, so
                                    // C:\docs\a.txt gives ".txt"; a path with no dot gets the type
                                    // "Unknown".
                                    lasti = temp.LastIndexOf('.');
                                    extType = null;
                                    if (lasti > -1)
                                    {
                                        extType = temp.Substring(lasti);
                                    }
                                    else
                                    {
                                        extType = "Unknown";
                                    }
                                    // GetExtensionType turns the extension into type text, which
                                    // is then compared with the restriction.
                                    nodeType = GetExtensionType(extType);
                                    if (nodeType == sDDFilterType)
                                    {
                                        lView.Items.Add(item);
                                        i++;
                                        lvAFBuffer.RemoveAt(j);
                                    }
                                    else
                                    {
                                        if (lvItemBuffer == null)
                                        {
                                            lvItemBuffer = new ArrayList();
                                        }
                                        lvItemBuffer.Add(item);
                                        lvAFBuffer.RemoveAt(j);
                                    }
                                }
                                else if (type == "MetaDataForms.MetaDataListViewItem")
                                {
                                    MetaDataListViewItem itemMd = (MetaDataListViewItem)item;
                                    if (itemMd.ItemType == sDDFilterType)
                                    {
                                        lView.Items.Add(item);
                                        i++;
                                        lvAFBuffer.RemoveAt(j);
                                    }
                                    else
                                    {
                                        if (lvItemBuffer == null)
                                        {
                                            lvItemBuffer = new ArrayList();
                                        }
                                        lvItemBuffer.Add(item);
                                        lvAFBuffer.RemoveAt(j);
                                    }
                                }

                            }
                            else
                            {
                                lView.Items.Add(item);
                                i++;
                                lvAFBuffer.RemoveAt(j);
                            }
                            // Steps back so the item that moved into slot j of lvAFBuffer is
                            // checked next.
                            j--;
                        }
                    }
                    sFilterText = filterText;
                }
                else if (lView.Items.Count > 0 || (lvAFBuffer != null && lvAFBuffer.Count > 0))
                {
                    // Fresh filter: either no filter was active or the new text shares no prefix
                    // with the old one. Every hidden item is put back first and the whole view is
                    // then filtered, so the result does not depend on earlier filters. When both
                    // the view and the buffer are empty, nothing runs and sFilterText keeps its
                    // old value.
                    if (lvAFBuffer == null)
                    {
                        lvAFBuffer = new ArrayList();
                    }
                    lView.BeginUpdate();
                    // Restored items count toward i, so a sorter is installed whenever anything
                    // came back.
                    for (int j = 0; j < lvAFBuffer.Count; j++)
                    {
                        lView.Items.Add((ListViewItem)lvAFBuffer[j]);
                        i++;
                    }
                    lvAFBuffer.Clear();
                    for (int j = 0; j < lView.Items.Count; j++)
                    {
                        item = lView.Items[j];
                        headerText = item.Text.ToUpper();
                        strFirstColumn = null;
                        type = ((object)item).GetType().ToString();
                        // Should only be done for MetaDataForms.ListView's
                        if (type == "MetaDataForms.FileListViewItem")
                        {
                            try
                            {
                                strFirstColumn = item.SubItems[4].Text;
                            }
                            catch
                            {
                                strFirstColumn = "";
                            }
                        }
                        else if (type == "MetaDataForms.MetaDataListViewItem" || type == "MetaDataForms.OutlookListViewItem")
                        {
                            try
                            {
                                strFirstColumn = item.SubItems[1].Text;
                            }
                            catch
                            {
                                strFirstColumn = "";
                            }
                        }
                        if (strFirstColumn == null)
                        {
                            strFirstColumn = "";
                        }
                        strFirstColumn = strFirstColumn.ToUpper();
                        filterText = filterText.ToUpper();
                        // Hidden only when neither the text nor the second value contains the
                        // filter; an empty filter string matches every item.
                        if (headerText.IndexOf(filterText) < 0 && strFirstColumn.IndexOf(filterText) < 0)
                        {
                            lvAFBuffer.Add(item);
                            lView.Items.RemoveAt(j);
                            j--;
                        }
                    }
                    sFilterText = filterText;
                }

                // Sort the list if we need to
                if (i > 0)
                {
                    // With no sort keys yet, column 0 ascending is added so the restored items
                    // have an order.
                    if (columnSort.Count <= 0)
                    {
                        columnSort.Insert(0, new MetaListViewColumnSort(0, SortOrder.Ascending));

                    }
                    // A new sorter is built from the current keys; assigning it to the view sorts
                    // the restored items in among the others.
                    MetaListViewSorter itemSorter = new MetaListViewSorter(this.columnSort, this.columnTypes);
                    lView.ListViewItemSorter = itemSorter;
                }
                // This pairs with the BeginUpdate in whichever branch ran. No branch runs when the
                // view and the hidden-item buffer are both empty and no earlier text applies.
                lView.EndUpdate();

            }
            catch (Exception err)
            {
                ExceptionHandler.HandleMethodException("Error filtering list view items", err);
                throw (err);
            }
        }

		/// <summary>
		/// Empties both buffers, dropping their items, but neither puts those items back in the
		/// view nor resets sFilterText; the CurrentNode setter resets the text itself before
		/// calling this.
		/// </summary>
		public virtual void ClearFilter()
		{
			if(lvItemBuffer != null)
			{
				lvItemBuffer.Clear();
			}
			if(lvAFBuffer != null)
			{
				lvAFBuffer.Clear();
			}

		}

		/// <summary>
		/// Does nothing in this class.
		/// </summary>
		public virtual void DateFilter(DateTime startDate, DateTime endDate, string filterText)
		{
		}
		
		/// <summary>
		/// The base list holds a single empty string, so it is never null or zero-length.
		/// </summary>
		public virtual string[] ReturnItemTypes()
		{
			string[] returnTypes = new string[1];
			returnTypes[0] = "";
			return returnTypes;
		}

		/// <summary>
		/// Returns the view's live selection collection rather than a copy, so it reflects later
		/// changes to the selection.
		/// </summary>
		public virtual ListView.SelectedListViewItemCollection GetSelectedItems()
		{
			try
			{
				return lView.SelectedItems;
			}
			catch(Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting selected list view items", error);
				throw(error);

			}

		}
        
		/// <summary>
		/// Returns 0 whenever it returns; failures are logged and rethrown instead of being
		/// reported through the result.
		/// </summary>
		public virtual int RemoveListViewItem(ListViewItem lvItem)
		{
			try
			{
				lView.Items.Remove(lvItem);
				return 0;
			}
			catch(Exception error)
			{
				ExceptionHandler.HandleMethodException("Error removing list view item", error);
				throw(error);
			}
		}

		/// <summary>
		/// Find list view item that has the proper unique id of passed in explorer node and removes it if in this list view
		/// </summary>
		/// <param name="eNode">the explorer node to remove</param>
		public virtual void RemoveTreeNodeItem(ExplorerNode eNode)
		{
			// Acts only when eNode's parent is exactly an ExplorerNode whose uniqueId equals the
			// current node's, that is when eNode is a direct child of the node the view shows. The
			// first item with the same UniqueId is then removed. currentNode must be set for the
			// comparison.
			try
			{
				if(eNode.Parent != null)
				{
					// only remove if in current node
					if(((object)eNode.Parent).GetType().Equals(typeof(ExplorerNode)))
					{
						ExplorerNode parentNode = (ExplorerNode)((object)eNode.Parent);
						if(parentNode.uniqueId.Equals(currentNode.uniqueId))
						{
							// The foreach cast expects every item to be a ListViewDataItem. The
							// break right after Remove also stops enumerating a collection that
							// has just changed.
							foreach(ListViewDataItem item in lView.Items)
							{
								if(item.UniqueId.Equals(eNode.uniqueId))
								{
									item.Remove();
									break;
								}
							}
						}
					}
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error removing list view item", err);
				throw(err);
			}

		}

		public virtual void AddSelectedItemsToWorkspace(ExplorerNode favNode)
		{
			// Hands each selected item to dropManager with favNode as target and the current node
			// as source, choosing the overload by exact runtime type; items of other types are
			// skipped. After the loop the host is told to refresh favNode, and the view switches
			// to favNode through Refresh.
			try
			{
				string currentText = null;
				foreach(ListViewDataItem objItem in lView.SelectedItems)
				{
				    // The switch uses the full type name, so subclasses of these four item types
				    // match no case and are skipped.
				    currentText = ((object)objItem).GetType().ToString();
					switch(currentText)
					{
						case "MetaDataForms.MetaDataListViewItem":
							MetaDataListViewItem item = (MetaDataListViewItem)((object)objItem);
							dropManager.DragDropListViewItem(favNode, currentNode, item);
							break;
						case "MetaDataForms.FileListViewItem":
							FileListViewItem fileItem = (FileListViewItem)((object)objItem);
							dropManager.DragDropListViewItem(favNode, currentNode, fileItem);
							break;
						case "MetaDataForms.OutlookListViewItem":
							OutlookListViewItem oItem = (OutlookListViewItem)objItem;
							dropManager.DragDropListViewItem(favNode, currentNode, oItem);
							break;
						case "MetaDataForms.SimpleMapiListViewItem":
							SimpleMapiListViewItem sItem = (SimpleMapiListViewItem)objItem;
							dropManager.DragDropListViewItem(favNode, currentNode, sItem);
							break;
					}
				}
				UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", favNode);
				OnUpdateCaller(args);
				// Refresh makes favNode the current node, so the view now points at the target
				// instead of the source.
				Refresh(favNode, favNode.allFilesAdded);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error adding selected items to favorites", err);
				throw(err);
			}
		}

		/// <summary>
		/// The base version builds nothing and returns null.
		/// </summary>
		public virtual ListViewDataItem CreateListViewDataItem(MetaDataItem item)
		{
			return null;
		}
        #endregion	

        /***DELEGATE EVENTS***/
        #region Event Handlers
        public virtual void ColumnClick(object sender, ColumnClickEventArgs e)
		{
			// Finds the clicked column's entry in columnSort; if more than one entry matched, the
			// last index wins.
			try
			{
				int sortIndex = -1;
				for(int i = 0; i < columnSort.Count; i++)
				{
					if(((MetaListViewColumnSort)columnSort[i]).ColumnIndex == e.Column)
					{
						sortIndex = i;
					}
				}
				// this column is already sorted
				if(sortIndex >= 0)
				{
					// Cycles the order: None becomes Ascending, Ascending becomes Descending, and
					// Descending becomes Ascending again. For example, clicking an ascending
					// column twice gives Descending and then Ascending.
					MetaListViewColumnSort cSort = (MetaListViewColumnSort)columnSort[sortIndex];
					SortOrder newSort = cSort.ColumnSort;
					if(newSort == SortOrder.None)
					{
						newSort = SortOrder.Ascending;
					}
					else if(newSort == SortOrder.Ascending)
					{
						newSort = SortOrder.Descending;
					}
					else 
					{
						newSort = SortOrder.Ascending;
					}
					// Multi-sort keeps the other keys and moves this column to the front as
					// primary; single sort drops every other key.
					if(bMultiSort)
					{
						columnSort.RemoveAt(sortIndex);
						columnSort.Insert(0, new MetaListViewColumnSort(e.Column, newSort));

					}
					else
					{
						columnSort.Clear();
						columnSort.Insert(0, new MetaListViewColumnSort(e.Column, newSort));
					}

				}
				// this column is not sorted
				else
				{
					// A new column becomes the primary ascending key and earlier keys stay behind
					// it even in single-sort mode. For example, clicking column 2 and then column
					// 3 gives [3 asc, 2 asc], and a further click on column 3 without multi-sort
					// leaves [3 desc].
					columnSort.Insert(0, new MetaListViewColumnSort(e.Column, SortOrder.Ascending));
				}
				// A new sorter is built on every click, and assigning it sorts the view again.
				MetaListViewSorter itemSorter = new MetaListViewSorter(this.columnSort, this.columnTypes);
				lView.ListViewItemSorter = itemSorter;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing column click", err);
				throw(err);
			}
		}
		
		public virtual void DoubleClick(object sender, EventArgs e)
		{
			try
			{
				// Uses the first selected item. With no selection the index throws, the cursor is
				// reset in the catch, and the error is logged and rethrown.
				Cursor.Current = Cursors.WaitCursor;
				ListView myView = (ListView)sender;
				ListViewItem lvItem = (ListViewItem)myView.SelectedItems[0];

				// open or do whatever with the item clicked
				// used for remote items and local stuff
				OpenListViewItem(lvItem);
				// Restores the cursor after OpenListViewItem, which does nothing in this class.
				Cursor.Current = Cursors.Default;
			}

			catch(Exception err)
			{
				Cursor.Current = Cursors.Default;
				ExceptionHandler.HandleMethodException("Error processing double click on listview", err);
				throw(err);
			}

		}		
		
		public virtual void MouseDown(object sender, MouseEventArgs e)
		{
			// Stores the event's client coordinates for ContextMenuPosition. PopulateContextMenu
			// hit-tests with Cursor.Position instead of this value.
			contextMenuPos = new Point(e.X, e.Y);
		}

		public virtual void MouseUp(object sender, MouseEventArgs e)
		{
		}

		/// <summary>
		/// Defalut drag drop handling
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		public virtual void DragDrop(object sender, DragEventArgs e)
		{
			// Dispatches on the dragged format: a list view selection, an explorer tree node, or a
			// collection of search result rows. In each case a drop on an item targets the direct
			// child of the current node whose uniqueId matches the item, and a drop on empty space
			// targets the current node. The host is then asked to refresh the current node.
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				// Clears the highlight that DragOver put on the last hovered item.
				if(oldDragItem != null)
				{
					oldDragItem.Selected = false;
				}
				if(e.Effect != DragDropEffects.None)
				{
					// Default target for drops on empty space, and the node named in the refresh
					// event below.
					ExplorerNode favNode = currentNode;
					// drop of list view selection in different list
					// need to link
					if(e.Data.GetDataPresent(typeof(ListViewSelectedClipboardCollection)))
					{
						Cursor.Current = Cursors.WaitCursor;
						ListViewSelectedClipboardCollection selectionTable = (ListViewSelectedClipboardCollection)e.Data.GetData(typeof(ListViewSelectedClipboardCollection));
						if(selectionTable.ListViewItems != null)
						{
							// drop is on item, determine drop tree node info
							Point dragPoint = lView.PointToClient(new Point(e.X, e.Y));
							// The event's screen coordinates are turned into client coordinates
							// before the hit test, and the hit item is cast to ListViewDataItem.
							ListViewDataItem dropItem = (ListViewDataItem)lView.GetItemAt(dragPoint.X, dragPoint.Y);
							if(dropItem != null)
							{
								// loop through subnodes to find tree node destination
								ExplorerNode fNode = null;
								// Only ExplorerNode children are compared. fNode is reset to null
								// after each miss, so it is null when no child matches.
								foreach(System.Windows.Forms.TreeNode tNode in favNode.Nodes)
								{
									// should only include explorer nodes
									if(((object)tNode).GetType().Equals(typeof(ExplorerNode)))
									{
										fNode = (ExplorerNode)((object)tNode);
										if(fNode.uniqueId.Equals(dropItem.UniqueId))
										{
											break;
										}
										fNode = null;
									}
								}
								// if found tree node, add to it
								// otherwise, default to same logic as with copy paste operations
								if(fNode != null)
								{
									// When no child node matches the item, nothing is added, but
									// the refresh below still runs.
									dropManager.DragDropListViewItems(fNode, selectionTable.CurrentTreeNode, selectionTable.ListViewItems);
								}
							}
							else
							{
								dropManager.DragDropListViewItems(favNode, selectionTable.CurrentTreeNode, selectionTable.ListViewItems);
							}

						}
						Cursor.Current = Cursors.Default;
						UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", favNode);
						OnUpdateCaller(args);
					}
					// dragging a node
					else if(e.Data.GetDataPresent(typeof(ExplorerNode)))
					{
						// The dragged node goes into the matched child or into the current node
						// through DragDropTreeNode. This is the only branch that also calls
						// Refresh.
						ExplorerNode fNode = (ExplorerNode)e.Data.GetData(typeof(ExplorerNode));
						Point dragPoint = lView.PointToClient(new Point(e.X, e.Y));
						ListViewDataItem dropItem = (ListViewDataItem)lView.GetItemAt(dragPoint.X, dragPoint.Y);
						if(dropItem != null)
						{
							// loop through subnodes to find tree node destination
							ExplorerNode tempNode = null;
							foreach(System.Windows.Forms.TreeNode tNode in favNode.Nodes)
							{
								// should only include explorer nodes
								if(((object)tNode).GetType().Equals(typeof(ExplorerNode)))
								{
									tempNode = (ExplorerNode)((object)tNode);
									if(tempNode.uniqueId.Equals(dropItem.UniqueId))
									{
										break;
									}
									tempNode = null;
								}
							}
							// if found tree node, add to it
							// otherwise, default to same logic as treeview logic
							if(tempNode != null)
							{
								dropManager.DragDropTreeNode(tempNode, fNode);
							}
						}
						else
						{
							dropManager.DragDropTreeNode(favNode, fNode);
						}
						UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", favNode);
						OnUpdateCaller(args);
						// currentNode must be non-null here, because allFilesAdded is read from
						// it.
						Refresh(currentNode, currentNode.allFilesAdded);
					}
					else if(e.Data.GetDataPresent(typeof(GoogleSelectedClipboardCollection)))
					{
						Cursor.Current = Cursors.WaitCursor;
						// The search-result rows go to DragDropGoogleSearchItems with the same
						// choice of target as above.
						GoogleSelectedClipboardCollection selectionTable = (GoogleSelectedClipboardCollection)e.Data.GetData(typeof(GoogleSelectedClipboardCollection));
						if(selectionTable.SelectedRows != null)
						{
							// drop is on item, determine drop tree node info
							Point dragPoint = lView.PointToClient(new Point(e.X, e.Y));
							ListViewDataItem dropItem = (ListViewDataItem)lView.GetItemAt(dragPoint.X, dragPoint.Y);
							if(dropItem != null)
							{
								// loop through subnodes to find tree node destination
								ExplorerNode fNode = null;
								foreach(System.Windows.Forms.TreeNode tNode in favNode.Nodes)
								{
									// should only include explorer nodes
									if(((object)tNode).GetType().Equals(typeof(ExplorerNode)))
									{
										fNode = (ExplorerNode)((object)tNode);
										if(fNode.uniqueId.Equals(dropItem.UniqueId))
										{
											break;
										}
										fNode = null;
									}
								}
								// if found tree node, add to it
								// otherwise, default to same logic as with copy paste operations
								if(fNode != null)
								{
									dropManager.DragDropGoogleSearchItems(fNode, selectionTable.SelectedRows);
								}
							}
							else
							{
								dropManager.DragDropGoogleSearchItems(favNode, selectionTable.SelectedRows);
							}

						}
						Cursor.Current = Cursors.Default;
						UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", favNode);
						OnUpdateCaller(args);
					}
				}
				Cursor.Current = Cursors.Default;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error dropping object " + (e.Data).ToString() + " for MetaDataListViewHandler.", err);
				throw(err);
			}
		}

		public virtual void DragEnter(object sender, DragEventArgs e)
		{
		}

		public virtual void DragLeave(object sender, EventArgs e)
		{
			try
			{
				// Clears the highlight that DragOver left, so the last hovered item does not stay
				// selected after the drag leaves the view.
				if(oldDragItem != null)
				{
					oldDragItem.Selected = false;
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing drag leave", err);
				throw(err);
			}

		}
        
		public virtual void DragOver(object sender, DragEventArgs e)
		{
			// Sets the drop effect while the pointer moves. Over an item, the drag is allowed only
			// if every dragged ObjectDragTypes flag is one the item accepts and the item is not
			// itself being dragged, and the hovered item is then selected as a highlight. Over
			// empty space the same checks run against the current node, and external file drops, a
			// named mail-message format and URLs are accepted as copies when the node takes the
			// matching flag.
			try
			{
				lView.Focus();
				Point pt = lView.PointToClient( new Point(e.X, e.Y) );
				ListViewItem itemOver = lView.GetItemAt(pt.X, pt.Y);
				if(itemOver != null)
				{
					ListViewDataItem destItem = (ListViewDataItem)itemOver;
					if(e.Data.GetDataPresent(typeof(ObjectDragTypes)))
					{
						ObjectDragTypes types = (ObjectDragTypes)(e.Data.GetData(typeof(ObjectDragTypes)));
						ObjectDragTypes acceptTypes = dropManager.GetAcceptedDragTypes(destItem);
						// Subset test: OR-ing adds no new bits only when every dragged flag is
						// accepted. For example, dragged 0101 with accepted 0111 gives 0111 and is
						// allowed, while dragged 1001 gives 1111 and is refused.
						if((types | acceptTypes) == acceptTypes)
						{
							try
							{
								// abort if we are dragging over the same item that we're dragging from
								Hashtable selectionTable = (Hashtable)(e.Data.GetData(typeof(Hashtable)));
								// ItemDrag stores the dragged UniqueIds in a Hashtable, and
								// hovering over one of them refuses the drop. Data from another
								// source may have no table; GetData then returns null, Contains
								// throws, and the catch falls back to allowing a move.
								if(selectionTable.Contains(destItem.UniqueId))
								{
									e.Effect = DragDropEffects.None;
									return;
								}
								else
								{
									e.Effect = DragDropEffects.Move;
									System.Console.WriteLine("Set up for move 1 " + lView.Name);
									if(oldDragItem == null)
									{
										System.Console.WriteLine("Old Drag Item Null " + lView.Name);
									}
									if(oldDragItem != null && !(oldDragItem.Equals(itemOver)))
									{
										System.Console.WriteLine("Old Drag Item does not Equal " + lView.Name);
									}
									// The selection moves only when the hovered item changes: the
									// previous highlight is cleared and the new item becomes
									// oldDragItem.
									if(oldDragItem == null || !(oldDragItem.Equals(itemOver)))
									{
										if(oldDragItem != null)
										{
											oldDragItem.Selected = false;
										}
										System.Console.WriteLine("Selecting item " + lView.Name);
										itemOver.Selected = true;
										oldDragItem = itemOver;
									}
								}
							}
							catch
							{
								// The same move setup as in the try block, used when the self-drop
								// check could not run.
								e.Effect = DragDropEffects.Move;
								System.Console.WriteLine("Set up for move 1 " + lView.Name);
								if(oldDragItem == null)
								{
									System.Console.WriteLine("Old Drag Item Null " + lView.Name);
								}
								if(oldDragItem != null && !(oldDragItem.Equals(itemOver)))
								{
									System.Console.WriteLine("Old Drag Item does not Equal " + lView.Name);
								}
								if(oldDragItem == null || !(oldDragItem.Equals(itemOver)))
								{
									if(oldDragItem != null)
									{
										oldDragItem.Selected = false;
									}
									System.Console.WriteLine("Selecting item " + lView.Name);
									itemOver.Selected = true;
									oldDragItem = itemOver;
								}
							}
						}
						else
						{
							e.Effect = DragDropEffects.None;
							return;
						}
						
					}
					else
					{
						e.Effect = DragDropEffects.None;
						return;
					}
				}
				else
				{
					// Over empty space any earlier item highlight is cleared before the checks
					// against the current node.
					if (oldDragItem != null)
					{
						oldDragItem.Selected = false;
					}
					if(e.Data.GetDataPresent(typeof(ObjectDragTypes)))
					{
						ObjectDragTypes types = (ObjectDragTypes)(e.Data.GetData(typeof(ObjectDragTypes)));
						ObjectDragTypes acceptTypes = dropManager.GetAcceptedDragTypes(currentNode);
						if((types | acceptTypes) == acceptTypes)
						{
							try
							{
								// abort if we are dragging over the same item that we're dragging from
								Hashtable selectionTable = (Hashtable)(e.Data.GetData(typeof(Hashtable)));
								// Refused when the current node itself is among the dragged items.
								if(selectionTable.Contains(currentNode.uniqueId))
								{
									e.Effect = DragDropEffects.None;
								}
								else
								{
									e.Effect = DragDropEffects.Move;
								}
							}
							catch
							{
								e.Effect = DragDropEffects.Move;
							}
						}
						else
						{
							e.Effect = DragDropEffects.None;
						}
					}
					else if(e.Data.GetDataPresent(DataFormats.FileDrop, false))
					{
						// Files dragged in under the standard FileDrop format are copied when the
						// node accepts file objects; if it does not, e.Effect is left as it was.
						ObjectDragTypes acceptTypes = dropManager.GetAcceptedDragTypes(currentNode);
						if((ObjectDragTypes.FileObject | acceptTypes) == acceptTypes)
						{
							e.Effect = DragDropEffects.Copy;
							return;
						}
					}
					else if(e.Data.GetDataPresent("RenPrivateMessages"))
					{
						// This named format is checked against the node's mail flag and copied
						// when that flag is accepted.
						ObjectDragTypes acceptTypes = dropManager.GetAcceptedDragTypes(currentNode);
						if((ObjectDragTypes.OutlookMail | acceptTypes) == acceptTypes)
						{
							e.Effect = DragDropEffects.Copy;
							return;
						}
					}
					else if(e.Data.GetDataPresent("UniformResourceLocator"))
					{
						// UniformResourceLocator is the shell's URL format; here it is treated as
						// a file object and given whatever effect the source allows.
						ObjectDragTypes acceptTypes = dropManager.GetAcceptedDragTypes(currentNode);
						if((ObjectDragTypes.FileObject | acceptTypes) == acceptTypes)
						{
							e.Effect = e.AllowedEffect;
							return;
						}
					}
					else
					{
						e.Effect = DragDropEffects.None;
						return;
					}
				}

			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing drag over operation", err);
				throw(err);
			}
		}

		public virtual void GiveFeedback(object sender, GiveFeedbackEventArgs e)
		{

		}
        
        public virtual void ItemActivate(object sender, EventArgs e)
        {

        }

		public virtual void SelectedIndexChanged(object sender, EventArgs e)
        {

        }
        
        
        public virtual void ItemDrag(object sender, ItemDragEventArgs e)
		{
			// Builds one DataObject that carries several formats at once: file paths for FILE and
			// URL items, an HTML fragment and a text list for News Update items, the selection
			// with its source node, the drag type flags, and a table of the dragged UniqueIds that
			// DragOver uses to refuse drops onto dragged items. DoDragDrop then runs the drag and
			// returns when it ends.
			try
			{
                // The flags come from the drag manager, not from the items, and DragOver checks
                // them against the accepted types.
                ObjectDragTypes dragTypes = dropManager.GetSelectedDragTypes();
				Hashtable selectionTable = new Hashtable(lView.SelectedItems.Count);
				// optimize to avoid iterative memory allocations useing inital capacity values
				ArrayList paths = new ArrayList();
				ArrayList urls = new ArrayList();
				ArrayList htmlURLs = new ArrayList();
				foreach(ListViewDataItem item in lView.SelectedItems)
				{
					// The Contains check guards Hashtable.Add, which throws on a duplicate key.
					if(!selectionTable.Contains(item.UniqueId))
					{
						selectionTable.Add(item.UniqueId, "");
					}
					// internet
					if((((object)item).GetType()).Equals(typeof(MetaDataListViewItem)))
					{
						// For FILE and URL items the UniqueApplicationId is used as the path; for
						// News Update items the FirstApplicationID is used as the link.
						MetaDataListViewItem iItem = (MetaDataListViewItem)((object)item);
						if(iItem.ItemType.Equals("FILE") || iItem.ItemType.Equals("URL"))
						{
							paths.Add(iItem.UniqueApplicationId);
						}
						else if(iItem.ItemType.Equals("News Update"))
						{
							urls.Add(iItem.FirstApplicationID);
							// For example, an item with text T and link X gives <DIV><A
							// HREF="X">T</A></DIV>; all such fragments are joined without
							// separators.
							htmlURLs.Add("<DIV><A HREF=\"" + iItem.FirstApplicationID + "\">" + iItem.Text + "</A></DIV>");
						}
					}
					// just get the path assuming in windows system
					// hopefully will enhance for other operating systems
					else if((((object)item).GetType()).Equals(typeof(FileListViewItem)))
					{
						FileListViewItem iItem = (FileListViewItem)((object)item);
						// make sure attribute is a file reference
						if(iItem.ItemType.Equals("FILE") || iItem.ItemType.Equals("URL"))
						{
							paths.Add(iItem.UniqueApplicationId);
						}
					}
				}
				DataObject dObj = new DataObject();
                if (paths.Count > 0)
                {
                    string[] objPaths = (string[])paths.ToArray(typeof(string));
                    // The paths are stored as a string array under FileDrop, so drop targets that
                    // read that format receive them.
                    dObj.SetData(DataFormats.FileDrop, objPaths);
                }
                if (htmlURLs.Count > 0)
                {
                    StringBuilder htmlData = new StringBuilder();
                    foreach (string str in htmlURLs)
                    {
                        htmlData.Append(str);
                    }
                    dObj.SetData(DataFormats.Html, htmlData.ToString());
                }
				if(urls.Count > 0)
				{
					StringBuilder urlData = new StringBuilder();
					foreach (string url in urls)
					{
						urlData.Append(url);
						// One URL per line, each followed by CR LF, so the text ends with a line
						// break.
						urlData.Append("\r\n");
					}
					dObj.SetData(DataFormats.StringFormat, urlData.ToString());
				}
				ListViewSelectedClipboardCollection selectionPool;
				selectionPool = new ListViewSelectedClipboardCollection();
				// The live selection collection is stored, not a copy of it.
				selectionPool.ListViewItems = lView.SelectedItems;
				selectionPool.CurrentTreeNode = currentNode;
				// Each object is stored under its runtime type, which is how DragDrop and DragOver
				// find them with GetDataPresent(typeof(...)).
				dObj.SetData(selectionPool.GetType(), selectionPool);
				dObj.SetData(dragTypes.GetType(), dragTypes);
				dObj.SetData(selectionTable.GetType(), selectionTable);
				lView.DoDragDrop(dObj, DragDropEffects.All);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error dragging item", err);
				throw(err);

			}
		}

		public virtual void KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				// Ctrl+C copies, Ctrl+X copies and then deletes, Ctrl+V pastes into the current
				// node, and Delete deletes. The delete step asks for confirmation, so answering No
				// to Ctrl+X leaves the items in place but on the clipboard.
				if(e.Control && e.KeyCode == Keys.C)
				{
					CopyListViewItemsToClipboard();
				}
				else if(e.Control && e.KeyCode == Keys.X)
				{
					CopyListViewItemsToClipboard();
					DeleteListViewItems();
				}
				else if(e.Control && e.KeyCode == Keys.V)
				{
					PasteListViewItemsFromClipboard();
				}
				else if(e.KeyCode == Keys.Delete)
				{
					DeleteListViewItems();
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing key down event", err);
				throw(err);
			}

		}

		public virtual void SelectAllItems()
		{
			try
			{
				if(lView.Items.Count > 0)
				{
					// Selects every visible item; items hidden in the filter buffers are not
					// selected.
					for(int i = 0; i < lView.Items.Count; i++)
					{
						lView.Items[i].Selected = true;
					}
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error during Select All", err);
				throw(err);
			}
		}

		public virtual void CopyListViewItemsToClipboard()
		{
			try
			{
				// Copies only plain data describing the selection (type name, ids and text) plus
				// the current node's handle, so a paste can rebuild the items and find their
				// source node later. An empty selection leaves the clipboard untouched.
				if(lView.SelectedItems.Count > 0)
				{
					ListViewClipboardItem[] selectedItems;
					selectedItems = new ListViewClipboardItem[lView.SelectedItems.Count];
					for(int i = 0; i < lView.SelectedItems.Count; i++)
					{
						ListViewClipboardItem cItem;
						cItem = new ListViewClipboardItem();
						ListViewDataItem item = (ListViewDataItem)lView.SelectedItems[i];
						// The full type name is recorded so the paste can choose which item class
						// to rebuild.
						cItem.ListViewItemType = ((object)item).GetType().ToString();
						if(cItem.ListViewItemType.Equals("MetaDataForms.MetaDataListViewItem"))
						{
							MetaDataListViewItem mdItem = (MetaDataListViewItem)((object)item);
							cItem.ItemType = mdItem.ItemType;
						}
						if(cItem.ListViewItemType.Equals("MetaDataForms.OutlookListViewItem"))
						{
							OutlookListViewItem mItem = (OutlookListViewItem)((object)item);
							// Items of the type with EntryID and StoreID keep the entry id in
							// UniqueApplicationId and also carry the store id; every other type
							// copies its own UniqueApplicationId.
							cItem.UniqueApplicationId = mItem.EntryID;
							cItem.StoreId = mItem.StoreID;
						}
						else
						{
							cItem.UniqueApplicationId = item.UniqueApplicationId;
						}
						cItem.UniqueId = item.UniqueId;
						cItem.Text = item.Text;
						selectedItems[i] = cItem;
					}
					ListViewClipboardCollection cCollection = new ListViewClipboardCollection();
					cCollection.ListViewItems = selectedItems;
					// The node handle is stored instead of the node; the paste resolves it with
					// TreeNode.FromHandle on currentNode's TreeView, so it resolves only while
					// that tree node still exists.
					cCollection.NodeHandle = currentNode.Handle;
                    // in a DataObject under its type's name, as Mono stores no bare struct
                    Clipboard.SetDataObject(new DataObject(typeof(ListViewClipboardCollection).FullName, cCollection));
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error copying list view items to clipboard", err);
				throw(err);
			}
		}

		public virtual void PasteListViewItemsFromClipboard()
		{
			PasteListViewItemsFromClipboard(currentNode);
		}
		
		public virtual void PasteListViewItemsFromClipboard(ExplorerNode destinationNode)
		{
			try
			{
				// Read the DataObject from the Clipboard.
                Cursor.Current = Cursors.WaitCursor;
                // Reads the clipboard once. If it holds a ListViewClipboardCollection, stored
                // under its type's full name as the copy does, each entry is rebuilt as its
                // recorded item type and passed to dropManager with destinationNode as target and
                // the copied source node as origin.
                IDataObject iData = Clipboard.GetDataObject();
				// Determine if the clipboard contains information.
				if (iData.GetDataPresent(typeof(ListViewClipboardCollection)))
				{
                    ListViewClipboardCollection collection = (ListViewClipboardCollection)iData.GetData(typeof(ListViewClipboardCollection));
					// An empty array does nothing, and the refresh below runs only when there was
					// at least one entry.
					if(collection.ListViewItems.GetLength(0) > 0)
					{
						for(int i = 0; i < collection.ListViewItems.GetLength(0); i++)
						{
							ListViewClipboardItem item = collection.ListViewItems[i];
							switch(item.ListViewItemType)
							{
								case "MetaDataForms.MetaDataListViewItem":
									MetaDataListViewItem objMetaData = new MetaDataListViewItem(item.Text, item.UniqueId, item.UniqueApplicationId, item.ItemType);
									// don't perform update against file system objects if not all files added
									// only add this item to the favorite if specified
									TreeNode tNode = null;
									try
									{
										// A handle that fails or no longer resolves ends this
										// entry with break, which leaves the switch and moves on
										// to the next entry rather than stopping the loop.
										tNode = TreeNode.FromHandle(currentNode.TreeView, collection.NodeHandle);
									}
									catch
									{
										tNode = null;
									}
									if(tNode == null)
									{
										break;
									}
									ExplorerNode selectedNode = (ExplorerNode)tNode;
									dropManager.DragDropListViewItem(destinationNode, selectedNode, objMetaData);
									break;
								case "MetaDataForms.FileListViewItem":
									FileListViewItem objFile = new FileListViewItem(item.Text, item.UniqueId, item.UniqueApplicationId);
									// don't perform update against file system objects if not all files added
									// only add this item to the favorite if specified
									TreeNode tNode2 = null;
									try
									{
										tNode2 = TreeNode.FromHandle(currentNode.TreeView, collection.NodeHandle);
									}
									catch
									{
										tNode2 = null;
									}
									if(tNode2 == null)
									{
										break;
									}
									ExplorerNode selectedNode2 = (ExplorerNode)tNode2;
									dropManager.DragDropListViewItem(destinationNode, selectedNode2, objFile);
									break;
								case "MetaDataForms.OutlookListViewItem":
									OutlookListViewItem objOutlook = new OutlookListViewItem(item.Text, item.UniqueId, item.UniqueApplicationId, item.StoreId);
									// don't perform update against file system objects if not all files added
									// only add this item to the favorite if specified
									TreeNode tNode3 = null;
									try
									{
										tNode3 = TreeNode.FromHandle(currentNode.TreeView, collection.NodeHandle);
									}
									catch
									{
										tNode3 = null;
									}
									if(tNode3 == null)
									{
										break;
									}
									ExplorerNode selectedNode3 = (ExplorerNode)tNode3;
									dropManager.DragDropListViewItem(destinationNode, selectedNode3, objOutlook);
									break;
								case "MetaDataForms.SimpleMapiListViewItem":
									SimpleMapiListViewItem objSimple = new SimpleMapiListViewItem(item.Text, item.UniqueId, item.UniqueApplicationId);
									// don't perform update against file system objects if not all files added
									// only add this item to the favorite if specified
									TreeNode tNode4 = null;
									try
									{
										tNode4 = TreeNode.FromHandle(currentNode.TreeView, collection.NodeHandle);
									}
									catch
									{
										tNode4 = null;
									}
									if(tNode4 == null)
									{
										break;
									}
									ExplorerNode selectedNode4 = (ExplorerNode)tNode4;
									dropManager.DragDropListViewItem(destinationNode, selectedNode4, objSimple);
									break;
							}
						}

						// Both the host refresh and Refresh use currentNode, not destinationNode.
						UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", currentNode);
						OnUpdateCaller(args);
						Refresh(currentNode, currentNode.allFilesAdded);
					}

				}
				Cursor.Current = Cursors.Default;
			}
			catch(Exception err)
			{
				Cursor.Current = Cursors.Default;
				ExceptionHandler.HandleMethodException("Error pasting listview items from clipboard", err);
				throw(err);
			}

		}

		public virtual void PasteTreeNodeFromClipboard()
		{
			try
			{
				// Read the DataObject from the Clipboard.
				Cursor.Current = Cursors.WaitCursor;
				// A tree-node clipboard entry carries only a handle. The host resolves it through
				// GETNODEFROMHANDLE by writing the node to args.UpdateData, and if no handler
				// answers or the answer is not a TreeNode, the method returns at once.
				IDataObject iData = Clipboard.GetDataObject();
				// Determine if the clipboard contains information.
				if (iData.GetDataPresent(typeof(TreeViewClipboardItem)))
				{
					TreeViewClipboardItem tree = (TreeViewClipboardItem)iData.GetData(typeof(TreeViewClipboardItem));
					if(!(((System.ValueType)tree).Equals(null)))
					{
						// get top most tree node in main screen named "tree" for "load file tree"
						object prop = (object)tree.nodeHandle;
						UpdateCallerArgs args = new UpdateCallerArgs("GETNODEFROMHANDLE", prop);
						OnUpdateCaller(args);
						if(args.UpdateData == null)
						{
							return;
						}
						TreeNode nodeToInsert = null;
						try
						{
							nodeToInsert = (TreeNode)args.UpdateData;
						}
						catch
						{
							return;
						}
						// The resolved node must be an ExplorerNode; dropManager places it under
						// the current node, and then the view is refreshed.
						ExplorerNode fileNode = (ExplorerNode)nodeToInsert;
						ExplorerNode selectedNode = currentNode;
						dropManager.DragDropTreeNode(selectedNode, fileNode);
						UpdateCallerArgs args2 = new UpdateCallerArgs("REFRESHNODE", currentNode);
						OnUpdateCaller(args2);
						Refresh(currentNode, currentNode.allFilesAdded);
					}

				}
				Cursor.Current = Cursors.Default;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error pasting tree node from clipboard", err);
				throw(err);

			}
		}

		public virtual void DeleteListViewItems()
		{
			try
			{
				// Every case asks for confirmation, removes the selected items from the view
				// through RemoveListViewItem and asks the host to refresh; the node type only
				// changes the warning text. Answering No changes nothing, and currentNode must be
				// set.
				switch(currentNode.nodeType)
				{
					case MetaDataFolderType.RootFolder:
					case MetaDataFolderType.RemoteFolder:
					case MetaDataFolderType.GoogleSearchResults:
					case MetaDataFolderType.OutlookContact:
					case MetaDataFolderType.WebSearchResultsFolder:
						if(MessageBox.Show("Are you sure you want to delete the selected item(s)?","Warning!",MessageBoxButtons.YesNo,MessageBoxIcon.Warning) == DialogResult.Yes)
						{
							// delete all selected items
							foreach(ListViewItem objItem in lView.SelectedItems)
							{
								RemoveListViewItem(objItem);
							}
							UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", currentNode);
							OnUpdateCaller(args);
						}
						break;
					case MetaDataFolderType.OutlookCalendar:
					case MetaDataFolderType.OutlookCalendarDay:
					case MetaDataFolderType.OutlookCalendarMonth:
					case MetaDataFolderType.OutlookCalendarYear:
					case MetaDataFolderType.OutlookContactDetail:
					case MetaDataFolderType.OutlookContactGroup:
					case MetaDataFolderType.OutlookContactGroupLetter:
					case MetaDataFolderType.OutlookMailItems:
					case MetaDataFolderType.OutlookMailSender:
					case MetaDataFolderType.OutlookFolders:
					case MetaDataFolderType.OutlookNotes:
					case MetaDataFolderType.OutlookTasks:
						if(MessageBox.Show("Deleting Calendar items permanently removes them from all Jalrolio folders. Are you sure you want to delete the selected item(s)?","Warning!",MessageBoxButtons.YesNo,MessageBoxIcon.Warning) == DialogResult.Yes)
						{
							// delete all selected items
							foreach(ListViewItem objItem in lView.SelectedItems)
							{
								RemoveListViewItem(objItem);
							}
							UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", currentNode);
							OnUpdateCaller(args);
						}
						break;
					default:
						if(MessageBox.Show("Are you sure you want to delete the selected item(s)?","Warning!",MessageBoxButtons.YesNo,MessageBoxIcon.Warning) == DialogResult.Yes)
						{
							// delete all selected items
							foreach(ListViewItem objItem in lView.SelectedItems)
							{
								RemoveListViewItem(objItem);
							}
							UpdateCallerArgs args = new UpdateCallerArgs("REFRESHNODE", currentNode);
							OnUpdateCaller(args);
						}
						break;
				}

			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error deling list view items", err);
				throw(err);

			}
		}
        
        public virtual void Click(object sender, EventArgs e)
        {
        }
        
        public virtual void MouseHover(object sender, EventArgs e)
        {
        }
		#endregion
		#endregion

		/***CUSTOM METHODS***/
		#region Custom Methods
		protected virtual void AddDefaultColumns()
		{
			try
			{
				// Clears the view's columns together with columnTypes and columnMapping, keeping
				// them in step with the now empty column list; this base version adds no columns
				// back.
				lView.Columns.Clear();
				columnTypes.Clear();
				columnMapping.Clear();
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error adding default columns", err);
				throw(err);
			}
		}

		protected virtual void OpenListViewItem(ListViewItem lvItem)
		{
		}

		internal virtual void OnUpdateCaller(UpdateCallerArgs e)
		{
			try
			{
				// The null check skips the call when nothing is subscribed. Handlers run
				// synchronously, so callers such as PasteTreeNodeFromClipboard can read
				// args.UpdateData right after this returns.
				if (UpdateCaller != null) 
				{
					UpdateCaller(this, e);
				}
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing on update caller", err);
				throw(err);
			}
		}

		/// <summary>
		/// Populate the context menu for the list view
		/// </summary>
		/// <returns>the contact list for the current list view item</returns>
		protected virtual string PopulateContextMenu()
		{
			// Enables, hides and relabels the view's context menu for the item under the cursor,
			// then returns a CR LF separated list of contacts linked to that item, or null. It
			// expects the menu's first ten entries in a fixed order: open, separator, delete,
			// copy, paste, separator, send, search, separator, go to. Those ten are put back after
			// clearing the menu, which also drops any contact entries added on an earlier opening.
			try
			{
				Point mousePos = Cursor.Position;
				Point mouseClientPos = lView.PointToClient(mousePos);
				object obj = lView.GetItemAt(mouseClientPos.X, mouseClientPos.Y);
				bool itemSelected = false;
				ListViewItem selectedItem = null;
				if(obj != null)
				{
					itemSelected = true;
					selectedItem = (ListViewItem)obj;
				}
				else
				{
					itemSelected = false;
				}
				// open item
				MenuItem open = ((Menu)lView.ContextMenu).MenuItems[0];
				if(itemSelected)
				{
					open.Enabled = true;
				}
				else
				{
					open.Enabled = false;
				}
				MenuItem separator1 = ((Menu)lView.ContextMenu).MenuItems[1];
				MenuItem delete = ((Menu)lView.ContextMenu).MenuItems[2];
				if(itemSelected == false)
				{
					delete.Enabled = false;
				}
				else
				{
					// Per-item permission comes from CanDeleteNode, which allows deletion only for
					// metadata items.
					if(CanDeleteNode(selectedItem))
					{
						delete.Enabled = true;
					}
					else
					{
						delete.Enabled = false;
					}
				}
				MenuItem copy = ((Menu)lView.ContextMenu).MenuItems[3];
				if(itemSelected == false)
				{
					copy.Enabled = false;
				}
				else
				{
					if(CanCopyNode(selectedItem))
					{
						copy.Enabled = true;
					}
					else
					{
						copy.Enabled = false;
					}
				}

				MenuItem paste = ((Menu)lView.ContextMenu).MenuItems[4];

				// check clipboard for paste
				IDataObject iData = Clipboard.GetDataObject();
				// Determine if the clipboard contains information.
				if (iData.GetDataPresent(typeof(ListViewClipboardCollection)) || iData.GetDataPresent(typeof(TreeViewClipboardItem)))
				{
					// Paste is enabled only over empty space, and only when the clipboard holds
					// list items or a tree node.
					if(!itemSelected)
					{
						paste.Enabled = true;
					}
					else
					{
						paste.Enabled = false;
					}
				}
				else
				{
					paste.Enabled = false;
				}
				MenuItem separator2 = ((Menu)lView.ContextMenu).MenuItems[5];
				MenuItem send = ((Menu)lView.ContextMenu).MenuItems[6];
				if(itemSelected == false)
				{
					send.Enabled = false;
				}
				else
				{
					if(CanSendEmailNode(selectedItem))
					{
						send.Enabled = true;
					}
					else
					{
						send.Enabled = false;
					}
				}

				MenuItem search = ((Menu)lView.ContextMenu).MenuItems[7];
				if(itemSelected == false)
				{
					search.Enabled = false;
				}
				else
				{
					if(CanSearchWebNode(selectedItem))
					{
						search.Enabled = true;
					}
					else
					{
						search.Enabled = false;
					}
				}

                // separator
                MenuItem separator3 = ((Menu)lView.ContextMenu).MenuItems[8];
                separator3.Visible = true;
                separator3.Enabled = true;
				
				// goto item
				MenuItem gotoItem = ((Menu)lView.ContextMenu).MenuItems[9];
                // Go-to starts out visible and is hidden unless the item is a metadata item of the
                // person, company or website type; for those, its label is set to match.
                gotoItem.Visible = true;
                gotoItem.Enabled = true;
				if(itemSelected == false)
				{
                    separator3.Visible = false;
                    gotoItem.Visible = false;
				}
                else if (((object)selectedItem).GetType().Equals(typeof(MetaDataListViewItem)))
				{
					MetaDataListViewItem mdItem = (MetaDataListViewItem)((object)selectedItem);
                    if (mdItem.ItemType.Equals("MDAttr_Person"))
                    {
                        separator3.Visible = true;
                        gotoItem.Visible = true;
                        gotoItem.Text = "Go To Contact";
                    }
                    else if (mdItem.ItemType.Equals("MDAttr_Company"))
                    {
                        separator3.Visible = true;
                        gotoItem.Visible = true;
                        gotoItem.Text = "Go To Company";
                    }
                    else if (mdItem.ItemType.Equals("MDAttr_Website"))
                    {
                        separator3.Visible = true;
                        gotoItem.Visible = true;
                        gotoItem.Text = "Go To Website";
                    }
                    else
                    {
                        separator3.Visible = false;
                        gotoItem.Visible = false;
                    }
                }
				else
				{
                    separator3.Visible = false;
                    gotoItem.Visible = false;
				}
				((Menu)lView.ContextMenu).MenuItems.Clear();
				((Menu)lView.ContextMenu).MenuItems.AddRange( new MenuItem[]{open, separator1, delete, copy, paste, separator2, send, search, separator3, gotoItem} );

				// can check /ruleserver for other menu items if applicable
				string contactList = null;
				// open item
				open.Text = "Open Item";
				// Only file, mail and metadata items go on; any other type returns null after the
				// menu has been rebuilt.
				if(obj != null)
				{
					string objID = null;
					switch ( ((object)obj).GetType().ToString() )
					{
						case "MetaDataForms.FileListViewItem":
							FileListViewItem fileItem = (FileListViewItem)obj;
							objID = fileItem.UniqueId;
							break;
						case "MetaDataForms.OutlookListViewItem":
							OutlookListViewItem outItem = (OutlookListViewItem)obj;
							objID = outItem.UniqueId;
							break;
						case "MetaDataForms.MetaDataListViewItem":
							MetaDataListViewItem mdItem = (MetaDataListViewItem)obj;
							objID = mdItem.UniqueId;
							// we can't allow users to delete the outlook calendar (favorite) folders.  it screws up the sync
							if(mdItem.ItemType.StartsWith("MDFolder_") || mdItem.Text.Equals("Calendar"))
							{
								// Folder-type metadata items and items whose text is Calendar can
								// be neither deleted, copied nor pasted, overriding the checks
								// above.
								delete.Enabled = false;
								copy.Enabled = false;
								paste.Enabled = false;
							}
							break;
						default:
							return null;
					}
					// handle "goto contact" menu item
					string[] goToNames = db.GetContactByOutlookItemID(objID);
					// Each non-empty name becomes a menu entry handled by ContentMenuHandler and a
					// line of the returned text; a null result from the database leaves the return
					// value null. For example, {"A", "", "B"} adds two entries and returns
					// "A\r\nB".
					if(goToNames != null)
					{
						separator2.Visible = true;
						string contactListToolTip = "";
						string divider = "";
						for(int i = 0; i < goToNames.Length; i++)
						{
							if(goToNames[i] != "")
							{
								((Menu)lView.ContextMenu).MenuItems.Add(goToNames[i], new EventHandler(this.ContentMenuHandler));
								contactListToolTip = contactListToolTip + divider + goToNames[i];
								divider = "\r\n";
							}
						}
						contactList = contactListToolTip;
					}
				}
				return contactList;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error showing toolbar tip in showinfo", err);
				throw(err);
			}
		}

		/// <summary>
		/// Get the contact list for the current list view item
		/// </summary>
		/// <param name="lvItem">the list view item</param>
		/// <returns>the contact name list</returns>
		protected string[] GetContactListArray(ListViewDataItem lvItem)
		{
			try
			{
				// Looks up linked contacts by UniqueId for the three known item types, and returns
				// null for a null item or any other type.
				if(lvItem != null)
				{
					switch (((object)lvItem).GetType().ToString())
					{
						case "MetaDataForms.FileListViewItem":
							FileListViewItem fileItem = (FileListViewItem)lvItem;
							return db.GetContactByOutlookItemID(fileItem.UniqueId);
						case "MetaDataForms.OutlookListViewItem":
							OutlookListViewItem outItem = (OutlookListViewItem)lvItem;
							return db.GetContactByOutlookItemID(outItem.UniqueId);
						case "MetaDataForms.MetaDataListViewItem":
							MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
							return db.GetContactByOutlookItemID(mdItem.UniqueId);
						default:
							return null;
					}
				}
				return null;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error creating contact list 1 for tool tip", err);
				throw(err);
			}
		}

		/// <summary>
		/// Get the contact list for the current list view item
		/// </summary>
		/// <returns>the contact list for the string</returns>
		protected string GetContactListString()
		{
			try
			{
                // Uses the focused item, not the selection. For metadata items of the mail type
                // the linked contact names are joined with CR LF, looked up by FirstApplicationID
                // rather than by UniqueId, and a null lookup gives an empty string. Any other item
                // returns its text, and an empty view or no focused item returns null.
                if (lView.Items.Count > 0 && lView.FocusedItem != null)
                {
                    // Mail items of type MetaDataListViewItem list their linked contacts, and
                    // other items just show their text.
                    MetaDataListViewItem mdItem = lView.FocusedItem as MetaDataListViewItem;
                    string[] contacts = new string[] { "" };
                    if (mdItem != null && mdItem.ItemType == "Outlook Mail")
                    {
                        contacts = db.GetContactByOutlookItemID(mdItem.FirstApplicationID);
                        string outString = "";
                        string divider = "";
                        for (int j = 0; contacts != null && j < contacts.Length; j++)
                        {
                            outString = outString + divider + contacts[j];
                            divider = "\r\n";
                        }
                        return outString;
                    }
                    return lView.FocusedItem.Text;
                }
                return null;
			}	
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error creating contact list 2 for tool tip", err);
				throw(err);
			}
		}

		/// <summary>
		/// Handle custom context menu events
		/// </summary>
		/// <param name="sender">the sender calling the event</param>
		/// <param name="e">arguments from the calling delegate</param>
		protected virtual void ContentMenuHandler(object sender, EventArgs e)
		{
			try
			{
				// The clicked entry's text is a contact name added by PopulateContextMenu; it is
				// appended to a fixed contacts path and sent to the host with GOTONODESHOWALL.
				MenuItem sent = (MenuItem)sender;
				string name = sent.Text;
				string strPath = "Jalrolio\\Contacts\\" + name;
                UpdateCallerArgs args = new UpdateCallerArgs("GOTONODESHOWALL", strPath);
				OnUpdateCaller(args);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error processing contextmenuhandler", err);
				throw(err);
			}
		}

		/// <summary>
		/// Get the Type text based on the specified extension type
		/// </summary>
		/// <param name="fileExt">the file extension</param>
		/// <returns>the type text string</returns>
		protected string GetExtensionType(string fileExt)
		{
			try
			{
				// Marker values come first: any text containing DRIVE, and exactly ROOT, DIRECTORY
				// or METADATA, map to fixed labels and are never cached. Other extensions are
				// looked up in typeTable and then through Win32Functions.GetExtensionType, with
				// the upper-cased extension plus " File" when that returns null. For example,
				// ".xyz" with no answer gives ".XYZ File", which is then cached.
				if(fileExt.IndexOf("DRIVE") >= 0)
				{
					return "Disk Drive";
				}
				if(fileExt.Equals("ROOT") || fileExt.Equals("DIRECTORY"))
				{
					return "File Folder";
				}
				if(fileExt.Equals("METADATA"))
				{
					return "Virtual Folder";
				}
				if(typeTable.ContainsKey(fileExt))
				{
					return (string)typeTable[fileExt];
				}
				string retVal = Win32Library.Win32Functions.GetExtensionType(fileExt);
				if(retVal == null)
				{
					retVal = fileExt.ToUpper()+" File";
				}
				// Reached only after a ContainsKey miss, so this call never adds a duplicate key.
				// The keys are case-sensitive, so ".TXT" and ".txt" are cached separately.
				typeTable.Add(fileExt, retVal);
				return retVal;
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error getting extension type", err);
				throw(err);
			}
		}

		/// <summary>
		/// Delegate method to determine if a menu item list view node can be deleted
		/// </summary>
		/// <param name="lvItem">the list view item for comparison execution</param>
		/// <returns>boolean indicating ability to delete</returns>
		protected bool CanDeleteNode(ListViewItem lvItem)
		{
			try
			{
				// Only exact MetaDataListViewItem instances can be deleted, and the decision is a
				// table on ItemType. Date and calendar-part types are deletable only while the
				// current node is a local folder, and leaf types such as FILE, URL and News Update
				// are not deletable while the current node's path lies under the Types folder. Any
				// type not listed returns false.
				if(((object)lvItem).GetType().Equals(typeof(MetaDataListViewItem)))
				{
					MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
					switch (mdItem.ItemType)
					{
                        case "Outlook_Mail_Sender":
						case "Outlook_MailItems":
						case "Outlook_Notes":
						case "Outlook_Tasks":
						case "Outlook_Journals":
						case "Outlook_Inbox":
						case "Outlook_Contacts":
							return(true);
                        case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						case "MDAttr_Project_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						case "MDAttr_Grouping_Directory":
							return(true);
						case "OS_Directory":
						case "OS_Drive":
							return(true);
                        case "MDDate_LastMonth":
						case "MDDate_LastWeek":
						case "MDDate_ThisMonth":
						case "MDDate_ThisWeek":
						case "MDDate_Today":
						case "MDDate_Yesterday":
						case "MDAttr_Year":
						case "MDAttr_Year_Attributes":
						case "MDAttr_Year_Directory":
						case "MDAttr_Month":
						case "MDAttr_Month_Attributes":
						case "MDAttr_Month_Directory":
						case "MDAttr_Day":
						case "MDAttr_Day_Attributes":
						case "MDAttr_Day_Directory":
							// The decision depends on the node the view shows, not on the item: in
							// any folder type other than FolderLocal these entries cannot be
							// deleted.
							if(currentNode != null)
							{
								if(currentNode.nodeType == MetaDataFolderType.FolderLocal)
								{
									return(true);
								}
								else
								{
									return(false);
								}
							}
							else
							{
								return(false);
							}
						case "MDAttr_EmailAddress":
						case "MDAttr_EmailAddress_Attributes":
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_Website":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website_Directory":
						case "MDAttr_News":
						case "MDAttr_News_Attributes":
						case "MDAttr_News_Directory":
						case "MDAttr_Application":
						case "MDAttr_Application_Attributes":
						case "MDAttr_Application_Directory":
							return(true);
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						case "MDAttr_Company_Directory":
							return(true);
						case "MDAttr_Person":
						case "MDAttr_Person_Attributes":
						case "MDAttr_Person_Directory":
							return(true);
						case "MDAttr_Directory":
						case "MDAttr_Directory_Attributes":
						case "MDAttr_Directory_Directory":
							return(true);
						case "ACT! Call":
						case "ACT! Contact":
						case "ACT! Meeting":
						case "ACT! Note":
						case "ACT! To-Do":
						case "FILE":
						case "URL":
						case "Outlook Contact":
						case "Outlook Mail":
						case "Outlook Appt":
						case "Outlook Attachment":
						case "Outlook Task":
						case "Outlook Note":
						case "News Update":
							// FullPath uses the tree's backslash separator; a current path under
							// the Types folder makes these items undeletable, and any other path
							// or a null node allows deletion.
							if(currentNode != null && currentNode.FullPath != null && currentNode.FullPath.StartsWith("Jalrolio\\Types\\"))
							{
								return(false);
							}
							return(true);
						default:
							return(false);
					}
				}
				return(false);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error determining if node can be deleted", err);
				throw(err);
			}
		}

		/// <summary>
		/// Delegate method to determine if a menu item list view node can be copied
		/// </summary>
		/// <param name="lvItem">the list view item for comparison execution</param>
		/// <returns>boolean indicating ability to copy</returns>
		protected bool CanCopyNode(ListViewItem lvItem)
		{
			try
			{
				// Has the same shape as CanDeleteNode but no node-dependent cases: date and
				// calendar-part types are never copyable, and the OS_Directory, OS_Drive and
				// attachment types are not listed, so they fall through to false.
				if(((object)lvItem).GetType().Equals(typeof(MetaDataListViewItem)))
				{
					MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
					switch (mdItem.ItemType)
					{
						case "Outlook_Mail_Sender":
						case "Outlook_MailItems":
						case "Outlook_Notes":
						case "Outlook_Tasks":
						case "Outlook_Journals":
						case "Outlook_Inbox":
						case "Outlook_Contacts":
							return(true);
						case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						case "MDAttr_Project_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						case "MDAttr_Grouping_Directory":
							return(true);
                        case "MDDate_LastMonth":
                        case "MDDate_LastWeek":
                        case "MDDate_ThisMonth":
                        case "MDDate_ThisWeek":
                        case "MDDate_Today":
                        case "MDDate_Yesterday":
                        case "MDAttr_Year":
                        case "MDAttr_Year_Attributes":
                        case "MDAttr_Year_Directory":
                        case "MDAttr_Month":
                        case "MDAttr_Month_Attributes":
                        case "MDAttr_Month_Directory":
                        case "MDAttr_Day":
                        case "MDAttr_Day_Attributes":
                        case "MDAttr_Day_Directory":
							return(false);
						case "MDAttr_EmailAddress":
						case "MDAttr_EmailAddress_Attributes":
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_Website":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website_Directory":
						case "MDAttr_News":
						case "MDAttr_News_Attributes":
						case "MDAttr_News_Directory":
						case "MDAttr_Application":
						case "MDAttr_Application_Attributes":
						case "MDAttr_Application_Directory":
							return(true);
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						case "MDAttr_Company_Directory":
							return(true);
						case "MDAttr_Person":
						case "MDAttr_Person_Attributes":
						case "MDAttr_Person_Directory":
							return(true);
						case "MDAttr_Directory":
						case "MDAttr_Directory_Attributes":
						case "MDAttr_Directory_Directory":
							return(true);
						case "ACT! Call":
						case "ACT! Contact":
						case "ACT! Meeting":
						case "ACT! Note":
						case "ACT! To-Do":
						case "FILE":
						case "URL":
						case "Outlook Contact":
						case "Outlook Mail":
						case "Outlook Appt":
						case "Outlook Task":
						case "Outlook Note":
						case "News Update":
							return(true);
						default:
							return(false);
					}
				}
				return(false);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error determining if node can be deleted", err);
				throw(err);
			}
		}

		/// <summary>
		/// Delegate method to determine if items can be pasted onto a list view node
		/// </summary>
		/// <param name="lvItem">the list view item for comparison execution</param>
		/// <returns>boolean indicating ability to paste</returns>
		protected bool CanPasteNode(ListViewItem lvItem)
		{
			try
			{
				// Only the project, grouping, company and person types accept pastes; every other
				// type, including all leaf items, returns false.
				if(((object)lvItem).GetType().Equals(typeof(MetaDataListViewItem)))
				{
					MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
					switch (mdItem.ItemType)
					{
						case "Outlook_Mail_Sender":
						case "Outlook_MailItems":
						case "Outlook_Notes":
						case "Outlook_Tasks":
						case "Outlook_Journals":
						case "Outlook_Inbox":
						case "Outlook_Contacts":
							return(false);
						case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						case "MDAttr_Project_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						case "MDAttr_Grouping_Directory":
							return(true);
                        case "MDDate_LastMonth":
                        case "MDDate_LastWeek":
                        case "MDDate_ThisMonth":
                        case "MDDate_ThisWeek":
                        case "MDDate_Today":
                        case "MDDate_Yesterday":
                        case "MDAttr_Year":
                        case "MDAttr_Year_Attributes":
                        case "MDAttr_Year_Directory":
                        case "MDAttr_Month":
                        case "MDAttr_Month_Attributes":
                        case "MDAttr_Month_Directory":
                        case "MDAttr_Day":
                        case "MDAttr_Day_Attributes":
                        case "MDAttr_Day_Directory":
							return(false);
						case "MDAttr_EmailAddress":
						case "MDAttr_EmailAddress_Attributes":
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_Website":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website_Directory":
						case "MDAttr_News":
						case "MDAttr_News_Attributes":
						case "MDAttr_News_Directory":
						case "MDAttr_Application":
						case "MDAttr_Application_Attributes":
						case "MDAttr_Application_Directory":
							return(false);
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						case "MDAttr_Company_Directory":
							return(true);
						case "MDAttr_Person":
						case "MDAttr_Person_Attributes":
						case "MDAttr_Person_Directory":
							return(true);
						case "MDAttr_Directory":
						case "MDAttr_Directory_Attributes":
						case "MDAttr_Directory_Directory":
							return(false);
						case "ACT! Call":
						case "ACT! Contact":
						case "ACT! Meeting":
						case "ACT! Note":
						case "ACT! To-Do":
						case "FILE":
						case "URL":
						case "Outlook Contact":
						case "Outlook Mail":
						case "Outlook Appt":
						case "Outlook Task":
						case "Outlook Note":
						case "News Update":
							return(false);
						default:
							return(false);
					}
				}
				return(false);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error determining if node can be deleted", err);
				throw(err);
			}
		}

		/// <summary>
		/// Delegate method to determine if a menu item list view node can be web searched
		/// </summary>
		/// <param name="lvItem">the list view item for comparison execution</param>
		/// <returns>boolean indicating that item can be web searched</returns>
		protected bool CanSearchWebNode(ListViewItem lvItem)
		{
			try
			{
				// Includes the year and month types but not the day types, plus several container
				// types that the other tables do not list, such as calendar, year, month and
				// folder entries; leaf items can never be searched.
				if(((object)lvItem).GetType().Equals(typeof(MetaDataListViewItem)))
				{
					MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
					switch (mdItem.ItemType)
					{
						case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						case "MDAttr_Project_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						case "MDAttr_Grouping_Directory":
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						case "MDAttr_Company_Directory":
						case "MDAttr_Person":
						case "MDAttr_Person_Attributes":
						case "MDAttr_Person_Directory":
						case "MDAttr_Year":
						case "MDAttr_Year_Attributes":
						case "MDAttr_Year_Directory":
						case "MDAttr_Month":
						case "MDAttr_Month_Attributes":
						case "MDAttr_Month_Directory":
						case "Outlook_Contacts":
						case "Outlook_Calendar":
						case "Outlook_Year":
						case "Outlook_Folder":
						case "Outlook_Mail_Sender":
						case "Outlook_Inbox":
						case "Outlook_Month":
						case "Outlook_MailItems":
						case "Outlook_Notes":
						case "Outlook_Tasks":
							return(true);
						default:
							return(false);
					}
				}
				return(false);
			}
			catch(Exception err)
			{
				ExceptionHandler.HandleMethodException("Error determining if node can be web searched", err);
				throw(err);
			}
		}

        /// <summary>
        /// Delegate method to determine if an e-mail can be sent for a menu item list view node
        /// </summary>
        /// <param name="lvItem">the list view item for comparison execution</param>
        /// <returns>boolean indicating ability to send e-mail</returns>
        protected bool CanSendEmailNode(ListViewItem lvItem)
        {
            try
            {
                // Allows the person and email address entries and the directory forms of
                // groupings, projects and companies; the grouping, project and company entries
                // themselves are not listed, so they return false.
                if (((object)lvItem).GetType().Equals(typeof(MetaDataListViewItem)))
                {
                    MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
                    switch (mdItem.ItemType)
                    {
                        case "MDAttr_Person_Directory":
                        case "MDAttr_Person_Attributes":
                        case "MDAttr_Person":
                        case "MDAttr_EmailAddress":
                        case "MDAttr_EmailAddress_Attributes":
                        case "MDAttr_Grouping_Directory":
                        case "MDAttr_Project_Directory":
                        case "MDAttr_EmailAddress_Directory":
                        case "MDAttr_Company_Directory":
                        case "Outlook_Mail_Sender":
                            return (true);
                        default:
                            return (false);
                    }
                }
                return (false);
            }
            catch (Exception err)
            {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted", err);
                throw (err);
            }
        }
		#endregion

	}
}
