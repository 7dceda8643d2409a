/*
 * Fills a WinForms ListView with the items of a selected explorer node, read from a metadata
 * database, and supports opening, filtering, sorting and removing those rows. Refresh is the entry
 * point: it clears the type list, then either loads every item under the node through
 * AddAllFileList, or loads the node's own items through AddFileList followed by its child nodes
 * through AddSubNodes. During loading, each row's type name comes from GetExtensionType, which
 * caches its lookups in a static table. The distinct type names are gathered in listBoxArray,
 * which ReturnItemTypes hands back. Filter and DateFilter hide rows by moving them into buffers,
 * and each call first puts the buffered rows back. The column positions fixed in AddDefaultColumns
 * are the subitem indexes used by every other method.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Data;
using System.Windows.Forms;
using Microsoft.ApplicationBlocks.ExceptionManagement;

namespace MetaDataForms
{    /// <summary>
    /// Summary description for FileListViewDataHandler.
    /// </summary>
    public class FileListViewDataHandler : ListViewHandler
    {
        /// <summary>
        /// Column indexes that match the order in which rows add their subitems: Text first, then
        /// size, type, modified date and path. So SubItems[LISTVIEW_TYPE] reads the type text.
        /// </summary>
        private static readonly int LISTVIEW_NAME = 0;
        private static readonly int LISTVIEW_SIZE = 1;
        private static readonly int LISTVIEW_TYPE = 2;
        private static readonly int LISTVIEW_MODIFIED = 3;
        private static readonly int LISTVIEW_PATH = 4;
        
        /// <summary>
        /// Distinct type names seen during the last load, kept in the order ReturnItemTypes returns
        /// them; it is cleared at the start of each load.
        /// </summary>
        private ArrayList listBoxArray = null;
        /// <summary>
        /// Cache from an extension key to its type name, shared by every instance; each constructor
        /// replaces it with an empty table.
        /// </summary>
        protected static Hashtable typeTable = null;

        /// <summary>
        /// Does the same setup as the four-argument constructor, which runs first, and then keeps
        /// the tooltip.
        /// </summary>
        public FileListViewDataHandler(ListView listView, ToolTip toolTip, MetaDataServices.MetaDatabase database, MetaDataServices.MetaDataRuleServer ruleserver, FileImageHandler imageHandler) : 
            this(listView, database, ruleserver, imageHandler)
        {
            try
            {

                this.listViewToolTip = toolTip;
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error processing FileListViewDataHandler constructor",ex);
                throw ex;
            }

        }

        /// <summary>
        /// Creates the column type table and the type list, attaches the image handler's small and
        /// large icon lists to the view, then adds the columns.
        /// </summary>
        public FileListViewDataHandler(ListView listView, MetaDataServices.MetaDatabase database, MetaDataServices.MetaDataRuleServer ruleserver, FileImageHandler imageHandler): 
            base(listView, database,ruleserver, imageHandler)
        {
            try
            {
                db = database;

                // Must exist before AddDefaultColumns below, which adds one entry per column.
                this.columnTypes = new Hashtable();
                this.columnSort = new ArrayList();
                this.listBoxArray = new ArrayList();

                b = imageHandler;

                
                FileListViewDataHandler.typeTable = new Hashtable();

                listView.SmallImageList = b.SmallIconImageList;
                listView.LargeImageList = b.LargeIconImageList;

                AddDefaultColumns();

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error processing FileListViewDataHandler constructor",ex);
                throw ex;
            }

        }


        /// <summary>
        /// Adds the base columns first, then five columns of its own. For each column, columnTypes
        /// records how the sorter compares it (STRING, NUMERIC or DATETIME), and columnMapping
        /// records a field-name string for the column index.
        /// </summary>
        protected override void AddDefaultColumns()
        {
            try
            {

                base.AddDefaultColumns();

                this.lView.Columns.Add("FileName",150,HorizontalAlignment.Left);
                columnTypes.Add(FileListViewDataHandler.LISTVIEW_NAME,"STRING");
                columnMapping.Add(0,"ItemName");

                this.lView.Columns.Add("Size",60,HorizontalAlignment.Right);
                columnTypes.Add(FileListViewDataHandler.LISTVIEW_SIZE,"NUMERIC");
                columnMapping.Add(1,"ItemSize");

                this.lView.Columns.Add("Type",120,HorizontalAlignment.Left);
                columnTypes.Add(FileListViewDataHandler.LISTVIEW_TYPE,"STRING");
                columnMapping.Add(2,"ItemType");

                this.lView.Columns.Add("Last Modified",100,HorizontalAlignment.Left);
                columnTypes.Add(FileListViewDataHandler.LISTVIEW_MODIFIED,"DATETIME");
                columnMapping.Add(3,"ItemDate");

                this.lView.Columns.Add("Path",250,HorizontalAlignment.Left);
                columnTypes.Add(FileListViewDataHandler.LISTVIEW_PATH,"STRING");
                columnMapping.Add(4,"ItemDescription");

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error adding mail item columns to listview",ex);
                throw ex;
            }
        }

        /// <summary>
        /// The type column decides the action. A folder row selects the matching child of the
        /// current node; any other row is started through the shell if its file exists.
        /// </summary>
        protected override void OpenListViewItem(ListViewItem lvitem)
        {
            try
            {
                FileListViewItem fitem = (FileListViewItem)lvitem;
                string filePath = fitem.SubItems[FileListViewDataHandler.LISTVIEW_TYPE].Text;
                string fileName = fitem.SubItems[FileListViewDataHandler.LISTVIEW_NAME].Text;

                // These two texts are what GetExtensionType returns for DIRECTORY and METADATA,
                // which AddSubNodes uses for child-node rows.
                if(filePath.Equals("Virtual Folder")  || filePath.Equals("File Folder"))
                {
                    // The node is expanded first so that its children are in place before they are
                    // searched by text.
                    ExplorerNode node = currentNode;
                    // expand the node and retrieve items
                    node.Expand();

                    int rr = 0;

                    // Stops at the first child whose text equals the row's name, so rr then
                    // indexes that child.
                    for(rr = 0; rr < node.Nodes.Count; rr++)
                    {
                        if (node.Nodes[rr].Text.Equals(fileName))
                            break;
                    }

                    ExplorerNode selNode = (ExplorerNode)node.Nodes[rr];

                    // Asks the owner to select that node; the selection itself is done by whoever
                    // handles the event.
                    UpdateCallerArgs args = new UpdateCallerArgs("SELECTNODE",selNode);
                    OnUpdateCaller(args);
                }
                else
                {

                    //test to see if file exists
                    string myTempPath = fitem.FilePath;
                    // A path that doesn't exist is skipped without any message.
                    FileInfo finfo = new FileInfo(myTempPath);
                    if(finfo.Exists)
                    {

                        Process callProcess = new Process();
                        try
                        {

                            ProcessStartInfo procInfo = new ProcessStartInfo();

                            // Shell execution with the open verb lets Windows pick the program
                            // associated with the file's extension.
                            procInfo.UseShellExecute = true;
                            procInfo.Verb = "open";
                            procInfo.FileName = myTempPath;

                            callProcess.StartInfo = procInfo;
                            callProcess.Start();
                        }
                        catch(Exception execError)
                        {
                            // Only this exact message leads to the Open With dialog; any other
                            // start failure is wrapped with the path and rethrown.
                            if(execError.Message.Equals("No application is associated with the specified file for this operation"))
                            {
                                try
                                {
                                    Win32Library.Win32Functions.ShowOpenWithDialog(myTempPath);
                                }
                                catch(Exception exc)
                                {
                                    throw new ApplicationException("Error opening OpenWith dialog for " + myTempPath,exc);
                                }
                            }
                            else
                            {
                                throw new ApplicationException("Error opening file " + myTempPath, execError);
                            }
                        }

                    }
                }
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error opening list view item",ex);
                throw ex;
            }


        }


        /// <summary>
        /// Loads the node's own items. It sets currentNode, clears the view and the type list, and
        /// adds one row per database item with size, type, date and path subitems. It then appends
        /// the sorted type names.
        /// </summary>
        private void AddFileList(ExplorerNode node)
        {
            try
            {

                // Assigned even when node is null, so OpenListViewItem and RemoveListViewItem act
                // on the node that was last loaded.
                currentNode = node;
                if(node != null)
                {
                    string pathStr = node.GetPath();

                    // Ensures a trailing backslash, e.g. "C:\Data" becomes "C:\Data\"; after this,
                    // only the web-path check below reads pathStr.
                    if(pathStr.Substring(pathStr.Length-1,1) != @"\")
                        pathStr += @"\";

                    //reset sorting to null for both column & item sorting
                    this.lView.ListViewItemSorter = null;

                    //get new items
                    ArrayList fileItems = db.GetIndexItems(node.indexId);


                    ArrayList plItems = new ArrayList();

                    //now I have to do it :)
                    listBoxArray.Clear();

                    // Iterates over a copy of the items, so removing rows doesn't alter the
                    // collection being enumerated.
                    foreach (ListViewItem item in new ArrayList(lView.Items))
                        item.Remove();

                    //get the file system items and add them to the view
                        for(int j = 0; j < fileItems.Count;j++)
                        {
							MetaDataServices.MetaDataItem objItem = (MetaDataServices.MetaDataItem) fileItems[j];
							string fileName = objItem.ItemName;

                            // "." and ".." entries are never shown.
                            if (!fileName.Equals(".") && !fileName.Equals(".."))
                            {
                                FileListViewItem newItem = null;


                                // URL items get the four-argument constructor with type "URL"; all
                                // other items get the default "FILE" type.
                                if (objItem.ItemType.Equals("URL"))
                                {
                                    newItem = new FileListViewItem(fileName, objItem.ItemId, objItem.ItemDescription,"URL");
                                }
                                else
                                {
                                    newItem = new FileListViewItem(fileName, objItem.ItemId, objItem.ItemDescription);
                                }

                                //set the size for files only
                                if(objItem.ItemType.Equals("FILE"))
                                {
                                    // Size is shown in kilobytes. The zero check turns a non-empty
                                    // item whose quotient is zero into 1 KB, so it never reads as
                                    // 0 KB.
                                    decimal fileSize = objItem.ItemNumeric/1024;
                                    if(fileSize == 0 && (objItem.ItemNumeric > 0))
                                        fileSize = 1;

                                    // Math.Round on a decimal to zero places rounds a half to the
                                    // even neighbour, so a quotient of 2.5 shows as "2 KB".
                                    newItem.SubItems.Add(Convert.ToString(Math.Round(fileSize,0)) + " KB");
                                }
                                else
                                {
                                    newItem.SubItems.Add("");
                                }

                                int extStart = fileName.LastIndexOf('.');
								
								string fileExt = null;
                                // Every item under a web path is typed as ".url". Otherwise the
                                // extension is the text from the last dot, e.g. "report.final.doc"
                                // gives ".doc", and a name without a dot gives "Unknown".
                                if(pathStr.StartsWith("http:/") || pathStr.StartsWith("https:/"))
                                {
                                    fileExt = ".url";
                                }
                                else if(extStart > -1)
                                {
                                    fileExt = fileName.Substring(extStart);
                                }
                                else
                                {
                                    fileExt = "Unknown";
                                }
								

                                string extType = GetExtensionType(fileExt);
                                // plItems gathers each type name once; it is merged into
                                // listBoxArray after the loop.
                                if(!plItems.Contains(extType))
                                    plItems.Add(extType);

                                // The Office extension table is rebuilt for every item, and the
                                // lookup uses the upper-cased extension including its dot.
                                Hashtable officeExt = new Hashtable();
                                MetaDataServices.MetaUtilityLibrary.CommonFileExtensions comext = new MetaDataServices.MetaUtilityLibrary.CommonFileExtensions();
                                comext.GetMicrosoftOfficeExtensions(officeExt);

                                if(officeExt.Contains(fileExt.ToUpper()))
                                {
                                    if(!listBoxArray.Contains("Office Documents"))
                                    {
                                        // Because it is added during the loop, "Office Documents"
                                        // comes before the sorted type names appended after the
                                        // loop.
                                        listBoxArray.Add("Office Documents");
                                    }
                                }

                                newItem.SubItems.Add(extType);

                                // Local short date plus short time; DateFilter later parses this
                                // text back into a DateTime.
                                string lastModDate = objItem.ItemDate.ToShortDateString() + " " + objItem.ItemDate.ToShortTimeString() ;
                                newItem.SubItems.Add(lastModDate);

                                newItem.SubItems.Add(objItem.ItemDescription);

                                // The icon is chosen from the extension and the item's description
                                // text.
                                int imgIndex = b.GetImageIndex(fileExt, objItem.ItemDescription);
                                newItem.ImageIndex = imgIndex;

                                lView.Items.Add(newItem);
                            }
                            
                        }

                        // Type names are sorted alphabetically before merging, and a name already
                        // in the list is not added twice.
                        plItems.Sort();
                        for(int j = 0; j < plItems.Count;j++)
                        {
                            string extType = (string)plItems[j];
                            if(!listBoxArray.Contains(extType))
                                listBoxArray.Add(extType);
                        }

                }
            }
            catch(IOException ioe)
            {
                // IO errors while reading items are shown in a message box, except "device is not
                // ready", which is dropped silently. In both cases the method returns normally,
                // keeping whatever rows were already added.
                if(!ioe.Message.StartsWith("The device is not ready."))
                    MessageBox.Show(ioe.Message);
            }
            catch(Exception ex)
            {
                Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(ex);
                throw ex;
            }

        }


        /// <summary>
        /// Used by Refresh when sub items are included. It loads GetAllIndexItems for the node's
        /// index into the view with the same row layout as AddFileList, but without the URL and
        /// web-path handling and without the Office grouping.
        /// </summary>
        private void AddAllFileList(ExplorerNode node)
        {
            try
            {

                ArrayList fileItems = db.GetAllIndexItems(node.indexId);

                // This pair nests inside the BeginUpdate/EndUpdate pair that Refresh already
                // holds.
                this.lView.BeginUpdate();
                foreach (ListViewItem item in new ArrayList(lView.Items))
                    item.Remove();

                //now I have to do it :)
                listBoxArray.Clear();

                    for (int j = 0; j < fileItems.Count;j++)
                    {
						MetaDataServices.MetaDataItem objItem = (MetaDataServices.MetaDataItem) fileItems[j];

						string fileName = objItem.ItemName;
                        if (!fileName.Equals(".") && !fileName.Equals(".."))
                        {
                            FileListViewItem newItem = null;

                            newItem = new FileListViewItem(fileName, objItem.ItemId, objItem.ItemDescription);

                            //set the size for files only
                            if(objItem.ItemType.Equals("FILE"))
                            {
                                decimal fileSize = objItem.ItemNumeric / 1024;
                                if (fileSize == 0 && (objItem.ItemNumeric > 0))
                                    fileSize = 1;

                                newItem.SubItems.Add(Convert.ToString(Math.Round(fileSize,0)) + " KB");
                            }
                            else
                            {
                                newItem.SubItems.Add("");
                            }

                            int extStart = fileName.LastIndexOf('.');

							string fileExt = null;
                            if(extStart > -1)
                            {
                                fileExt = fileName.Substring(extStart);
                            }
                            else
                            {
                                fileExt = "Unknown";
                            }
							

                            string extType = GetExtensionType(fileExt);
                            // Type names are added in the order items arrive and are not sorted,
                            // unlike in AddFileList.
                            if(!listBoxArray.Contains(extType))
                                listBoxArray.Add(extType);

                            newItem.SubItems.Add(extType);

							string lastModDate = objItem.ItemDate.ToShortDateString() + " " + objItem.ItemDate.ToShortTimeString() ;
                            newItem.SubItems.Add(lastModDate);

                            newItem.SubItems.Add(objItem.ItemDescription);

							int imgIndex = b.GetImageIndex(fileExt, objItem.ItemDescription);
                            // Falls back to the "Unknown" icon when the handler has none for the
                            // extension; AddFileList has no such fallback.
                            if(imgIndex == -1)
                            {
                                imgIndex = b.GetImageIndex("Unknown", objItem.ItemDescription);
                            }

                            newItem.ImageIndex = imgIndex;

                            lView.Items.Add(newItem);

                        }
                        
                    }
                    this.lView.EndUpdate();

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error getting all files",ex);
                throw ex;

            }

        }


        /// <summary>
        /// Static opener for MetaDataListViewItem rows that uses FirstApplicationID as a path. Web
        /// addresses go to the registered HTTP open command; other paths go to the shell, as in
        /// OpenListViewItem.
        /// </summary>
        public static void OpenMetaDataListViewItem(MetaDataListViewItem metaDataLvItem)
        {
            try
            {
                string path = metaDataLvItem.FirstApplicationID;
                

                if(path.StartsWith("http://") || path.StartsWith("https://"))
                {
                    Process callProcess = new Process();
                    try
                    {

                        ProcessStartInfo procInfo = new ProcessStartInfo();
                        try
                        {
                            //Registry object.
                            RegistryKey rkey = Registry.ClassesRoot; 
                            // Reads the default value of
                            // HKEY_CLASSES_ROOT\HTTP\shell\open\command, the command line
                            // registered for opening http links.
                            RegistryKey subKey1 = rkey.OpenSubKey(@"HTTP\shell\open\command"); 
                            string sKeyValue1 = (string)subKey1.GetValue(null); 

                            if (sKeyValue1.EndsWith("\"%1\""))
                                sKeyValue1 = sKeyValue1.Substring(0,sKeyValue1.Length - 4);
                            if(sKeyValue1 != null)
                            {
                                // The whole command line is placed in FileName with shell
                                // execution turned off.
                                procInfo.UseShellExecute = false;
                                procInfo.FileName = sKeyValue1 + " \"" + path + "\"";
                            }
                            else
                            {
                                procInfo.UseShellExecute = true;
                                procInfo.FileName = path;
                            }
                            procInfo.Verb = "open";

                            callProcess.StartInfo = procInfo;
                            callProcess.Start();
                            // Close releases the Process object's resources; the started program
                            // keeps running.
                            callProcess.Close();
                            callProcess = null;
                        }
                        catch(Exception)
                        {

                            // Any failure above, including a missing key, falls back to letting
                            // the shell open the address directly.
                            procInfo.UseShellExecute = true;
                            procInfo.WindowStyle = ProcessWindowStyle.Normal;
                            procInfo.Verb = "open";
                            procInfo.FileName = path;
                            callProcess.StartInfo = procInfo;
                            callProcess.Start();
                            callProcess.Close();
                            callProcess = null;
                        }

                    }
                    catch
                    {
                    }
                }
                else
                {

                    //test to see if file exists
                    string myTempPath = path;
                    // Uses the same existence check and Open With handling as OpenListViewItem.
                    FileInfo finfo = new FileInfo(myTempPath);
                    if(finfo.Exists)
                    {

                        Process callProcess = new Process();
                        try
                        {

                            ProcessStartInfo procInfo = new ProcessStartInfo();

                            procInfo.UseShellExecute = true;
                            procInfo.Verb = "open";
                            procInfo.FileName = myTempPath;

                            callProcess.StartInfo = procInfo;
                            callProcess.Start();
                        }
                        catch(Exception execError)
                        {
                            if(execError.Message.Equals("No application is associated with the specified file for this operation"))
                            {
                                try
                                {
                                    Win32Library.Win32Functions.ShowOpenWithDialog(myTempPath);
                                }
                                catch(Exception exc)
                                {
                                    throw new ApplicationException("Error opening OpenWith dialog for " + myTempPath,exc);
                                }
                            }
                            else
                            {
                                throw new ApplicationException("Error opening file " + myTempPath, execError);
                            }
                        }

                    }
                }
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error opening meta data list view item",ex);
                throw ex;
            }

        }

 


        /// <summary>
        /// Adds one row per child of the node after asking the owner to populate those children.
        /// Rows for children with a meta icon are typed "Virtual Folder" and have no path; the
        /// others are typed "File Folder" and show their path.
        /// </summary>
        private void AddSubNodes(ExplorerNode node)
        {
            try
            {

                lView.ListViewItemSorter = null;

                // Raised before node.FirstNode is read, so the children exist when they are
                // iterated.
                UpdateCallerArgs args = new UpdateCallerArgs("POPULATESUBNODES",node);
                OnUpdateCaller(args);

                bool hasDir = false;
                bool hasMeta = false;


                if(node.FirstNode != null)
                {
                    for(ExplorerNode subNode = (ExplorerNode)node.FirstNode ; subNode != null; subNode = (ExplorerNode)subNode.NextNode)
                    {

                        //add the sub node
                        FileListViewItem newItem =new FileListViewItem(subNode.Text,subNode.uniqueId, subNode.uniqueId);
                        // Size stays empty here, and the date below is empty too, so DateFilter
                        // hides these rows whenever a date range applies.
                        newItem.SubItems.Add("");

                        if(b.HasMetaIcon(subNode))
                        {
                            newItem.SubItems.Add(this.GetExtensionType("METADATA"));
                            hasMeta = true;
                        }
                        else
                        {
                            newItem.SubItems.Add(this.GetExtensionType("DIRECTORY"));
                            hasDir = true;
                        }

                        newItem.SubItems.Add("");


                        if(!b.HasMetaIcon(subNode))
                        {
                            newItem.SubItems.Add(subNode.GetPath());
                        }
                        else
                        {
                            newItem.SubItems.Add("");
                        }


                        // The icon index is taken from the tree node, so these rows use the tree's
                        // images.
                        newItem.ImageIndex = (int)subNode.ImageIndex;
                        lView.Items.Add(newItem);
                    }
                }
                // Each folder type is appended at most once per call, after the file types
                // AddFileList left in the list.
                if(hasDir)
                    listBoxArray.Add("File Folder");
                if(hasMeta)
                    listBoxArray.Add("Virtual Folder");

            }
            catch(IOException ioe)
            {
                if(!ioe.Message.StartsWith("The device is not ready."))
                    MessageBox.Show(ioe.Message);
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error getting file sub nodes",ex);
                throw ex;
            }
        }

        /// <summary>
        /// Maps an extension or a marker to a display type name. "DRIVE" anywhere in the text,
        /// ROOT, DIRECTORY and METADATA map to fixed names. Anything else is looked up in the
        /// static cache, then in the Win32 helper, and the result is cached.
        /// </summary>
        private string GetExtensionType(string fileExt)
        {
            try
            {

                if(fileExt.IndexOf("DRIVE") >= 0)
                {
                    return "Disk Drive";
                }
                else if(fileExt.Equals("ROOT") || fileExt.Equals("DIRECTORY"))
                {
                    return "File Folder";
                }
                else if(fileExt.Equals("METADATA"))
                {
                    return "Virtual Folder";
                }
                else if(FileListViewDataHandler.typeTable.ContainsKey(fileExt))
                {
                    return (string)FileListViewDataHandler.typeTable[fileExt];
                }
                string buff = Win32Library.Win32Functions.GetExtensionType(fileExt);
                // Without a Win32 result, the name is built from the upper-cased key, e.g. ".xyz"
                // gives ".XYZ File".
                if(buff == null)
                    buff = fileExt.ToUpper() + " File";

                // Keys are case-sensitive, so ".doc" and ".DOC" are cached separately. The
                // ContainsKey check above keeps Add from meeting a duplicate key.
                FileListViewDataHandler.typeTable.Add(fileExt,buff); //Here we insert the key to hashtable value.
                return buff;
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error getting extension type",ex);
                throw ex;
            }
        }


        /// <summary>
        /// Runs the base refresh, then reloads the view under a wait cursor; BeginUpdate holds
        /// repainting until the load ends.
        /// </summary>
        public override void Refresh(ExplorerNode nodeSelected, bool includeSubItems)
        {
            try
            {
                base.Refresh(nodeSelected,includeSubItems);

                Cursor.Current = Cursors.WaitCursor;

                this.lView.BeginUpdate();

                //now I have to do it :)
                listBoxArray.Clear();

                if(includeSubItems)
                {
                    // Loads every item under the node in one pass, with no separate child-node
                    // rows.
                    AddAllFileList(nodeSelected);
                }
                else
                {

                    // Add file system items
                    AddFileList(nodeSelected);

                    // Add virtual sub nodes
                    AddSubNodes(nodeSelected);
                }

                this.lView.EndUpdate();
                Cursor.Current = Cursors.Default;

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error processing refresh of list view",ex);
                throw ex;
            }
        }

        /// <summary>
        /// Shows only rows of the given type. Rows hidden by the last Filter or DateFilter are put
        /// back first, then non-matching rows move to lvItemBuffer; "All Types" keeps every
        /// restored row.
        /// </summary>
        public override void Filter(string itemType)
        {
            // Sorting is turned off while rows are re-added and removed; a sorter is set again at
            // the end only if rows were restored.
            this.lView.ListViewItemSorter = null;

            int foundCount = 0;

            try
            {


                // base.Filter runs before the buffers are read here.
                base.Filter(itemType);
                if(lvItemBuffer == null)
                    lvItemBuffer = new ArrayList();

                lView.BeginUpdate();

                //add back the top stuff first

                for (int i = 0; i < lvItemBuffer.Count; i++)
                {
                    // foundCount counts the restored rows; with an empty buffer, no sorter is
                    // reattached below.
                    lView.Items.Add((FileListViewItem)lvItemBuffer[i]);
                    foundCount++;
                }

                lvItemBuffer.Clear();

                bool notAll = !(itemType.Equals("All Types"));
                bool isOfficeDocuments = itemType.Equals("Office Documents");


                if(notAll)
                {

                    // "Office Documents" matches by the extension of FilePath, not by the type
                    // column.
                    if(isOfficeDocuments)
                    {
                        Hashtable officeExt = new Hashtable();
                        MetaDataServices.MetaUtilityLibrary.CommonFileExtensions comext = new MetaDataServices.MetaUtilityLibrary.CommonFileExtensions();
                        comext.GetMicrosoftOfficeExtensions(officeExt);

                        for (int j = 0; j < lView.Items.Count;j++)
                        {
                            FileListViewItem item = (FileListViewItem)lView.Items[j];
                            string nameStr = item.Text;
                            nameStr = nameStr.ToUpper();

                            string filePath = item.FilePath;
                            int fileIndex = filePath.LastIndexOf('.');

                            string fileExt = null; 
                            
                            if(fileIndex > -1)
                            {
                                fileExt = filePath.Substring(fileIndex);
                            }
                            else
                            {
                                fileExt = "Unknown";
                            }

                            if(!officeExt.Contains(fileExt.ToUpper()))
                            {
                                lvItemBuffer.Add(item);
                                // After RemoveAt, the next row slides into index j, so j-- keeps
                                // it from being skipped.
                                lView.Items.RemoveAt(j);
                                j--;
                            }
                            else
                            {
                                //if first is set then we need to make sure this matches
                                //meaning we need to check the filename also
                                if(sFilterText != null)
                                {
                                    //if this name does not match filter pattern remove
                                    if (nameStr.IndexOf(sFilterText) < 0)
                                    {
                                        // Reached when the upper-cased name doesn't contain
                                        // sFilterText. Such rows go to lvAFBuffer, which this
                                        // method does not put back, unlike lvItemBuffer.
                                        if (lvAFBuffer == null)
                                            lvAFBuffer = new ArrayList();

                                        lvAFBuffer.Add(item);
                                        lView.Items.RemoveAt(j);
                                        j--;
                                    }
                                }
                                
                            }
                        }
                    }
                    else
                    {
                        for (int j = 0; j < lView.Items.Count;j++)
                        {
                            FileListViewItem item = (FileListViewItem)lView.Items[j];

                            // Compares the type column text exactly with itemType, as
                            // GetExtensionType produced it.
                            string currType = item.SubItems[FileListViewDataHandler.LISTVIEW_TYPE].Text;

                            string nameStr = item.Text;
                            nameStr = nameStr.ToUpper();

                            if(!currType.Equals(itemType))
                            {
                                lvItemBuffer.Add(item);
                                lView.Items.RemoveAt(j);
                                j--;
                            }
                            else
                            {
                                //if first is set then we need to make sure this matches
                                //meaning we need to check the filename also
                                if(sFilterText != null)
                                {
                                    //if this name does not match filter pattern remove
                                    if (nameStr.IndexOf(sFilterText) < 0)
                                    {
                                        if (lvAFBuffer == null)
                                            lvAFBuffer = new ArrayList();

                                        lvAFBuffer.Add(item);
                                        lView.Items.RemoveAt(j);
                                        j--;
                                    }
                                }
                                
                            }
                        }
                    }
                }
                //sort the view since it was sorting while it was turned off
                if(foundCount > 0)
                {
                    // Column 0 ascending is used when no sort column has been chosen, since the
                    // sorter needs at least one.
                    if (this.columnSort.Count <= 0)
                    {
                        //add default sorting here or no view possible:)
                        //we would like the new items to sort by the image value
                        //we don't want to have run through this algorithm everytime
                        //so we use the default sorting algorithm
                        this.columnSort.Insert(0, new MetaDataServices.MetaUtilityLibrary.MetaListViewColumnSort(0, SortOrder.Ascending));
                    }

                    // The sorter compares values using the columnTypes set in AddDefaultColumns.
                    MetaDataServices.MetaUtilityLibrary.MetaListViewSorter sorter = new MetaDataServices.MetaUtilityLibrary.MetaListViewSorter(columnSort,columnTypes);
                    this.lView.ListViewItemSorter = sorter;
                }

                lView.EndUpdate();

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error filtering list view items",ex);
                throw ex;
            }
        }

        /// <summary>
        /// Hides rows whose Last Modified text falls outside startDate to endDate. It shares
        /// lvItemBuffer with Filter, so a date filter first restores rows that a type filter hid.
        /// </summary>
        public override void DateFilter(DateTime startDate, DateTime endDate ,string filterText)
        {
            try
            {
                if(lvItemBuffer == null)
                    lvItemBuffer = new ArrayList();

                lView.BeginUpdate();

                //add back the top stuff first

                for (int i = 0; i < lvItemBuffer.Count; i++)
                    lView.Items.Add((FileListViewItem)lvItemBuffer[i]);

                lvItemBuffer.Clear();

                // "All Dates" only restores the buffered rows.
                if(filterText != "All Dates")
                {
                    for (int j = 0; j < lView.Items.Count;j++)
                    {
                        FileListViewItem item = (FileListViewItem)lView.Items[j];
                        DateTime currDate = DateTime.Now;
                        
                        try
                        {
                            // Parses column 3. Rows with an empty date, such as child-node rows,
                            // fail to parse and are hidden.
                            DateTime newDate = DateTime.Parse(item.SubItems[3].Text);
                            currDate = newDate;
                        }
                        catch
                        {
                            //not a date mean remove it from the current view
                            //this could mean it is a another node type
                            lvItemBuffer.Add(item);
                            lView.Items.RemoveAt(j);
                            j--;
                            continue;
                        }

                        // The range is half-open: startDate is included and endDate is excluded,
                        // e.g. midnight of one day to midnight of the next keeps only that day.
                        if(currDate >= startDate && currDate < endDate)
                        {
                            //do nothing
                        }
                        else
                        {
                            lvItemBuffer.Add(item);
                            lView.Items.RemoveAt(j);
                            j--;
                        }

                    }
                }

                lView.EndUpdate();

            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error filtering list view items",ex);
                throw ex;
            }
        }

        public override string[] ReturnItemTypes()
        {
            try
            {
                // Copies listBoxArray in its current order, so the caller sees the types from the
                // last load.
                string[] types = new string[listBoxArray.Count];
                for(int i = 0; i < listBoxArray.Count; i++)
                {
                    types[i] = (string)listBoxArray[i];
                }

                return types;
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error returning item types",ex);
                throw ex;
            }
        }

        /// <summary>
        /// Updates the database for the row and removes it from the view; returns 0 whenever no
        /// exception is thrown.
        /// </summary>
        public override int RemoveListViewItem(ListViewItem selectedItem)
        {
            try
            {
                // Only rows whose runtime type is exactly FileListViewItem touch the database;
                // rows of other types are only removed from the view.
                switch (selectedItem.GetType().ToString())
                {
                    case "MetaDataForms.FileListViewItem":
                    FileListViewItem fileitem = (FileListViewItem)selectedItem;

                    // Image index 0 or 1 deletes a folder hierarchy record built from a new Guid,
                    // the current node's id and the row's id. Other rows are moved with
                    // MoveItemUpIndex within the current node's index.
                    if(fileitem.ImageIndex == 0 || fileitem.ImageIndex == 1 ) 
                    {
                        MetaDataServices.MetaDataFolderHierarchy mdh = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),currentNode.uniqueId,fileitem.UniqueId);
                        db.DeleteObject(mdh);
                    }
                    else
                    {
                        string indexId = currentNode.indexId;
                        string sParent = currentNode.uniqueId;
                        db.MoveItemUpIndex(indexId,sParent,fileitem.UniqueId);
                    }

                    // Resets the current node's state to NONE after the database change.
                    currentNode.currentState = ExplorerNode.NodeState.NONE;
                    break;
                }

                this.lView.Items.Remove(selectedItem);
                return 0;
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error removing list view item",ex);
                throw ex;
            }
        }

        /// <summary>
        /// Opens the first selected row under a wait cursor, resetting the cursor both on success
        /// and in the catch.
        /// </summary>
        public override void DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                //change to hour glass
                Cursor.Current = Cursors.WaitCursor;

                ListView view = (ListView)sender;

                // Assumes a row is selected and that it is a FileListViewItem.
                FileListViewItem subItem = (FileListViewItem)view.SelectedItems[0];

                OpenListViewItem(subItem);

                Cursor.Current = Cursors.Default;

            }
            catch(Exception ex)
            {
                Cursor.Current = Cursors.Default;
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error processing double click on listview",ex);
                throw ex;
            }
        }

        public override void MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                // Passes the event to the base handler; only the error handling is added here.
                base.MouseUp(sender,e);
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error processing mouse up",ex);
                throw ex;
            }
        }
    }
}
