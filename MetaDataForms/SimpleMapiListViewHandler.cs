/*
 * Lists mail items from the metadata database in a Windows Forms list view and opens a chosen
 * message through a Simple MAPI connection. The main constructor creates a connection on the list
 * view's window handle with the OpenNewSession flag and attaches the image handler's small and
 * large icon lists to the view. Refresh runs the base refresh and then AddItemList inside
 * BeginUpdate/EndUpdate. AddItemList picks a column set from the node type, fetches the node's
 * index items, empties the view and passes each item to AddMailItem, which fills cells in header
 * order. Opening an item, through the instance override or the static method, makes sure a temp
 * folder exists beside the executable and asks a connection to display the message using that
 * folder.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;

using MetaDataServices;
using MetaDataForms;
using MetaDataExceptionManagement;
using SimpleMapiLibrary;

namespace MetaDataForms
{
	/// <summary>
	/// List view handler for MAPI mail nodes that adds its own columns, item rows and open
	/// behaviour on top of ListViewHandler.
	/// </summary>
	public class SimpleMapiListViewHandler : ListViewHandler
	{
		/// <summary>
		/// Same image handler passed to the base, kept here to supply the icon lists and each row's
		/// image index.
		/// </summary>
		private FileImageHandler iconImageHandler;
        /// <summary>
        /// Created once per handler and opened only when an item is first opened, then reused for
        /// later opens.
        /// </summary>
        private SimpleMapiConnection mapiConn;
        private ArrayList listBoxArray;

		/// <summary>
		/// Runs the main constructor first, then stores the tooltip in the base's listViewToolTip
		/// field.
		/// </summary>
		public SimpleMapiListViewHandler(ListView listView, ToolTip toolTip, MetaDataServices.MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler):
			this(listView, database, ruleserver, imageHandler)
		{
			try
			{
				listViewToolTip = toolTip;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing OutlookListViewDataHandler constructor", ex);
				throw ex;
			}
		}

		public SimpleMapiListViewHandler(ListView listView, MetaDataServices.MetaDatabase database, MetaDataRuleServer ruleserver, FileImageHandler imageHandler) :
			base(listView, database, ruleserver, imageHandler)
		{
            try
            {
                iconImageHandler = imageHandler;

                listBoxArray = new ArrayList();

                //connect to default mapi session
                int flags = (int)LogonFlags.OpenNewSession;
                // The list view's window handle is passed in, so MAPI dialogs have a parent
                // window.
                mapiConn = new SimpleMapiConnection(listView.Handle, flags);

                //attach the list view to the image handler so we can get the small and 
                //large icons for the list view
                this.lView.SmallImageList = this.iconImageHandler.SmallIconImageList;
                this.lView.LargeImageList = this.iconImageHandler.LargeIconImageList;

            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException("Error processing FileListViewDataHandler constructor", e);
                throw e;
            }
		}

        public override void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
        {
            try
            {
                // The base refresh runs before the columns and rows here are rebuilt.
                base.Refresh(nodeSelected, includeSubItems);

                //set the wait cursor
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                //refresh list view
                this.lView.BeginUpdate();


                // BeginUpdate before this call stops the view repainting while every row is
                // removed and re-added one at a time.
                this.AddItemList(nodeSelected, includeSubItems);


                this.lView.EndUpdate();

                //set the default cursor
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error refreshing outlook list view data handler", ex);
                throw ex;
            }
        }

        /// <summary>
        /// Static, so it works without a handler instance, and it builds a fresh connection with
        /// LogonFlags.None instead of reusing a handler's session.
        /// </summary>
        public static void OpenMetaDataListViewItem(IntPtr handle, MetaDataListViewItem listViewItem)
        {

            try
            {
                SimpleMapiConnection mapiConn = new SimpleMapiConnection(handle, (int)LogonFlags.None);

                if (!mapiConn.IsOpen)
                {
                    mapiConn.Open();
                }

                //get the temp folder to save the attachments into
                string applicationPath = Application.ExecutablePath;
                // For an executable in C:\App the folder is C:\App\temp.
                string folderPath = Path.GetDirectoryName(applicationPath) + "\\temp";

                DirectoryInfo tempDir = new DirectoryInfo(folderPath);

                // Created only when missing, so repeated opens share one folder.
                if (!tempDir.Exists)
                {
                    tempDir.Create();
                }

                //get the first application part of the file
                string messageId = listViewItem.FirstApplicationID;

                // The item's FirstApplicationID serves as the message id, and the temp folder's
                // full path is where the connection receives attachments.
                mapiConn.DisplayMapiMessage(messageId, tempDir.FullName);
            }
            catch (Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error opening meta data list view item", ex);
                throw ex;
            }

        }

        /// <summary>
        /// This method sets the nodes and retrieves all items if passed.
        /// </summary>
        /// <param name="node"></param>
        /// <param name="includeAllItems"></param>
        private void AddItemList(ExplorerNode node, bool includeAllItems)
        {
            try
            {

                //this is used for sorting
                currentNode = node;

                //if the type of node to be displayed is a mapi calendar,
                //then we only want to display certain fields for the mapi
                //calendar items
                if (node.nodeType == MetaDataFolderType.MetaDataMapiCalendar)
                {
                    // Calendar nodes swap all columns for From, Subject and Received; every other
                    // node type gets the default set.
                    this.AddMapiCalendarColumns();
                }
                else
                {
                    //set up the columns expected for the outlook mail subfolder
                    this.AddDefaultColumns();
                }

                //get the index items to add to the list view              
                ArrayList items = new ArrayList();

                if (includeAllItems)
                {
                    // The includeAllItems flag chooses between the two database queries for the
                    // same index id, and the chosen result replaces the empty list made above.
                    items = db.GetAllIndexItems(node.indexId);
                }
                else
                {
                    items = db.GetIndexItems(node.indexId);
                }

                //clear the listbox array
                listBoxArray.Clear();

                //clear the list box
                foreach (ListViewItem item in new ArrayList(this.lView.Items))
                {
                    // Rows are removed while walking a copied ArrayList, because removing during
                    // enumeration of the live Items collection would invalidate the enumerator.
                    item.Remove();
                }

                //add the items to the list view (if available)
                for (int i = 0; i < items.Count; i++)
                {                    
                    // Each entry is cast to MetaDataItem; an entry of another type throws and
                    // reaches the general catch below.
                    MetaDataItem item = (MetaDataItem)items[i];

                    this.AddMailItem(item);
                }
            }

            //IOException is thrown if the drive is a cd drive and there is
            //no media in the drive.  AccessViolation exception may be thrown
            //for other errors
            catch (IOException ex1)
            {    

                // An IOException whose message starts with the not-ready text is swallowed,
                // leaving the view with whatever rows were added before it; any other IOException
                // is logged and rethrown.
                if (!ex1.Message.StartsWith("The device is not ready."))
                {
                    ExceptionHandler.HandleMethodException("Error additen item list to list view", ex1);
                    throw ex1;
                }
            }   
            catch (Exception ex)
            {                    
                ExceptionHandler.HandleMethodException("Error additen item list to list view", ex);
                throw ex;
            }
        }

        /// <summary>
        /// This method adds the MapiCalendar columns to the view
        /// </summary>
        private void AddMapiCalendarColumns()
        {
            try
            {
                //clear the lvColumns in original order
                this.lView.Columns.Clear();
                 
                // Column types are keyed by column position, so they are cleared together with the
                // columns to keep keys 0 to 2 aligned with the headers added below.
                this.columnTypes.Clear();

                this.lView.Columns.Add("From", 200, HorizontalAlignment.Left);
                this.columnTypes.Add(0, "STRING");

                this.lView.Columns.Add("Subject", 250, HorizontalAlignment.Left);
                this.columnTypes.Add(1, "STRING");

                this.lView.Columns.Add("Received", 100, HorizontalAlignment.Right);
                this.columnTypes.Add(2, "DATETIME");

            }

            catch (Exception e)
            {                    
                ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", e);
                throw e;
            }

        }

        /// <summary>
        /// This method sets the default columns in the service SimpleMapiListViewHandler
        /// </summary>
        protected override void AddDefaultColumns()
        {
            try
            {
                // Subject and Received take type keys 1 and 2, after whatever the base call has
                // placed at position 0.
                base.AddDefaultColumns();

                this.lView.Columns.Add("Subject", 350, HorizontalAlignment.Left);
                this.columnTypes.Add(1, "STRING");

                this.lView.Columns.Add("Received", 150, HorizontalAlignment.Right);
                this.columnTypes.Add(2, "DATETIME");
            }

            catch (Exception e)
            {                    
                ExceptionHandler.HandleMethodException("Error adding mail item columns to listview", e);
                throw e;
            }

        }

        private void AddMailItem(MetaDataItem item)
        {
            try
            {
                if (item == null)
                {
                    throw new System.ArgumentNullException("Null item passed to add mail items");
                }

                SimpleMapiListViewItem mapiItem = null;

                // The first header that matches creates the row with its text, and each later
                // match adds a subitem, so cell order follows header order; for calendar columns
                // the row text is ItemName, then ItemDescription, then the date.
                for (int j = 0; j < lView.Columns.Count; j++)
                {
                    ColumnHeader column = (ColumnHeader)lView.Columns[j];

                    switch (column.Text)
                    {
                        // Name, Sender and From headers all show the item's name.
                        case "Name":
                        case "Sender":
                        case "From":    //different from sender for rss feeds
                            if (mapiItem == null)
                                mapiItem = new SimpleMapiListViewItem(item.ItemName, item.ItemId, item.ItemFirstApplicationId);
                            else
                                mapiItem.SubItems.Add(item.ItemName);

                            break;
                        case "Description":
                        case "Subject":
                            if (mapiItem == null)
                                mapiItem = new SimpleMapiListViewItem(item.ItemDescription, item.ItemId, item.ItemFirstApplicationId);
                            else
                                mapiItem.SubItems.Add(item.ItemDescription);

                            break;
                        case "Date":
                        case "Received":
                            // Joins the current culture's short date and short time with one
                            // space.
                            string received = item.ItemDate.ToShortDateString() + " " + item.ItemDate.ToShortTimeString();

                            if (mapiItem == null)
                                mapiItem = new SimpleMapiListViewItem(received, item.ItemId, item.ItemFirstApplicationId);
                            else
                                mapiItem.SubItems.Add(received);

                            break;
                        // A header with no matching case adds no cell for this row.
                        default:
                            break;
                    }
                }

                // A row is added only when at least one header matched, since otherwise no item
                // was created.
                if (mapiItem != null)
                {

                    //get the image index for the item
                    int imageIndex = iconImageHandler.GetImageIndex(item.ItemType, item.ItemName);

                    // The index comes from the item's type and name, looked up in the same icon
                    // lists attached to the view in the constructor.
                    mapiItem.ImageIndex = imageIndex;
                    this.lView.Items.Add(mapiItem);
                }

            }

            catch (Exception e)
            {                    
                ExceptionHandler.HandleMethodException("Error adding mail item to list view", e);
                throw e;
            }

        }

        /// <summary>
        /// Opens the clicked row in MAPI through the handler's own connection.
        /// </summary>
        protected override void OpenListViewItem(ListViewItem lvItem)
        {
            try
            {

                // The cast expects every row to be a SimpleMapiListViewItem, which is the only row
                // type AddMailItem adds.
                SimpleMapiListViewItem mapiItem = (SimpleMapiListViewItem)lvItem;

                // The IsOpen check means the connection is opened on the first open and reused
                // after that.
                if (!mapiConn.IsOpen)
                {
                    mapiConn.Open();
                }

                    //get the temp folder to save the attachments into
                    string applicationPath = Application.ExecutablePath;
                    string folderPath = Path.GetDirectoryName(applicationPath) + "\\temp";

                    DirectoryInfo tempDir = new DirectoryInfo(folderPath);
                    if (!tempDir.Exists)
                    {
                        tempDir.Create();
                    }

                    // The row's MessageId selects the message, and the temp folder's full path is
                    // where the connection receives attachments.
                    this.mapiConn.DisplayMapiMessage(mapiItem.MessageId, tempDir.FullName);

            }
            catch (Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error opening list view item", ex);
                throw ex;
            }

        }

	}
}
