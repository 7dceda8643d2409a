/*
 * Fills a WinForms TreeView from the metadata database one level at a time: each node is an
 * ExplorerNode, and a plain child with the text "$CHILD$" marks a node whose children are not
 * loaded yet. On expansion, PopulateSubNodes chooses AddSubDirectories (folders filtered by the
 * parent's view flags) or AddSubAttrs (attributes and association groups) from the node's type,
 * icon and currentState. Copy, paste, delete and drag-drop change data through the database or
 * DragDropManager, then call Refresh, which repopulates a node and re-expands what was open.
 * BeforeSelect and AfterSelect fill the history that GoBack and GoForward walk, and the host form
 * hears of events through UpdateCaller.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.IO;

using MetaDataControls;
using MetaDataServices;
using Win32Library;
using ActScannerLibraries;
using SimpleMapiScannerLibraries;
using OutlookScannerLibraries;
using GoogleSearchLibraries;
using RssScannerLibraries;
using MetaDataExceptionManagement;


namespace MetaDataForms
{
    /// <summary>
    /// Custom classes to populate a WinForms tree view directly from the database
    /// </summary>
    public class TreeViewDataHandler
    {
        /// <summary>
        /// Class for storing update command and data
        /// </summary>
        public class UpdateCallerArgs : EventArgs             {
            /// <summary>
            /// The command string is fixed at construction and only readable afterwards. The values
            /// sent by this class are "UPDATEAFTERSELECT", "UPDATEBEFOREPOPULATE", "DRAGREFRESH",
            /// "ENABLESENDMAIL", "DISABLESENDMAIL" and "MESSAGE", so a handler on UpdateCaller
            /// switches on this text.
            /// </summary>
            private string updateCommand;
            /// <summary>
            /// Holds the ExplorerNode the command is about for most commands. For "MESSAGE" it
            /// holds a plain string instead ("DRAGDROP", "GETTINGDATAPRESENT" or "DRAGLEAVE"), so
            /// handlers must check the command before casting. Unlike the command, it can be
            /// replaced by a handler through the setter.
            /// </summary>
            private object updateData;

            /// <summary>
            /// Constructor to initialize new UpdateCallerArgs class
            /// </summary>
            /// <param name="command">string - the command to execute</param>
            /// <param name="data">string - the data to be changed</param>
            public UpdateCallerArgs(string command, object data)                 {
                // Only two field assignments run here. The catch follows the pattern used by every
                // method in this class: the exception is passed to
                // ExceptionHandler.HandleMethodException with a context message and then rethrown
                // unchanged, so callers still see the original failure.
                try {
                updateCommand = command;
                updateData = data;
                }
                catch (Exception ex)                     {
                    ExceptionHandler.HandleMethodException("Error creating UpdateCallerArgs"
                        , ex); throw;
                }
            }
            /// <summary>
            /// Read-only view of the command chosen at construction; there is no setter, so one
            /// instance always carries one command.
            /// </summary>
            public string UpdateCommand {
                get {
                    return updateCommand;
                }
            }
            /// <summary>
            /// Unlike UpdateCommand this property is writable, so a receiver can swap the payload
            /// on the same args object.
            /// </summary>
            public object UpdateData             {
                get {
                    return updateData;
                }
                set {
                    updateData = value;
                }
            }
        }
        /// <summary>
        /// An ArrayList used as a double-ended list: index 0 is the head and index Count-1 the
        /// tail. Push and Pop work on the tail, so they behave as a stack, while DeQueue takes from
        /// the head, which holds the oldest pushed entry. For example, after Push("A"), Push("B"),
        /// Push("C") the list is [A, B, C]; Pop returns C, and DeQueue would return A. The history
        /// code uses that to drop the oldest path once a stack is full.
        /// </summary>
        public class NaviationStack : ArrayList             {
            public void EnQueue(object o)                 {
                // Inserting at index 0 shifts every existing element one place, so the new object
                // becomes the head that DeQueue returns next.
                this.Insert(0, o);
            }
            public object DeQueue()                 {
                // On an empty list this[0] throws ArgumentOutOfRangeException; the callers in this
                // class only call it after checking Count against stackLimit, which keeps it away
                // from the empty case.
                return this.PopHeadActual();
            }
            private object PopHeadActual()                 {
                // The element is read before RemoveAt so it can still be returned after the list
                // has shifted down.
                object o = this[0];
                this.RemoveAt(0);
                return o;
            }
            public void Push(object o)                 {
                // Inserting at index Count appends, so the pushed object becomes the tail that Pop
                // returns next.
                this.Insert(this.Count, o);
            }
            public object Pop()                 {
                // Like DeQueue, this throws ArgumentOutOfRangeException on an empty list; GoBack
                // and GoForward check Count first.
                return this.PopTailActual();
            }
            private object PopTailActual()                 {
                // Count-1 is the tail index; read first, then removed, so the removed element is
                // what is returned.
                object o = this[this.Count - 1];
                this.RemoveAt(this.Count - 1);
                return o;
            }
        }

        /// <summary>
        /// Signature of the single callback through which this handler reports to the host form;
        /// the args carry a command string and a payload.
        /// </summary>
        public delegate void UpdateCallerHandler(object sender
                , UpdateCallerArgs e);
        /// <summary>
        /// A public delegate field rather than an event, so the host assigns or combines handlers
        /// directly. Most call sites test it for null, but DragDrop, DragOver and DragLeave invoke
        /// it directly, so a handler has to be attached before drag events are wired to this class.
        /// </summary>
        public UpdateCallerHandler UpdateCaller;

        /// <summary>
        /// Controls whether to display unassigned contacts or not
        /// </summary>
        private bool excludeassignedcontacts = false;
        /// <summary>
        /// Controls whether to display unassigned contacts or not
        /// </summary>
        public bool ShowUnassigned
        {
            // Returns the field that AddSubDirectories passes as the second argument of
            // db.GetSubFolders when it lists a node whose text is exactly "Contacts"; setting it
            // affects only listings built afterwards.
            get { return excludeassignedcontacts; }
            set { excludeassignedcontacts = value; }
        }

        /// <summary>
        /// Database instance the tree is populated from
        /// </summary>
        private MetaDatabase db;
        
        /// <summary>
        /// Microsoft TreeView item to represent the tree
        /// </summary>
        private TreeView tView;
        /// <summary>
        /// Exposes the TreeView given to the constructor; there is no setter, so the handler stays
        /// bound to one control for its lifetime.
        /// </summary>
        public TreeView CurrentTreeView
        {
            // Returns the same control instance that the constructor received and configured with
            // the small icon list.
            get { return tView; }
        }
        /// <summary>
        /// Flag to determine if it is a drag event
        /// </summary>
        private bool dragStart = false;

        /// <summary>
        /// Save the start node before drag and drop
        /// </summary>
        private System.Windows.Forms.TreeNode startNode;

        /// <summary>
        /// Save the cursor point
        /// </summary>
        private System.Drawing.Point cursorPt;

        /// <summary>
        /// View flags stamped onto every ExplorerNode created here through the constructor's last
        /// argument. Because the enum value is passed at creation, changing this later affects only
        /// nodes built afterwards, not ones already in the tree. AddSubDirectories reads each
        /// parent's subNodesView, not this field, when it filters children.
        /// </summary>
        private VirtualFolders activeVFolders = VirtualFolders.Companies;
        public VirtualFolders ActiveVirtualFolders
        {
            get {
                // Plain getter; nothing here re-populates the tree when the value is read or
                // changed.
                return activeVFolders;
            }
            set {
                // Setting the value does not rebuild the tree; callers that want the new view
                // shown must repopulate, for example with PopulateRootNodes.
                activeVFolders = value;
            }
        }
        /// <summary>
        /// Instance of the FileImageHandler to work with this TreeView
        /// </summary>
        private FileImageHandler fileImageHandler;
        /// <summary>
        /// Server side rule manager for application
        /// </summary>
        private MetaDataRuleServer ruleServer;
        /// <summary>
        /// Rule manager for application
        /// </summary>
        private MetaDataRuleEnforcer ruleEnforcer;
        /// <summary>
        /// Drag Drop Manager used to control move, copy, delete of objects in Jalrolio
        /// </summary>
        private DragDropManager dropManager;
        /// <summary>
        /// Set only while ClearSubNodes empties a node's children. AfterSelect checks it so
        /// selection changes raised while nodes are being removed do not reach the host or the
        /// history stacks.
        /// </summary>
        private bool clearingNodes = false;
        /// <summary>
        /// True only while GoBack or GoForward is moving the selection. AfterSelect reads it so a
        /// history step does not push the node being left onto the back stack or clear the forward
        /// stack.
        /// </summary>
        private bool followingNav = false;
        /// <summary>
        /// Both stacks hold node FullPath strings, not nodes, so an entry survives the tree being
        /// cleared and rebuilt and is resolved again through FindNode when it is used.
        /// </summary>
        private NaviationStack backStack = new NaviationStack();
        private NaviationStack forwardStack = new NaviationStack();
        /// <summary>The node last copied to the clipboard, pasted from here once a cut took it off the tree.</summary>
        private ExplorerNode clipboardNode;
        /// <summary>
        /// Upper bound on each history stack. When a stack already holds this many entries, the
        /// oldest one is removed with DeQueue before a new one is pushed, so neither stack grows
        /// beyond 20 paths.
        /// </summary>
        private int stackLimit = 20;
        /// <summary>
        /// Path of the home node as a FullPath string. It is read from the "HOME NODE" preference
        /// in the constructor, replaced and saved by SetHome, and followed by GoHome.
        /// </summary>
        private string HomeNode;
        /// <summary>
        /// Preference store shared by the constructor, SetHome, the RefreshIndex calls before
        /// listings, and the RSS unsubscribe in DeleteTreeNode.
        /// </summary>
        private MetaDataPref mdPref;
        /// <summary>
        /// Set in BeforeSelect to the node that was selected before the change, so AfterSelect can
        /// push its path onto the back stack once the new selection is in place.
        /// </summary>
        private TreeNode previousNode;

        #region Constructor

        /// <summary>
        /// Constructor to initialize new TreeViewDataHandler class
        /// </summary>
        /// <param name="treeView">TreeView object - the tree view to generate the dynamic data</param>
        /// <param name="database">MetaDatabase object - the database to read the tree from</param>
        /// <param name="imageHandler">FileImageHandler object - provides the node icons</param>
        /// <param name="metaDataRuleServer">MetaDataRuleServer object - the rule server</param>
        public TreeViewDataHandler(
            System.Windows.Forms.TreeView treeView,
            MetaDataServices.MetaDatabase database,
            FileImageHandler imageHandler,
            MetaDataServices.MetaDataRuleServer metaDataRuleServer)
        {
            // The fields are assigned in dependency order: fileImageHandler must be set before its
            // SmallIconImageList is attached to the tree and before it is handed to
            // DragDropManager. Every image index computed later by this class is an index into
            // that list, so the list has to belong to this TreeView.
            try {
                db = database;
                tView = treeView;
                fileImageHandler = imageHandler;
                // Attaching the icon list here is what makes ImageIndex and SelectedImageIndex
                // values from fileImageHandler meaningful on the nodes of this tree.
                tView.ImageList = fileImageHandler.SmallIconImageList;
                this.ruleServer = metaDataRuleServer;
                // The enforcer is built from the same database and rule server that this handler
                // keeps, so both work against one data source.
                this.ruleEnforcer = new MetaDataRuleEnforcer(db, metaDataRuleServer);
                this.mdPref = MetaDataPref.GetMetaDataPref();
                // A missing preference leaves HomeNode with whatever GetPref returns; GoHome
                // passes it on to GoToNode unchanged.
                this.HomeNode = mdPref.GetPref("HOME NODE");
                // The drop manager receives this handler as its last argument, so it is created
                // after every other field it may read from here has been set.
                this.dropManager = new DragDropManager(db, metaDataRuleServer, fileImageHandler, this);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing constructor of TreeViewDataHandler"
                    , ex); throw;
            }
        }

        #endregion

        /// <summary>
        /// Method to clear the sub nodes for a virtual folder node
        /// </summary>
        /// <param name="node">TreeNode object - node to clear the sub folders and objects for</param>
        private void ClearSubNodes(TreeNode node)
        {
            // Clearing a node's children can remove the selected node, which makes the TreeView
            // change its selection. The flag is raised around the clear so AfterSelect ignores
            // those changes instead of notifying the host or pushing history.
            try {
                clearingNodes = true;
                node.Nodes.Clear();
                clearingNodes = false;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error clearing sub nodes"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to set up a new node with icons set correctly
        /// </summary>
        /// <param name="fldr">MetaDataFolder object - the folder object to create the tree node with</param>
        /// <returns>TreeNode object - folder type tree node item</returns>
        private System.Windows.Forms.TreeNode NewNodeWithImages(MetaDataServices.MetaDataFolder fldr)
        {
            try {
                // The new node takes name, id, index id and type from the database folder, plus
                // the current activeVFolders flags as its view.
                ExplorerNode eNode = new ExplorerNode(fldr.FolderName, fldr.FolderId, fldr.IndexId, fldr.FolderType, activeVFolders);
                // The closed icon and the selected (open) icon are looked up separately from the
                // same type and name, so a folder can show a different picture when selected.
                int imageIndex = this.fileImageHandler.GetImageIndex(fldr.FolderType, fldr.FolderName);
                eNode.ImageIndex = imageIndex;
                eNode.SelectedImageIndex = this.fileImageHandler.GetOpenImageIndex(fldr.FolderType, fldr.FolderName);
                return eNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error handling new node with images"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to set up a new node without setting icons
        /// </summary>
        /// <param name="fldr">MetaDataFolder object - the folder object to create the tree node with</param>
        /// <returns>TreeNode object - folder type tree node item</returns>
        private System.Windows.Forms.TreeNode NewNodeWithoutImages(MetaDataServices.MetaDataFolder fldr)
        {
            try {
                // Icons are left unset here; callers that build many nodes assign them in one pass
                // afterwards with AssignTreeNodeImage.
                ExplorerNode eNode = new ExplorerNode(fldr.FolderName, fldr.FolderId, fldr.IndexId, fldr.FolderType, activeVFolders);
                return eNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error handling new node without images"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to update a ExplorerNode tree node with the appropriate icons
        /// </summary>
        /// <param name="eNode">ExplorerNode object - the node to get the icons for</param>
        public void AssignTreeNodeImage(ExplorerNode eNode)
        {
            try {
                // The lookup uses the node's current Text rather than a stored folder name, so
                // after a rename the icon follows the new label the next time this runs.
                int imageIndex = this.fileImageHandler.GetImageIndex(eNode.nodeType, eNode.Text);
                eNode.ImageIndex = imageIndex;
                eNode.SelectedImageIndex = this.fileImageHandler.GetOpenImageIndex(eNode.nodeType, eNode.Text);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error assigning tree node"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to set up a new node with the image indexes set correctly
        /// </summary>
        /// <param name="fldrName">string - name of the tree node folder</param>
        /// <param name="attrId">string - unique id of the attribute (or folder) to build the node from</param>
        /// <param name="indexId">string - index id of the attribute (or folder) to build the node from</param>
        /// <param name="nodeType">FolderType enum - the type of node to build</param>
        /// <returns>ExplorerNode object</returns>
        private ExplorerNode NewNodeWithImages(string fldrName, string attrId, string indexId, MetaDataServices.MetaDataFolderType nodeType)
        {
            try {
                // Same construction as the folder-based overload, but the values come from
                // separate arguments, which lets AddSubAttrs build nodes for attribute rows and
                // synthesized association groups that have no MetaDataFolder object.
                ExplorerNode eNode = new ExplorerNode(fldrName, attrId, indexId, nodeType, activeVFolders);
                int imageIndex = fileImageHandler.GetImageIndex(nodeType, fldrName);
                eNode.ImageIndex = imageIndex;
                eNode.SelectedImageIndex = fileImageHandler.GetOpenImageIndex(nodeType, fldrName);
                return eNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing new node with images"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to set up a new node without setting the image indexes
        /// </summary>
        /// <param name="fldrName">string - name of the tree node folder</param>
        /// <param name="attrId">string - unique id of the attribute (or folder) to build the node from</param>
        /// <param name="indexId">string - index id of the attribute (or folder) to build the node from</param>
        /// <param name="nodeType">FolderType enum - the type of node to build</param>
        /// <returns>ExplorerNode object</returns>
        private ExplorerNode NewNodeWithoutImages(string fldrName, string attrId, string indexId, MetaDataServices.MetaDataFolderType nodeType)
        {
            try {
                // Icons are assigned later by the callers, once all siblings have been added.
                ExplorerNode eNode = new ExplorerNode(fldrName, attrId, indexId, nodeType, activeVFolders);
                return eNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing new node without images"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to add the sub directories to a virtual folder node
        /// </summary>
        /// <param name="node">TreeNode object - node to add the sub folders and objects for</param>
        private void AddSubDirectories(ExplorerNode node)
        {
            try {
                // A node whose children are currently attributes or directories is marked NONE
                // before reloading. If the listing completes, the state becomes DIRECTORIES at the
                // end of the method, or ATTRS in the calendar-only branch; if it throws, the node
                // is left as NONE so PopulateSubNodes will try again on the next expansion.
                if (node.currentState == ExplorerNode.NodeState.ATTRS || node.currentState == ExplorerNode.NodeState.DIRECTORIES)
                {
                    node.currentState = ExplorerNode.NodeState.NONE;
                }

                // The preference index for this node is refreshed before any database listing is
                // read for it.
                this.mdPref.RefreshIndex(node.indexId);
                // clear any existing nodes
                ClearSubNodes(node);

                // create array list to store folders
                System.Collections.ArrayList fldrs = new System.Collections.ArrayList();

                // set correct dir list as array
                if (node.Text == "Contacts")
                {
                    // The "Contacts" label is tested before the node type, so any node with that
                    // text is listed this way whatever its type, using the ShowUnassigned flag as
                    // the second argument.
                    fldrs = db.GetSubFolders(node.uniqueId, this.excludeassignedcontacts);
                }
                else {
                    // Project and grouping containers list only children of matching type; virtual
                    // folders use the three-argument call; workspace and every other type use the
                    // plain one-argument listing.
                    switch (node.nodeType) {

                        case MetaDataServices.MetaDataFolderType.MDFolder_Virtual:
                            fldrs = db.GetSubFolders(node.uniqueId, false, true);
                            break;
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                            fldrs = db.GetSubFoldersByType(node.uniqueId, node.nodeType);
                            break;
                        case MetaDataServices.MetaDataFolderType.MDSpecial_Workspace:
                            fldrs = db.GetSubFolders(node.uniqueId);
                            break;
                        default:
                            fldrs = db.GetSubFolders(node.uniqueId);
                            break;
                    }
                }

                // create a node for each folder
                int i;
                // The loop index is sometimes reset to -1 after fldrs is replaced. When a parent's
                // view holds exactly one kind of content, the folder for that kind is not shown;
                // its own children replace the list and the loop restarts. For example, with
                // subView equal to Companies and a child folder named "Companies", fldrs becomes
                // the companies' folders, i becomes -1, and the next iteration starts at 0, so the
                // companies appear directly under the node one level higher.
                for (i = 0; i < fldrs.Count; i++)
                {
                    // Every entry is cast to MetaDataFolder, which holds for the lists returned by
                    // the GetSubFolders calls used here.
                    MetaDataServices.MetaDataFolder fldr = (MetaDataServices.MetaDataFolder)fldrs[i];

                    // Entries named "." or ".." are skipped so directory self and parent
                    // references never become tree nodes.
                    if (fldr.FolderName.Equals(".") || fldr.FolderName.Equals(".."))
                    {
                        continue;
                    }
                    // Icons are not set here; the pass after the loop assigns them to every child
                    // at once.
                    ExplorerNode eNode = (ExplorerNode)NewNodeWithoutImages(fldr);
                    eNode.nodeType = fldr.FolderType;
                    // Children outside the "Jalrolio\Scanned Content" branch start with
                    // allFilesAdded set; several cases below clear it again for project, grouping,
                    // website, news and type folders so those can still trigger the list refresh
                    // when empty.
                    if (!node.FullPath.StartsWith("Jalrolio\\Scanned Content")) {
                        eNode.allFilesAdded = true;
                    }

                    // The parent's view flags decide what is shown. A bitwise AND tests whether a
                    // kind is included in the view; an equality test checks whether it is the only
                    // kind, which is when the folder is flattened into its parent.
                    VirtualFolders subView = node.subNodesView;
                    // Folder types below MDSpecial_Start skip this switch and are handled by the
                    // SECTOR or plain branches at the end of the loop.
                    if ((int)fldr.FolderType >= (int)MetaDataServices.MetaDataFolderType.MDSpecial_Start) {
                        switch (fldr.FolderType) {
                            case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Projects:
                                // Project-type folders appear only when the Project flag is set
                                // and the parent is a root-index node, a workspace, or a project
                                // or grouping node. Otherwise control reaches the break, leaves
                                // the switch and ends the iteration without adding the folder,
                                // because the branches after the switch belong to the outer if.
                                if (((int)subView & (int)VirtualFolders.Project) > 0 && (node.indexId.Equals("ROOT")
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDSpecial_Workspace
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Projects
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Groupings))
                                {
                                    // Project folders under those parents are marked as not yet
                                    // showing all items, whatever the Scanned Content test above
                                    // set.
                                    eNode.allFilesAdded = false;
                                    if (subView == VirtualFolders.Project)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else {
                                        // In a mixed view a project folder gets a placeholder only
                                        // when the database reports child folders, so empty
                                        // projects show no expand button.
                                        if (fldr.ChildFolderCount > 0)
                                        {
                                            eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        }
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                // Reached only when the view or parent test failed, so the project
                                // folder is left out of the tree.
                                break;

                            case MetaDataServices.MetaDataFolderType.MDSpecial_Calendar:
                                // With the Calendar flag set, the calendar folder is either
                                // replaced by year nodes (calendar-only view) or shown with a
                                // placeholder (mixed view); without the flag the break drops it.
                                if (((int)subView & (int)VirtualFolders.Calendar) > 0) {
                                    if (subView == VirtualFolders.Calendar) {
                                        // In a calendar-only view the method stops here: year
                                        // nodes are added to the parent, icons are assigned to all
                                        // of the parent's children, the state becomes ATTRS, and
                                        // any remaining folders in the list are never processed.
                                        this.ClearSubNodes(eNode);
                                        // The year listing is keyed by the calendar folder's index
                                        // id, not the parent's.
                                        fldrs = db.GetSubAttrYears(eNode.indexId);

                                        MetaDataServices.MetaDataFolderType yearType = MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder;
                                        foreach (MetaDataServices.MetaDataVirtualFolder vfldr in fldrs) {
                                            // The "No Date" bucket is never shown as a year node.
                                            if (!vfldr.FolderName.Equals("No Date")) {
                                                // Every year node gets the Calendar_Year_Folder type
                                                // regardless of the type stored on the row, so later
                                                // expansion goes through the year case in
                                                // AddSubAttrs.
                                                System.Windows.Forms.TreeNode yearNode = this.NewNodeWithoutImages(vfldr.FolderName, vfldr.AttrId, vfldr.IndexId, yearType);

                                                // Only years that have child attributes get a
                                                // placeholder, so empty years cannot be expanded.
                                                if (vfldr.ChildAttrCount > 0) {
                                                    yearNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                }
                                                node.Nodes.Add(yearNode);
                                            }
                                        }

                                        // Icons are assigned to every child of the parent here,
                                        // including any siblings added before the calendar folder,
                                        // since the normal icon pass at the end is skipped by the
                                        // return.
                                        foreach (System.Windows.Forms.TreeNode item in node.Nodes) {
                                            ExplorerNode eNodeItem = (ExplorerNode)item;
                                            this.AssignTreeNodeImage(eNodeItem);
                                        }
                                        node.currentState = ExplorerNode.NodeState.ATTRS;
                                        return;
                                    }
                                    else {
                                        // In a mixed view the calendar folder always gets a
                                        // placeholder, without checking whether it has children.
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;

                            case MetaDataServices.MetaDataFolderType.MDSpecial_Keywords:
                                // Keywords follow the same pattern as the other kinds: flattened
                                // when they are the whole view, shown with a placeholder when the
                                // view includes them, dropped otherwise.
                                if (((int)subView & (int)VirtualFolders.Keywords) > 0)
                                {
                                    if (subView == VirtualFolders.Keywords)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else
                                    {
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;

                            case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Persons:
                                // Person folders are accepted when the Contacts flag is set or
                                // when the parent is a company directory, so contacts of a company
                                // show even in a view without the Contacts flag.
                                if (((int)subView & (int)VirtualFolders.Contacts) > 0 || 
                                    node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory)
                                {
                                    if (subView == VirtualFolders.Contacts) {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory) {
                                        continue;
                                    }
                                    else {
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;                            
                            
                            case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Companies:
                                // Trailing backslash, so the "\Contacts\" test matches only a
                                // whole path segment. For example,
                                // "Jalrolio\Companies\Acme\Contacts" + "\" contains "\Contacts\",
                                // while "Jalrolio\Companies\Contactsx\" does not.
                                string fName = node.FullPath + @"\";
                                // Company folders are filtered only when the Companies flag is
                                // set; otherwise the break drops them.
                                if (((int)subView & (int)VirtualFolders.Companies) > 0) {
                                    if (subView == VirtualFolders.Companies)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else {
                                        // In a mixed view company folders are hidden anywhere
                                        // below a "Contacts" path segment under Groupings,
                                        // Projects or Companies, and directly under an MDType node
                                        // named "Contacts"; everywhere else they are added with a
                                        // placeholder.
                                        if (((fName.StartsWith(@"Jalrolio\Groupings")
                                            && fName.IndexOf(@"\Contacts\") >= 0)
                                            || (fName.StartsWith(@"Jalrolio\Projects")
                                            && fName.IndexOf(@"\Contacts\") >= 0)
                                            || (fName.StartsWith(@"Jalrolio\Companies")
                                            && fName.IndexOf(@"\Contacts\") >= 0)
                                            || (node.nodeType == MetaDataServices.MetaDataFolderType.MDType
                                            && node.Text.Equals("Contacts"))))
                                        {
                                            continue;
                                        }
                                        else {
                                            eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                            node.Nodes.Add((TreeNode)eNode);
                                            continue;
                                        }
                                    }
                                }
                                break;

                            case MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Website_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Website_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Websites:
                                // Website folders under a virtual parent are marked as not showing
                                // all items, so an empty expansion can still trigger the item list
                                // refresh.
                                if (((int)subView & (int)VirtualFolders.Websites) > 0) {
                                    if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual) {
                                        eNode.allFilesAdded = false;
                                    }
                                    if (subView == VirtualFolders.Websites)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else {
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;
                            
                            case MetaDataServices.MetaDataFolderType.MDFolder_News_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_News_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_News_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_News:
                                // News folders follow the website rules: flattened when news is
                                // the whole view, shown with a placeholder otherwise, and dropped
                                // when the News flag is missing.
                                if (((int)subView & (int)VirtualFolders.News) > 0)
                                {
                                    if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                    {
                                        eNode.allFilesAdded = false;
                                    }
                                    if (subView == VirtualFolders.News)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else
                                    {
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;

                            case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddresses:
                                // Email address folders are tested against the child folder's own
                                // index id, so a folder whose index is "ROOT" is never shown here.
                                if (((int)subView & (int)VirtualFolders.Email) > 0 && (!eNode.indexId.Equals("ROOT"))) {
                                    if (subView == VirtualFolders.Email)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else
                                    {
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;
                            
                            case MetaDataServices.MetaDataFolderType.MDFolder_Application_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Application_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Application_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Applications:
                                // Application folders appear only directly under a node whose
                                // index id is "ROOT".
                                if (((int)subView & (int)VirtualFolders.Applications) > 0 && node.indexId.Equals("ROOT")) {
                                    if (subView == VirtualFolders.Applications)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else
                                    {
                                        // In a mixed view application folders are added without a
                                        // placeholder, so they show no expand button.
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;

                            case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Groupings:
                                // Grouping folders use the same parent list as project folders, so
                                // projects and groupings can nest inside each other.
                                if (((int)subView & (int)VirtualFolders.Grouping) > 0 && (node.indexId.Equals("ROOT")
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDSpecial_Workspace
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Groupings
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory
                                    || node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Projects))
                                {
                                    eNode.allFilesAdded = false;
                                    if (subView == VirtualFolders.Grouping)
                                    {
                                        this.ClearSubNodes(eNode);
                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                        i = -1;
                                        continue;
                                    }
                                    else {
                                        // As with projects, a placeholder is added only when the
                                        // database reports child folders.
                                        if (fldr.ChildFolderCount > 0)
                                        {
                                            eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        }
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                    }
                                }
                                break;
                            case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:                            
                                // A person directory directly under a company directory in a
                                // Companies view is added as a leaf with allFilesAdded set; under
                                // the MDType "Companies" node it is hidden; everywhere else it
                                // gets a placeholder. Every branch ends in continue, so this case
                                // never reaches a break.
                                if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory && subView == VirtualFolders.Companies)
                                {
                                    eNode.allFilesAdded = true;
                                    node.Nodes.Add((TreeNode)eNode);
                                    continue;
                                }
                                else if (node.nodeType == MetaDataServices.MetaDataFolderType.MDType && node.Text.Equals("Companies"))
                                {
                                    continue;
                                }
                                else
                                {
                                    eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                    node.Nodes.Add((TreeNode)eNode);
                                    continue;
                                }
                            case MetaDataServices.MetaDataFolderType.MDFolder_Type_Folder:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Type_Directory:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Type_Attributes:
                            case MetaDataServices.MetaDataFolderType.MDType:
                            case MetaDataServices.MetaDataFolderType.MDFolder_Types:                                
                            case MetaDataServices.MetaDataFolderType.MDFolder_SubDirectories:
                                // Type and subdirectory folders are dispatched on their
                                // upper-cased name, so "companies" and "Companies" take the same
                                // branch. Each named branch checks its own view flag; any other
                                // name goes to the default and is always shown.
                                switch (fldr.FolderName.ToUpper()) {
                                    case "COMPANIES":
                                        // A "Companies" folder is flattened when Companies is the
                                        // whole view and shown with a placeholder when the view
                                        // includes it.
                                        if (((int)subView & (int)VirtualFolders.Companies) > 0)
                                        {
                                            if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                            {
                                                eNode.allFilesAdded = false;
                                            }
                                            if (subView == VirtualFolders.Companies)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    case "CONTACTS":
                                        // When the Contacts flag is missing, a "Contacts" folder
                                        // is still flattened in a Companies-only view, and is
                                        // added with a placeholder under a company directory; in
                                        // any other position the break drops it.
                                        if (((int)subView & (int)VirtualFolders.Contacts) > 0)
                                        {
                                            if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                            {
                                                eNode.allFilesAdded = false;
                                            }
                                            if (subView == VirtualFolders.Contacts)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        else 
                                        {
                                            if (subView == VirtualFolders.Companies)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else 
                                            {
                                                if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory)
                                                {
                                                    if (subView == VirtualFolders.Contacts)
                                                    {
                                                        this.ClearSubNodes(eNode);
                                                        fldrs = db.GetSubFolders(eNode.uniqueId);
                                                        i = -1;
                                                        continue;
                                                    } else 
                                                    {
                                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                        node.Nodes.Add((TreeNode)eNode);
                                                        continue;
                                                    }
                                                }
                                            }
                                        }
                                        break;
                                    case "SCANNED CONTENT":
                                        // The "Scanned Content" folder is governed by the Folders
                                        // flag rather than a flag named after it.
                                        if (((int)subView & (int)VirtualFolders.Folders) > 0)
                                        {
                                            if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                            {
                                                eNode.allFilesAdded = false;
                                            }
                                            if (subView == VirtualFolders.Folders)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    case "TYPES":
                                        // The "Types" folder is governed by the Applications flag.
                                        if (((int)subView & (int)VirtualFolders.Applications) > 0)
                                        {
                                            if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                            {
                                                eNode.allFilesAdded = false;
                                            }
                                            if (subView == VirtualFolders.Applications)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    case "PROJECTS":
                                        // Unlike the project-type folder case above, the
                                        // "Projects" name is accepted only under a parent whose
                                        // index id is "START".
                                        if (((int)subView & (int)VirtualFolders.Project) > 0 && (node.indexId.Equals("START")))
                                        {
                                            eNode.allFilesAdded = false;
                                            if (subView == VirtualFolders.Project)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    case "WORKSPACE":
                                        if (((int)subView & (int)VirtualFolders.Workspace) > 0)
                                        {
                                            eNode.allFilesAdded = false;
                                            if (subView == VirtualFolders.Workspace)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    case "GROUPINGS":
                                        // "Groupings" likewise needs a parent with index id
                                        // "START" and the Grouping flag.
                                        if (((int)subView & (int)VirtualFolders.Grouping) > 0 && (node.indexId.Equals("START")))
                                        {
                                            eNode.allFilesAdded = false;
                                            if (subView == VirtualFolders.Grouping)
                                            {
                                                this.ClearSubNodes(eNode);
                                                fldrs = db.GetSubFolders(eNode.uniqueId);
                                                i = -1;
                                                continue;
                                            }
                                            else
                                            {
                                                eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                node.Nodes.Add((TreeNode)eNode);
                                                continue;
                                            }
                                        }
                                        break;
                                    // Any other type-folder name is shown with a placeholder
                                    // regardless of the view flags.
                                    default:
                                        if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                        {
                                            eNode.allFilesAdded = false;
                                        }
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        node.Nodes.Add((TreeNode)eNode);
                                        continue;
                                }
                                // Reached only when a named branch above broke out, which leaves
                                // that folder out of the tree.
                                break;

                            default:
                                // The strict greater-than leaves a folder of exactly
                                // MDSpecial_Start type without a placeholder, and shortcut folders
                                // never get one.
                                if (fldr.FolderType > MetaDataServices.MetaDataFolderType.MDSpecial_Start && fldr.FolderType != MetaDataServices.MetaDataFolderType.MDFolder_Shortcuts)
                                {
                                    eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                }
                                // Workspace folders are added only when the Workspace flag is in
                                // the view; every other type reaching this default is always
                                // added.
                                if (fldr.FolderType == MetaDataServices.MetaDataFolderType.MDSpecial_Workspace)
                                {
                                    if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual)
                                    {
                                        eNode.allFilesAdded = false;
                                    }
                                    if ((subView & VirtualFolders.Workspace) > 0)
                                    {                                            
                                        node.Nodes.Add((TreeNode)eNode);
                                    }
                                }
                                else
                                {
                                    node.Nodes.Add((TreeNode)eNode);
                                }
                                
                                continue;
                        }                        
                    } else if (node.nodeType == MetaDataServices.MetaDataFolderType.SECTOR)
                    {
                        // Children of a SECTOR node are added without placeholders and with
                        // allFilesAdded set, so they are leaves in the tree.
                        eNode.allFilesAdded = true;
                        node.Nodes.Add((TreeNode)eNode);
                    }
                    else {
                        // Ordinary folders get a placeholder only when the database reports child
                        // folders.
                        if (fldr.ChildFolderCount > 0) {
                            eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                        }
                        node.Nodes.Add((TreeNode)eNode);
                    }
                }

                // update the file images
                foreach (System.Windows.Forms.TreeNode item in node.Nodes) {
                    // Placeholders are plain TreeNodes, not ExplorerNodes, so they are skipped
                    // before the cast.
                    if (!item.Text.Equals("$CHILD$"))
                    {
                        ExplorerNode eNode = (ExplorerNode)item;
                        this.AssignTreeNodeImage(eNode);
                    }
                }

                {
                    // The enum member name of the parent type is used for the suffix tests below.
                    string nodeType = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), node.nodeType);

                    {
                        #region Adds All button.
                        // When a node ends up with no children at all, the host is told to show
                        // its items instead. This applies to virtual-and-above types, entity,
                        // type-section and sub-sector nodes, but not to "_Directory" or
                        // "_SubDirectories" types, and only once: allFilesAdded is set before the
                        // notification, so expanding the same empty node again sends nothing.
                        if (node.Nodes.Count == 0) {
                            if ((int)node.nodeType >= (int)MetaDataServices.MetaDataFolderType.MDFolder_Virtual || node.nodeType == MetaDataServices.MetaDataFolderType.MD_Entities ||
                                node.nodeType == MetaDataServices.MetaDataFolderType.MDTypeSection || node.nodeType == MetaDataServices.MetaDataFolderType.MD_SubSector) {
                                if (!node.allFilesAdded && !nodeType.EndsWith("_Directory")
                                    && !nodeType.EndsWith("_SubDirectories")) {
                                    node.allFilesAdded = true;
                                    if (this.UpdateCaller != null) {
                                        TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("UPDATEAFTERSELECT", node);
                                        this.UpdateCaller(this, args);
                                    }
                                }
                            }
                        }
                        #endregion
                        // Marks that the children are now folders, which PopulateSubNodes and
                        // SwitchNodeType use to decide what to load next.
                        node.currentState = ExplorerNode.NodeState.DIRECTORIES;
                    }
                }
            }
            catch (System.IO.IOException ioEx) {
                // An IOException whose message starts with "The device is not ready." is
                // swallowed, leaving the node with whatever children were added before the
                // failure; any other IOException is logged and rethrown.
                if (!ioEx.Message.StartsWith("The device is not ready.")) 
                {
                    ExceptionHandler.HandleMethodException("Error adding sub directories to tree view"
                    , ioEx); throw;            
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error adding sub directories to tree view"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to add the sub attributes to a virtual folder node
        /// </summary>
        /// <param name="node">TreeNode object - node to add the sub folders and objects for</param>
        private void AddSubAttrs(ExplorerNode node)
        {
            try {
                // isyeardatezero makes an empty attribute list go through the normal loop, so the
                // empty-node notification depends on the node's total children (including folders
                // added here first) rather than on the attribute count alone. skipChildMarkers
                // stops placeholders on attribute children. hideCalendarFolders drops year, month
                // and day rows except when listing the calendar, a year or a month.
                bool isyeardatezero = false;
                bool skipChildMarkers = false;
                bool hideCalendarFolders = true;

                // clear any existing nodes
                ClearSubNodes(node);
                // State is NONE while loading; it becomes ATTRS at the end unless an early return
                // or an exception stops the method first.
                node.currentState = ExplorerNode.NodeState.NONE;
                // create array list to store folders
                System.Collections.ArrayList attrs = new System.Collections.ArrayList();

                #region How to get nodes with items assigned.
                // As in AddSubDirectories, the preference index is refreshed before the database
                // is read.
                mdPref.RefreshIndex(node.indexId);

                // Special types choose their listing in the switch below; anything below
                // MDSpecial_Start simply lists the attributes under its index id.
                if (((int)node.nodeType) >= (int)MetaDataServices.MetaDataFolderType.MDSpecial_Start) {                    
                    switch (node.nodeType) {
                        case MetaDataServices.MetaDataFolderType.MDSpecial_Calendar:                            
                            // The calendar node lists fixed relative-date folders first, then the
                            // years. Both flags let calendar rows through and keep the empty check
                            // from firing while the relative-date folders are present.
                            isyeardatezero = true;
                            hideCalendarFolders = false;
                            System.Collections.ArrayList calendarFolders = db.GetSubFolders(node.uniqueId);
                            if (calendarFolders.Count > 0) 
                            {
                                // Folders are indexed by name, keeping the first of any duplicate
                                // names, so each relative-date folder is added at most once.
                                System.Collections.Hashtable calendarFoldersByName = new System.Collections.Hashtable(calendarFolders.Count);
                                foreach (MetaDataServices.MetaDataFolder o in calendarFolders) 
                                {
                                    if (!calendarFoldersByName.Contains(o.FolderName)) 
                                    {
                                        calendarFoldersByName.Add(o.FolderName, o);
                                    }
                                }
                                // The fixed list sets the display order. For example, sub folders
                                // named "This Week", "Today" and "Custom" give the children Today
                                // then This Week, and "Custom" is not shown.
                                string[] names = { "Today", "Yesterday", "This Week", "Last Week", "This Month", "Last Month" };
                                foreach (string name in names) 
                                {
                                    if (calendarFoldersByName.Contains(name))
                                    {
                                        MetaDataServices.MetaDataFolder onlyCalendarNamesFolder = (MetaDataServices.MetaDataFolder)calendarFoldersByName[name];

                                        if (onlyCalendarNamesFolder.FolderName.Equals(".") || onlyCalendarNamesFolder.FolderName.Equals(".."))
                                        {
                                            continue;
                                        }
                                        ExplorerNode onlyCalendarNamesFolderNode = (ExplorerNode)NewNodeWithoutImages(onlyCalendarNamesFolder);
                                        onlyCalendarNamesFolderNode.nodeType = onlyCalendarNamesFolder.FolderType;
                                        // Relative-date folders are marked as already showing all
                                        // items.
                                        onlyCalendarNamesFolderNode.allFilesAdded = true;

                                        node.Nodes.Add(onlyCalendarNamesFolderNode);
                                    }
                                }                                
                            } 
                            // Years follow the relative-date folders in the children list.
                            attrs = db.GetSubAttrYears(node.indexId);
                            break;
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder:
                            hideCalendarFolders = false;
                            // A year expands to its months, keeping month rows visible.
                            attrs = db.GetSubAttrMonths(node.indexId);
                            break;
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder:
                            hideCalendarFolders = false;
                            // A month expands to its days without placeholders, so days are leaves
                            // in the tree.
                            attrs = db.GetSubAttrDays(node.indexId);
                            skipChildMarkers = true;
                            break;
                        case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                            // A person or company folder expands into one group node per
                            // associated attribute type, instead of listing attribute values
                            // directly. Each item is checked against the parent's view flags and
                            // path; the switch's continue skips an item, and the default skips any
                            // type not named here.
                            string[] assoc = db.GetSubAttrTypes(node.indexId);
                            string fName = node.FullPath;
                            VirtualFolders subView = node.subNodesView;

                            if (assoc != null) {                                
                                foreach (string item in assoc) {
                                    switch (item.ToLower())
                                    {   
                                        case "company":
                                            // Company groups are hidden when Companies is not in
                                            // the view, or when the path starts with the Groupings
                                            // or Projects branch and contains "Contacts" anywhere
                                            // as a substring.
                                            if ((subView & VirtualFolders.Companies) == 0
                                                || (node.FullPath.StartsWith(@"Jalrolio\Groupings")
                                                && node.FullPath.IndexOf("Contacts") >= 0))
                                                continue;
                                            if (node.FullPath.StartsWith(@"Jalrolio\Projects")
                                                && node.FullPath.IndexOf("Contacts") >= 0)
                                                continue;
                                            break;
                                        case "calendar":
                                            if ((subView & VirtualFolders.Calendar) == 0)
                                                continue;
                                            break;
                                        case "person":
                                            if ((subView & VirtualFolders.Contacts) == 0)
                                                continue;
                                            break;
                                        case "emailaddress":
                                            if ((subView & VirtualFolders.Email) == 0)
                                                continue;
                                            break;
                                        case "website":
                                            if ((subView & VirtualFolders.Websites) == 0)
                                                continue;
                                            break;
                                        case "grouping":
                                            // Grouping groups are hidden when Grouping is not in
                                            // the view and anywhere in the Companies or Contacts
                                            // branches.
                                            if ((subView & VirtualFolders.Grouping) == 0
                                                || node.FullPath.StartsWith(@"Jalrolio\Companies"))
                                                continue;
                                            if (node.FullPath.StartsWith(@"Jalrolio\Contacts"))
                                                continue;
                                            break;
                                        case "project":
                                            if ((subView & VirtualFolders.Project) == 0)
                                                continue;
                                            break;
                                        case "workspace":
                                            if ((subView & VirtualFolders.Workspace) == 0)
                                                continue;
                                            break;
                                        case "directory":
                                            if ((subView & VirtualFolders.Folders) == 0)
                                                continue;
                                            break;
                                        case "keyword":
                                            if ((subView & VirtualFolders.Keywords) == 0)
                                                continue;
                                            break;
                                        default:
                                            continue;
                                    }
                                    // The attribute type is parsed from the item text ignoring
                                    // case, and its display name becomes the group node's label.
                                    MetaDataServices.MetaDataAttr.AttrTypes aType = MetaDataServices.MetaDataAttr.AttrTypes.NONE;
                                    
                                    // None is used as "no folder type chosen yet".
                                    MetaDataFolderType fType = MetaDataFolderType.None;
                                    if (!item.Equals("CALENDAR")) 
                                        aType = (MetaDataServices.MetaDataAttr.AttrTypes)Enum.Parse(typeof(MetaDataServices.MetaDataAttr.AttrTypes), item, true);
                                    string sName = null;
                                    if (!item.Equals("CALENDAR"))
                                    {
                                        sName = MetaDataServices.MetaDataAttr.GetAttrTypeDisplayName(aType);
                                    }
                                    else {
                                        sName = "Calendar";
                                        fType = MetaDataFolderType.MDSpecial_Calendar;
                                    }
                                    // A group is created only if its display name is not already
                                    // an inner segment of this node's path, so a type is not
                                    // nested inside itself. Since fName has no trailing backslash,
                                    // a name X is skipped for the path A\X\B but not for A\B\X.
                                    if (fName.IndexOf(@"\" + sName + @"\") < 0) {
                                        if (fType == MetaDataFolderType.None)
                                        {
                                            try
                                            {
                                               // The folder type is built from the item name
                                               // ignoring case; for example "website" gives
                                               // MDFolder_Website_Attributes. A name with no such
                                               // enum member makes Enum.Parse throw, and the
                                               // generic MDFolder_Attributes type is used instead.
                                               fType = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDFolder_" + item + "_Attributes", true);
                                            }
                                            catch
                                            {
                                               fType = MetaDataFolderType.MDFolder_Attributes;
                                            }
                                        }
                                        // The group node reuses the parent's unique id and index
                                        // id, so it refers to the same object; only its type
                                        // decides what its own expansion will list.
                                        ExplorerNode eNode = this.NewNodeWithoutImages(sName, node.uniqueId, node.indexId, fType);
                                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                        AssignTreeNodeImage(eNode);
                                        node.Nodes.Add(eNode);                                        
                                    }
                                }
                                // Returning here skips the empty check and the ATTRS state, so the
                                // node's state stays NONE and its icons were already set one by
                                // one above. When GetSubAttrTypes returns null, the break falls
                                // through with an empty list and the node is treated as having no
                                // items.
                                return;
                            }
                            break;
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Type_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_News_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder:
                            // These types load nothing here, so the empty list reaches the check
                            // below, marks the node as showing all items and notifies the host.
                            break;
                        default:
                            // For the data-access range the member name is cut after its first
                            // underscore, and the rest is used as both the attribute type and the
                            // table name, read from "ROOT". For example,
                            // MDFolder_DataAccess_Business_Folders gives
                            // "DataAccess_Business_Folders".
                            if (node.nodeType >= MetaDataServices.MetaDataFolderType.MDFolder_DataAccess_Business_Folders
                                && node.nodeType <= MetaDataServices.MetaDataFolderType.MDFolder_DataAccess_Personal_Folders)
                            {
                                string nodeType = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), node.nodeType);
                                int startOfSubStr = nodeType.IndexOf("_");
                                if (startOfSubStr >=0)
                                {
                                    string attrTypeStr = nodeType.Substring(startOfSubStr + 1);
                                    string tableName = nodeType.Substring(startOfSubStr + 1);
                                    attrs = db.GetSubAttrs("ROOT", attrTypeStr, tableName);
                                }
                                else
                                {
                                    attrs = db.GetSubAttrs(node.indexId);
                                }
                            }
                            else
                            {
                                // isAssociations marks types whose query result is final even when
                                // empty. For other types an empty result falls back below: virtual
                                // and keyword nodes switch to a folder listing, and the rest list
                                // all attributes under the index id.
                                bool isAssociations = false;
                                switch (node.nodeType)
                                {
                                    case MetaDataServices.MetaDataFolderType.MDAttr_Project_Directory:
                                        // A project lists the folders made under it, such as its
                                        // search folders, before its attributes.
                                        foreach (MetaDataServices.MetaDataFolder subFolder in db.GetSubFolders(node.uniqueId))
                                            node.Nodes.Add(NewNodeWithImages(subFolder.FolderName, subFolder.FolderId, subFolder.IndexId, subFolder.FolderType));
                                        // The folders added above for a project already have
                                        // icons. attrs stays empty and isAssociations stays false,
                                        // so the fallback below then lists the project's
                                        // attributes after those folders.
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Persons:
                                        isAssociations = true;
                                        // Each association query asks for VALID relevance only,
                                        // for the attribute type matching the node's type.
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.PERSON, 
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Companies:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.COMPANY,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Groupings:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.GROUPING,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Projects:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.PROJECT,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;                                
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Types:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Attributes:
                                        // For a Types node that is not at the root and not under a
                                        // path mentioning both Companies and Contacts, the folder
                                        // children are added first, with placeholders only where
                                        // child folders exist. isyeardatezero then makes the empty
                                        // check count those folders too.
                                        if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Types)
                                        {
                                            isyeardatezero = true;
                                            if (node.indexId != "ROOT" && node.FullPath != null
                                                && !(node.FullPath.IndexOf("Companies") >= 0 && node.FullPath.IndexOf("Contacts") >= 0))
                                            {
                                                System.Collections.ArrayList subFolders = db.GetSubFolders(node.uniqueId);
                                                foreach (MetaDataServices.MetaDataFolder subFolder in subFolders)
                                                {
                                                    if (subFolder.FolderName.Equals(".") || subFolder.FolderName.Equals(".."))
                                                    {
                                                        continue;
                                                    }
                                                    ExplorerNode subNode = (ExplorerNode)NewNodeWithoutImages(subFolder);
                                                    subNode.nodeType = subFolder.FolderType;
                                                    if (subFolder.ChildFolderCount > 0)
                                                    {
                                                        subNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                                                    }
                                                    node.Nodes.Add(subNode);
                                                }
                                            }
                                        }
                                        // Type attributes are listed without placeholders, so they
                                        // cannot be expanded further.
                                        isAssociations = true;
                                        skipChildMarkers = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.ATTR,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Websites:
                                        isAssociations = true;
                                        skipChildMarkers = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.WEBSITE,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddresses:
                                        isAssociations = true;
                                        skipChildMarkers = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.EMAILADDRESS,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_News:
                                        isAssociations = true;
                                        skipChildMarkers = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.News,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Applications:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.APPLICATION,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Years:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.YEAR,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Days:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.DAY,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Attributes:
                                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Months:
                                        isAssociations = true;
                                        attrs = db.GetSubAttrsByType(node.indexId, MetaDataServices.MetaDataAttr.AttrTypes.MONTH,
                                            MetaDataServices.AttrIndexRelevance.VALID);
                                        break;
                                }
                                // Both a null and an empty result count as nothing found here.
                                if ((attrs == null || attrs.Count == 0) && !isAssociations)
                                {
                                    if (node.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Virtual || node.nodeType == MetaDataServices.MetaDataFolderType.MDSpecial_Keywords)
                                    {
                                        // AddSubDirectories clears and relists the node and sets
                                        // its own state, so this method returns at once instead of
                                        // marking the node ATTRS.
                                        this.AddSubDirectories(node);
                                        return;
                                    }
                                    else {
                                        attrs = db.GetSubAttrs(node.indexId);
                                    }
                                }
                            }
                            break;
                    }
                } 
                else {
                    // Types below MDSpecial_Start always list the attributes under their index id.
                    attrs = db.GetSubAttrs(node.indexId);
                }
                #endregion

                // create new list items for each attribute
                if (attrs.Count == 0 && !isyeardatezero) {
                    node.allFilesAdded = true;
                    if (this.UpdateCaller != null) {
                        TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("UPDATEAFTERSELECT", node);
                        this.UpdateCaller(this, args);
                    }
                }
                else {
                    foreach (object o in attrs)
                    {
                        // Every row is cast to MetaDataVirtualFolder, which the attribute listings
                        // used above return.
                        MetaDataServices.MetaDataVirtualFolder attr = (MetaDataServices.MetaDataVirtualFolder)o;

                        // Year, month and day rows are dropped unless the node being listed is the
                        // calendar, a year or a month.
                        if (hideCalendarFolders && (attr.FolderType == MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder 
                            || attr.FolderType == MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Folder
                            || attr.FolderType == MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder))
                        {
                            continue;
                        }
                        // The "No Date" bucket never appears under the calendar node.
                        if (node.nodeType == MetaDataServices.MetaDataFolderType.MDSpecial_Calendar && attr.FolderName.Equals("No Date"))
                        {
                            continue;
                        }
                        string tempFolderName = attr.FolderName;

                        ExplorerNode eNode = this.NewNodeWithoutImages(tempFolderName, attr.AttrId, attr.IndexId, attr.FolderType);

                        // A placeholder is added only when the row reports child attributes and
                        // the listing allows expansion.
                        if (attr.ChildAttrCount > 0 && !skipChildMarkers)
                        {
                            eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                        }

                        // Children of the calendar node keep the allFilesAdded value from the
                        // ExplorerNode constructor; all other attribute children are marked as
                        // already showing all items.
                        if (node.nodeType != MetaDataFolderType.MDSpecial_Calendar) {
                            eNode.allFilesAdded = true;
                        }
                        node.Nodes.Add((System.Windows.Forms.TreeNode)eNode);
                    }
                    // If every row was filtered out and nothing else was added, the node is
                    // treated like an empty one and the host is notified.
                    if (node.Nodes.Count == 0) {
                        node.allFilesAdded = true;
                        if (this.UpdateCaller != null) {
                            TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("UPDATEAFTERSELECT", node);
                            this.UpdateCaller(this, args);
                        }
                    }
                    else {
                        // update the file image type for the new nodes
                        foreach (System.Windows.Forms.TreeNode item in node.Nodes)
                        {
                            ExplorerNode eNode = (ExplorerNode)item;
                            this.AssignTreeNodeImage(eNode);
                        }
                    }
                }
                // Records that the children are attributes, which PopulateSubNodes and
                // SwitchNodeType read to decide what to load next.
                node.currentState = ExplorerNode.NodeState.ATTRS;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing add sub attrs"
                    , ex); throw;
            }
        }

        
        /// <summary>
        /// Method to remove the highlight from the tree node item
        /// </summary>
        /// <param name="node">node to unhighlight</param>
        private void UnHighLightTreeNode(System.Windows.Forms.TreeNode node)
        {
            try {
                // Resets to fixed black-on-white colours rather than restoring any colours the
                // node had before highlighting.
                node.ForeColor = System.Drawing.Color.Black;
                node.BackColor = System.Drawing.Color.White;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error unhighlighting tree node item"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to highlight the tree node item
        /// </summary>
        /// <param name="node">node to highlight</param>
        private void HighLightTreeNode(System.Windows.Forms.TreeNode node)
        {
            try {
                // Fixed white-on-dark-blue colours; UnHighLightTreeNode resets them to black on
                // white.
                node.ForeColor = System.Drawing.Color.White;
                node.BackColor = System.Drawing.Color.DarkBlue;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error highlighting tree node item"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to get hold of all the expanded nodes under the selected node in treeview
        /// </summary>
        /// <param name="node">ExplorerNode object - the selected node in treeview</param>
        /// <param name="expandedTable">Hashtable object - the expanded nodes under the selected node</param>
        private void Refresh_GetExpanded(ExplorerNode node, System.Collections.Hashtable expandedTable)
        {
            try {
                // Only expanded nodes are recorded, and recursion goes only through expanded
                // nodes, so collapsed subtrees are not walked. Entries are keyed by unique id;
                // when the same object appears twice in the tree, Hashtable.Add throws on the
                // repeated key and the empty catch ignores it.
                if (node.IsExpanded) {
                    try {
                        expandedTable.Add(node.uniqueId, node.Text);
                    }
                    catch { }
                    for (int i = 0; i < node.Nodes.Count; i++) {
                        // Placeholder children are plain TreeNodes and are skipped before the cast
                        // to ExplorerNode.
                        if (!node.Nodes[i].Text.Equals("$CHILD$")) {
                            Refresh_GetExpanded((ExplorerNode)node.Nodes[i], expandedTable);
                        }
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error refreshing get expanded"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to refresh the expanded nodes in treeview
        /// </summary>
        /// <param name="node">ExplorerNode object - the selected node in treeview</param>
        /// <param name="expandedNodes">Hashtable object - the expanded nodes under the selected node</param>
        private void Refresh_Expand(ExplorerNode node, System.Collections.Hashtable expandedNodes)
        {
            try {
                // Each recorded id is removed once used, so an object shown in several places is
                // re-expanded only at the first place reached in depth-first order. The node is
                // repopulated before Expand so its children are fresh, then the same check runs on
                // each child.
                if (expandedNodes.Contains(node.uniqueId)) {
                    expandedNodes.Remove(node.uniqueId);
                    this.PopulateSubNodes(node);
                    node.Expand();
                    for (int i = 0; i < node.Nodes.Count; i++) {
                        if (!node.Nodes[i].Text.Equals("$CHILD$")) {
                            Refresh_Expand((ExplorerNode)node.Nodes[i], expandedNodes);
                        }
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error refreshing expanded"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to drag drop the list view items in the target node in treeview
        /// </summary>
        /// <param name="targetNode">ExplorerNode object - the target node in tree view</param>
        /// <param name="listViewNode">ExplorerNode object - the list view node object</param>
        /// <param name="selectedItems">ListView.SelectedListViewItemCollection - the list view items collection selected</param>
        private void DragDropListViewItems(ExplorerNode targetNode, ExplorerNode listViewNode, System.Windows.Forms.ListView.SelectedListViewItemCollection selectedItems)
        {
            try {
                // A drop counts as a merge when the target is a company node and a selected item
                // is a company-type MetaDataListViewItem, or the same for persons. The item check
                // compares the runtime type's full name, so derived classes do not match. Merges
                // need confirmation; all other drops go straight to the drop manager.
                bool isSpecialList = false;

                // Confirm if the user wants to operate a merge
                switch (targetNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                        foreach (ListViewItem o in selectedItems) {
                            switch (o.GetType().ToString()) {
                                case "MetaDataForms.MetaDataListViewItem":
                                    MetaDataListViewItem mdlvi = (MetaDataListViewItem)o;
                                    switch (mdlvi.ItemType) {
                                        case "MDAttr_Company":
                                        case "MDAttr_Company_Attributes":
                                        case "MDAttr_Company_Directory":
                                            isSpecialList = true;
                                            break;
                                    }
                                    break;
                            }

                        }
                        break;
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                        foreach (ListViewItem o in selectedItems) {
                            switch (o.GetType().ToString()) {
                                case "MetaDataForms.MetaDataListViewItem":
                                    MetaDataListViewItem mdlvi = (MetaDataListViewItem)o;
                                    switch (mdlvi.ItemType) {
                                        case "MDAttr_Person":
                                        case "MDAttr_Person_Attributes":
                                        case "MDAttr_Person_Directory":
                                            isSpecialList = true;
                                            break;
                                    }
                                    break;
                            }

                        }
                        break;
                }

                if (isSpecialList) {
                    // A single item is named in the prompt; several items get a generic question.
                    // Answering No drops nothing.
                    if (selectedItems.Count == 1) {
                        if (System.Windows.Forms.MessageBox.Show("Are you sure you want to merge " + selectedItems[0].Text + " into " + targetNode.Text, "Warning!"
                            , System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                            == System.Windows.Forms.DialogResult.Yes) { 
                        
                            // Drag Drop the List View Items selected
                            foreach (ListViewItem curLVItem in selectedItems)
                            {
                                this.dropManager.DragDropListViewItem(targetNode, listViewNode, curLVItem);
                            }                         
                        }
                    }
                    else if (System.Windows.Forms.MessageBox.Show("Are you sure you want to merge the selected items into " + targetNode.Text, "Warning!"
                        , System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                        == System.Windows.Forms.DialogResult.Yes)
                    {
                        // Drag Drop the List View Items selected
                        foreach (ListViewItem curLVItem in selectedItems)
                        {
                            this.dropManager.DragDropListViewItem(targetNode, listViewNode, curLVItem);
                        }
                    }
                }
                else {
                    // Drag Drop the List View Items selected
                    foreach (ListViewItem curLVItem in selectedItems) {
                        // Non-merge drops are passed one item at a time, with no confirmation.
                        this.dropManager.DragDropListViewItem(targetNode, listViewNode, curLVItem);
                    }                
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing dragged list view items in treeview"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to find a specific tree node in the tree view
        /// </summary>
        /// <param name="nextnode">TreeNode object</param>
        /// <param name="nodePath">string - path of the node to find the matching</param>
        /// <returns>TreeNode object</returns>
        private TreeNode FindNode(TreeNode nextnode, string nodePath)
        {
            try {
                // Expand raises BeforeExpand, which populates the node from the database if
                // needed, so children exist before they are searched.
                nextnode.Expand();

                if (nodePath != null) {
                    foreach (TreeNode t in nextnode.Nodes) {
                        // Prefix match on FullPath. The first child in collection order whose path
                        // is a prefix of the target is followed. For example, a target
                        // "Jalrolio\Companies\Acme" is matched by the child "Jalrolio\Companies".
                        if (nodePath.StartsWith(t.FullPath)) {
                            // A matching child with no children is returned at once, even if the
                            // path goes deeper; for example, "Jalrolio\Companies\Acme\X" returns
                            // the Acme node when it has no children. A child with children,
                            // including only a placeholder, is populated and searched in turn.
                            if (t.GetNodeCount(false) == 0) {
                                return t;
                            }
                            else {
                                PopulateSubNodes((ExplorerNode)t);
                            }
                            return FindNode(t, nodePath);
                        }
                    }
                }
                // When no child matches, the node itself is returned, so the result is the deepest
                // node along the path rather than null.
                return nextnode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error going to node: " + nodePath
                    , ex); throw;
            }
            
        }

        /// <summary>
        /// Method to populate a context menu based on current selection on treeview
        /// </summary>
        private void PopulateContextMenu()
        {
            try {
                // The node under the mouse is found from the current cursor position, converted to
                // client coordinates, rather than from the selection.
                System.Drawing.Point MousePnt = System.Windows.Forms.Cursor.Position;
                System.Drawing.Point TVPnt = tView.PointToClient(MousePnt);

                TreeNode tn = tView.GetNodeAt(TVPnt.X, TVPnt.Y);
                // Right-clicking empty space hides every menu item and stops here.
                if (tn == null) {
                    foreach (MenuItem m in tView.ContextMenu.MenuItems) {
                        m.Visible = false;
                    }
                    return;
                }

                foreach (MenuItem m in tView.ContextMenu.MenuItems) {
                    m.Visible = true;
                }

                ExplorerNode eNode = (ExplorerNode)tn;

                // The menu is addressed by fixed positions 0 to 12, so the menu attached to the
                // tree needs at least 13 items in this order or an index exception follows.
                MenuItem selectItem = tView.ContextMenu.MenuItems[0];
                // "Select" is offered for nodes that are already expanded or have no children;
                // "Open" for collapsed nodes that can expand.
                if (eNode.IsExpanded || eNode.Nodes.Count == 0)
                {
                    selectItem.Text = "Select";
                }
                else {
                    selectItem.Text = "Open";
                }            

                MenuItem addTo = tView.ContextMenu.MenuItems[1];

                MenuItem delete = tView.ContextMenu.MenuItems[2];

                if (CanDeleteNode(eNode))
                {
                    delete.Enabled = true;
                }
                else
                {
                    delete.Enabled = false;
                }

                MenuItem copy = tView.ContextMenu.MenuItems[3];

                if (CanCopyNode(eNode))
                {
                    copy.Enabled = true;
                }
                else
                {
                    copy.Enabled = false;
                }

                MenuItem paste = tView.ContextMenu.MenuItems[4];
                // Paste is enabled only when the clipboard holds list-view items or a tree node
                // copied by this class, and the node under the mouse accepts pastes.
                IDataObject idata = Clipboard.GetDataObject();

                if (idata.GetDataPresent(typeof(ListViewClipboardCollection))
                    || idata.GetDataPresent(typeof(TreeViewClipboardItem))) 
                {
                    if (CanPasteNode(eNode))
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

                MenuItem sep = tView.ContextMenu.MenuItems[5];

                MenuItem showall = tView.ContextMenu.MenuItems[6];

                // For nodes that support it, the label toggles on allFilesAdded: "Hide All Items"
                // when the node already shows all items, "Show All Items" otherwise.
                if (CanShowAllNode(eNode))
                {
                    showall.Enabled = true;
                    if (eNode.allFilesAdded)
                        showall.Text = "Hide All Items";
                    else
                        showall.Text = "Show All Items";
                }
                else
                {
                    showall.Enabled = false;
                }

                MenuItem sep1 = tView.ContextMenu.MenuItems[7];
                MenuItem emailItem = tView.ContextMenu.MenuItems[8];
                // The e-mail item stays hidden in every case; CanSendEmailNode only decides
                // whether the separator above it is shown.
                emailItem.Visible = false;

                if (CanSendEmailNode(eNode))
                {
                    sep1.Visible = true;
                } else {
                    sep1.Visible = false;
                    emailItem.Visible = false;
                }

                MenuItem searchWeb = tView.ContextMenu.MenuItems[9];

                if (CanSearchWebNode(eNode))
                {
                    searchWeb.Visible = true;
                } else {
                    searchWeb.Visible = false;
                }

                MenuItem openBrowser = tView.ContextMenu.MenuItems[10];
                MenuItem goTo = tView.ContextMenu.MenuItems[11];
                // Person, company and website folders get a "Go To" item labelled with their kind;
                // every other node type hides it.
                if (eNode.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder)
                {
                    openBrowser.Visible = true;
                    goTo.Visible = true;
                    goTo.Text = "Go To Contact";
                }
                else if (eNode.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder)
                {
                    openBrowser.Visible = true;
                    goTo.Visible = true;
                    goTo.Text = "Go To Company";
                }
                else if (eNode.nodeType == MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder)
                {
                    openBrowser.Visible = true;
                    goTo.Visible = true;
                    goTo.Text = "Go To Website";
                }
                else
                {
                    openBrowser.Visible = false;
                    goTo.Visible = false;
                }

                MenuItem home = tView.ContextMenu.MenuItems[12];
                // The home item is shown only for MDType nodes named Companies, Contacts,
                // Groupings or Projects.
                if (eNode.nodeType == MetaDataServices.MetaDataFolderType.MDType)
                {
                    if (eNode.Text.Equals("Companies") || eNode.Text.Equals("Contacts")
                        || eNode.Text.Equals("Groupings") || eNode.Text.Equals("Projects"))
                    {
                        openBrowser.Visible = true;
                        home.Visible = true;
                    }
                    else
                    {
                        openBrowser.Visible = false;
                        home.Visible = false;
                    }
                }
                else
                {
                    openBrowser.Visible = false;
                    home.Visible = false;
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error showing toolbar tip in showinfo"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to refresh the treeview
        /// </summary>
        public void Refresh(System.Windows.Forms.TreeNode node)
        {
            try {
                // Expanded descendants are recorded by unique id only when the node itself is
                // expanded; for a collapsed node the table stays empty and its children come back
                // collapsed.
                System.Collections.Hashtable expandedTable = new System.Collections.Hashtable();
                if (node.IsExpanded)
                {
                    Refresh_GetExpanded((ExplorerNode)node, expandedTable);
                }
                // Whether this actually reloads depends on the node's type, icon and state;
                // DeleteTreeNode sets a state of NONE before calling Refresh so the reload is
                // certain.
                this.PopulateSubNodes((ExplorerNode)node);
                // The node's own id is recorded but only its children are visited here, so the
                // node keeps its current expanded state.
                for (int i = 0; i < node.Nodes.Count; i++) {
                    if (!node.Nodes[i].Text.Equals("$CHILD$")) {
                        Refresh_Expand((ExplorerNode)node.Nodes[i], expandedTable);
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing refresh"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to populate the root nodes in the tree view
        /// </summary>
        public int PopulateRootNodes()
        {
            try {
                // The selection is cleared before the nodes are removed, so no removed node is
                // left selected.
                tView.SelectedNode = null;
                tView.Nodes.Clear();

                // get the root db.meta.folders
                System.Collections.ArrayList rootDirs = db.GetRootFolders();

                // for each folder in the root folders
                //  create new node and add subdirectories
                for (int i = 0; i < rootDirs.Count; i++)
                {
                    MetaDataServices.MetaDataFolder fldr = (MetaDataServices.MetaDataFolder)rootDirs[i];
                    // Root nodes are built directly with the current view flags and get their
                    // icons immediately.
                    ExplorerNode eNode = new ExplorerNode(fldr.FolderName, fldr.FolderId, fldr.IndexId, fldr.FolderType, this.activeVFolders);

                    if (fldr.FolderType.Equals("DRIVE")) {
                        Win32Functions.DriveTypes drType = Win32Functions.GetTypeOfDrive(fldr.FolderName);
                        eNode.ImageIndex = fileImageHandler.GetImageIndex("Drive" + (int)drType, fldr.FolderName);
                        eNode.SelectedImageIndex = eNode.ImageIndex;

                    }
                    else {
                        eNode.ImageIndex = fileImageHandler.GetImageIndex(fldr.FolderType, fldr.FolderName);
                        eNode.SelectedImageIndex = fileImageHandler.GetOpenImageIndex(fldr.FolderType, fldr.FolderName);

                    }
                    // The root is added to the tree first, then given a placeholder if the
                    // database reports child folders, so it shows an expand button without loading
                    // its children.
                    tView.Nodes.Add(eNode);
                    if (fldr.ChildFolderCount > 0) {
                        eNode.Nodes.Add(new System.Windows.Forms.TreeNode("$CHILD$"));
                    }
                }

                // return the number of root nodes
                return rootDirs.Count;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error getting root folders"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to populate the child nodes in the tree view of a specific parent node
        /// </summary>
        /// <param name="node">ExplorerNode object - the parent node in tree view</param>
        public void PopulateSubNodes(ExplorerNode node)
        {
            // Forwards with false as the second argument.
            PopulateSubNodes(node, false);
        }

        /// <summary>
        /// Method to populate the child nodes in the tree view of a specific parent node
        /// </summary>
        /// <param name="node">ExplorerNode object - the parent node in tree view</param>
        /// <param name="unassigned">bool - If we should exclude assigned contacts or not</param>
        public void PopulateSubNodes(ExplorerNode node, bool unassigned)
        {
            try {
                // Tree redraw is suspended and a wait cursor shown while children are rebuilt;
                // both are restored at the end of a successful call.
                tView.BeginUpdate();
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                // Directory-like types, MDType and subdirectory nodes always reload their folders,
                // and a person directory does so when it has a meta icon and is not already in
                // DIRECTORIES state. Otherwise a meta-icon node not in DIRECTORIES reloads its
                // attributes, and a node without a meta icon in state NONE reloads its folders.
                // Any other combination keeps the existing children; for example, a plain folder
                // node already in DIRECTORIES state is not read again when it is expanded a second
                // time.
                if ((fileImageHandler.HasMetaIcon(node) && node.currentState != ExplorerNode.NodeState.DIRECTORIES && 
                    node.nodeType == MetaDataFolderType.MDFolder_Person_Directory) ||
                    (node.nodeType == MetaDataFolderType.MDFolder_Company_Directory || node.nodeType == MetaDataFolderType.MDSpecial_Workspace || 
                    node.nodeType == MetaDataFolderType.MDFolder_Grouping_Directory || node.nodeType == MetaDataFolderType.MDFolder_Project_Directory || 
                    node.nodeType == MetaDataFolderType.MDFolder_Application_Directory || node.nodeType == MetaDataFolderType.MDFolder_EmailAddress_Directory || 
                    node.nodeType == MetaDataFolderType.MDFolder_Website_Directory || node.nodeType == MetaDataFolderType.MDFolder_Calendar_Year_Directory ||
                    node.nodeType == MetaDataFolderType.MDFolder_Type_Directory || node.nodeType == MetaDataFolderType.MDFolder_Calendar_Month_Directory ||
                    node.nodeType == MetaDataFolderType.MDFolder_Calendar_Day_Directory || node.nodeType == MetaDataFolderType.MDFolder_News_Directory ||
                    node.nodeType == MetaDataServices.MetaDataFolderType.MDType || node.nodeType == MetaDataFolderType.MDFolder_SubDirectories ||
                    node.nodeType == MetaDataFolderType.MDAttr_Grouping_Directory))
                {
                    ClearSubNodes(node);
                    AddSubDirectories(node);
                }
                else 
                    if (fileImageHandler.HasMetaIcon(node) && node.currentState != ExplorerNode.NodeState.DIRECTORIES) {
                        ClearSubNodes(node);
                        AddSubAttrs(node);
                    } else if (!fileImageHandler.HasMetaIcon(node) && node.currentState != ExplorerNode.NodeState.DIRECTORIES && node.currentState != ExplorerNode.NodeState.ATTRS) {
                        ClearSubNodes(node);
                        AddSubDirectories(node);
                    }

                tView.EndUpdate();
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error populating subnodes"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to switch a node between its attribute and directory views
        /// </summary>
        /// <param name="node">ExplorerNode object - the parent node in tree view</param>
        public void SwitchNodeType(ExplorerNode node)
        {
            try {
                // Nothing happens unless some node is selected, though the node switched is the
                // argument, which need not be the selected one.
                if (tView.SelectedNode != null) {
                    if (UpdateCaller != null)
                    {
                        // The host is told before the children change, so it can act on the node's
                        // current content first.
                        TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("UPDATEBEFOREPOPULATE", node);
                        this.UpdateCaller(this, args);
                    }

                    // The node toggles between its two listings: folders or nothing loaded switch
                    // to attributes, and attributes switch back to folders.
                    if (node.currentState == ExplorerNode.NodeState.DIRECTORIES || node.currentState == ExplorerNode.NodeState.NONE)
                    {
                        AddSubAttrs(node);
                    }
                    else 
                    {
                        AddSubDirectories(node);
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error adding nodes to treeView"
                    , ex); throw;
            }
        }

        /// <summary>
        ///  Method to select a node in treeview
        /// </summary>
        /// <param name="node">node object to be selected in treeview</param>
        public void SelectNode(ExplorerNode node)
        {
            try {
                // Setting SelectedNode raises BeforeSelect and AfterSelect, so the previous node
                // is pushed onto the back history as with a mouse selection.
                tView.SelectedNode = node;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error selecting node on treeview"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if you can navigate back to a previous tree node
        /// </summary>
        /// <returns></returns>
        public bool CanGoBack()
        {
            try {
                // True when at least one path is on the back stack, without checking that the path
                // still resolves to a node.
                if (backStack.Count > 0) {
                    return true;
                }
                return false;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error checking to see if navigate back"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if you can navigate forward to a deeper node
        /// </summary>
        /// <returns>bool</returns>
        public bool CanGoForward()
        {
            try {
                // True when at least one path is on the forward stack.
                if (forwardStack.Count > 0) {
                    return true;
                }
                return false;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error checking to see if navigate forward"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to navigate back to a previously selected node
        /// </summary>
        /// <returns>bool</returns>
        public bool GoBack()
        {
            try {
                // Requires a selected node, since its FullPath is pushed onto the forward stack.
                // The popped path is used unless it equals the current path, in which case the
                // next one is popped instead. For example, with back stack [A, B] and current node
                // C, B is popped, C goes onto the forward stack, and the tree moves to B without
                // collapsing. The return value is false when a step was taken and true when the
                // back stack was empty.
                if (backStack.Count > 0) {
                    // Set for the whole step so AfterSelect neither pushes the node being left
                    // onto the back stack nor clears the forward stack.
                    this.followingNav = true;
                    string path = (string)backStack.Pop();

                    // The oldest forward entry is dropped first when the stack is full, keeping it
                    // at stackLimit entries.
                    if (forwardStack.Count >= stackLimit) {
                        forwardStack.DeQueue();
                    }
                    forwardStack.Push(tView.SelectedNode.FullPath);                    

                    if (tView.SelectedNode.FullPath == path)
                    {
                        // If only the current path was on the stack, nothing navigates, but the
                        // current path has still been pushed onto the forward stack.
                        if (backStack.Count > 0)
                        {
                            string path2 = (string)backStack.Pop();
                            this.GoToNode(path2, false);
                        }
                    }
                    else
                    {
                        this.GoToNode(path, false);
                    }
                    
                    this.followingNav = false;
                    return false;
                }
                return true;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error going back to the last node"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to navigate forward to a previously selected node
        /// </summary>
        /// <returns>bool</returns>
        public bool GoForward()
        {
            try {
                // Mirror of GoBack: takes from the forward stack and pushes the current path onto
                // the back stack. It also needs a selected node and returns false when a step was
                // taken, true when there was nothing to go forward to.
                if (forwardStack.Count > 0) {
                    this.followingNav = true;
                    string path = (string)forwardStack.Pop();

                    // Keeps the back stack at no more than stackLimit entries.
                    if (backStack.Count >= stackLimit) {
                        backStack.DeQueue();
                    }
                    backStack.Push(tView.SelectedNode.FullPath);
                    // When the popped path is the current node, the next forward entry is used if
                    // there is one.
                    if (tView.SelectedNode.FullPath == path)
                    {
                        if (forwardStack.Count > 0)
                        {
                            this.GoToNode((string)forwardStack.Pop(), false);
                        }
                    }
                    else
                    {
                        this.GoToNode(path, false);
                    }

                    this.followingNav = false;

                    return false;
                }
                return true;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error going forward to the last node"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to set the current node as the new home location
        /// </summary>
        public string SetHome()
        {
            try {
                // Requires a selected node; its FullPath becomes the home path and is saved under
                // the "HOME NODE" preference, then returned to the caller.
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;
                HomeNode = eNode.FullPath;
                mdPref.SetPref("HOME NODE", HomeNode);
                return HomeNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error setting home"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to go to the current set home path
        /// </summary>
        public void GoHome()
        {
            try {                
                // Uses the collapsing overload, so the tree is collapsed before the home path is
                // opened.
                GoToNode(HomeNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error setting home node"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to go to a specific tree node based on string input
        /// </summary>
        /// <param name="nodePath">string - path of the node</param>
        public void GoToNode(string nodePath)
        {
            try {
                // Navigation started from here collapses the whole tree first, unlike history
                // steps which keep the current expansion.
                this.GoToNode(nodePath, true);
            } catch (Exception ex) {
                ExceptionHandler.HandleMethodException("Error going to node: " + nodePath
                    , ex); throw;
            }
        }

        public void GoToNode(string nodePath, bool collapseAll) {
            try {                
                // An empty tree is left alone. Otherwise redraw is suspended while the tree is
                // optionally collapsed and the path is resolved, then the found node is selected
                // and scrolled into view.
                if (tView.Nodes.Count > 0) {
                    tView.BeginUpdate();
                    if (collapseAll)
                    {
                        tView.CollapseAll();
                    }
                    // The selection raises AfterSelect, which records history unless followingNav
                    // is set.
                    tView.SelectedNode = this.FindNode(nodePath);
                    tView.EndUpdate();
                    if (tView.SelectedNode != null)
                    {
                        tView.SelectedNode.EnsureVisible();
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error going to node: " + nodePath
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to find a specific tree node in the tree view
        /// </summary>
        /// <param name="nodePath">string - path of the node to find the matching</param>
        /// <returns>TreeNode object</returns>
        public TreeNode FindNode(string nodePath)
        {
            try {
                // The search starts from the first root node only, and the root itself is not
                // tested against the path. A root with no children or only a placeholder is loaded
                // first. A path that matches none of the first root's children returns that root.
                TreeNode nextnode = tView.Nodes[0];
                if (nextnode.Nodes.Count == 0 || (nextnode.Nodes.Count == 1 && nextnode.Nodes[0].Text.Equals("$CHILD$")))
                {
                    this.PopulateSubNodes((ExplorerNode)nextnode);
                } 
                return FindNode(nextnode, nodePath);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error finding node in treeview"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to copy the current selected node in treeview to clip board
        /// </summary>
        public void CopyTreeNodeToClipboard()
        {
            try {
                // Nothing is copied when no node is selected.
                if (tView.SelectedNode != null)
                {
                    ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;
                    CopyTreeNodeToClipboard(eNode);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error copying selected tree node to clipboard"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to copy a node to clipboard
        /// </summary>
        /// <param name="eNode">the node to be copied to clipboard</param>
        public void CopyTreeNodeToClipboard(ExplorerNode eNode)
        {
            try {
                // The data object is registered under the full type name of TreeViewClipboardItem,
                // which is the format name that GetDataPresent and GetData use when called with
                // that type.
                TreeViewClipboardItem clipBoardItem = new TreeViewClipboardItem();
                // Only the window handle of the node goes on the clipboard. Pasting resolves it
                // back with TreeNode.FromHandle while the node is in this tree, else from clipboardNode.
                clipBoardItem.nodeHandle = eNode.Handle;
                // Kept here as well as on the clipboard so a paste can still find the node after
                // it has been removed from the tree.
                this.clipboardNode = eNode;
                Clipboard.SetDataObject(new System.Windows.Forms.DataObject(typeof(TreeViewClipboardItem).FullName, clipBoardItem));
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error copying tree node to clipboard"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to determine if the current selected node is deletable (meaning to remove the index)
        /// </summary>
        /// <returns>bool</returns>
        public bool CanDeleteNode()
        {
            try {
                // Without a selection nothing can be deleted.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanDeleteNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the specific node provided is deletable (meaning to remove the index)
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the deletable status for</param>
        /// <returns>bool</returns>
        public bool CanDeleteNode(ExplorerNode eNode)
        {
            try {
                // The listed entity and container types are always deletable. Calendar, keyword,
                // type and date types are deletable only when their parent is a workspace node,
                // which removes them from that workspace. Any other type is never deletable.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.ROOT:
                    case MetaDataServices.MetaDataFolderType.VIEW:
                    case MetaDataServices.MetaDataFolderType.MD_Company:
                    case MetaDataServices.MetaDataFolderType.MD_Application:
                    case MetaDataServices.MetaDataFolderType.MD_Person:
                    case MetaDataServices.MetaDataFolderType.MD_Website:
                    case MetaDataServices.MetaDataFolderType.MD_Grouping:
                    case MetaDataServices.MetaDataFolderType.MD_Project:
                    case MetaDataServices.MetaDataFolderType.MD_Email:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Attributes:
                        {
                            return true;
                        }
                    case MetaDataServices.MetaDataFolderType.MD_Calendar:
                    case MetaDataServices.MetaDataFolderType.MD_Keyword:
                    case MetaDataServices.MetaDataFolderType.MD_Type:
                    case MetaDataServices.MetaDataFolderType.SECTOR:
                    case MetaDataServices.MetaDataFolderType.MD_Entities:
                    case MetaDataServices.MetaDataFolderType.MDSpecial_Calendar:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDDate_Today:
                    case MetaDataServices.MetaDataFolderType.MDDate_Yesterday:
                    case MetaDataServices.MetaDataFolderType.MDDate_ThisWeek:
                    case MetaDataServices.MetaDataFolderType.MDDate_LastWeek:
                    case MetaDataServices.MetaDataFolderType.MDDate_ThisMonth:
                    case MetaDataServices.MetaDataFolderType.MDDate_LastMonth:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Years:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Months:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Days:
                        {
                            // The parent must be exactly an ExplorerNode, not merely assignable to
                            // one, before its type is read.
                            if (eNode.Parent != null && ((object)eNode.Parent).GetType().Equals(typeof(ExplorerNode))) {
                                ExplorerNode pNode = (ExplorerNode)eNode.Parent;
                                if (pNode.nodeType == MetaDataServices.MetaDataFolderType.MDSpecial_Workspace) {
                                    return true;
                                }
                            }
                            return false;
                        }
                    default:
                        return false;
                }                
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the current selected node is copy-able to clipboard
        /// </summary>
        /// <returns>bool</returns>
        public bool CanCopyNode()
        {
            try {
                // Without a selection nothing can be copied.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanCopyNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to detrmine if the specific node provided is copy-able to clipboard
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the copy-able status for</param>
        /// <returns>bool</returns>
        public bool CanCopyNode(ExplorerNode eNode)
        {
            try {
                // Only the entity and container types listed here can be copied; calendar,
                // keyword, date and workspace nodes cannot.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.ROOT:
                    case MetaDataServices.MetaDataFolderType.VIEW:
                    case MetaDataServices.MetaDataFolderType.MD_Company:
                    case MetaDataServices.MetaDataFolderType.MD_Application:
                    case MetaDataServices.MetaDataFolderType.MD_Person:
                    case MetaDataServices.MetaDataFolderType.MD_Website:
                    case MetaDataServices.MetaDataFolderType.MD_Grouping:
                    case MetaDataServices.MetaDataFolderType.MD_Project:
                    case MetaDataServices.MetaDataFolderType.MD_Email:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Application_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Type_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Website_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_News_Attributes:
                        return true;
                    default:
                        return false;
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the currently selected node has copied clipboard item to paste on it
        /// </summary>
        /// <returns>bool</returns>
        public bool CanPasteNode()
        {
            try {
                // Without a selection nothing can be pasted.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanPasteNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the specified node has copied clipboard item to paste on it
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the copy-able status for</param>
        /// <returns>bool</returns>
        public bool CanPasteNode(ExplorerNode eNode)
        {
            try {
                // Only the workspace and project, grouping, company and person containers accept
                // pastes; scan-run nodes and every other type refuse.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDSpecial_Workspace:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                        return true;
                    case MetaDataServices.MetaDataFolderType.MDFolder_ScanRuns:
                    default:
                        return false;
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the currently selected node is clear-able to all items
        /// </summary>
        /// <returns>bool</returns>
        public bool CanShowAllNode()
        {
            try {
                // Without a selection the show-all command is disabled.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanShowAllNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the specified node provided is clear-able to all items
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the clean-able status for</param>
        /// <returns>bool</returns>
        public bool CanShowAllNode(ExplorerNode eNode)
        {
            try {
                // Entity nodes, project, grouping, company and person containers, and calendar
                // years and months support the show-all toggle; days and dates do not.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.ROOT:
                    case MetaDataServices.MetaDataFolderType.VIEW:
                    case MetaDataServices.MetaDataFolderType.MD_Calendar:
                    case MetaDataServices.MetaDataFolderType.MD_Company:
                    case MetaDataServices.MetaDataFolderType.MD_Application:
                    case MetaDataServices.MetaDataFolderType.MD_Person:
                    case MetaDataServices.MetaDataFolderType.MD_Website:
                    case MetaDataServices.MetaDataFolderType.MD_Type:
                    case MetaDataServices.MetaDataFolderType.SECTOR:
                    case MetaDataServices.MetaDataFolderType.MD_Attribute:
                    case MetaDataServices.MetaDataFolderType.MD_Grouping:
                    case MetaDataServices.MetaDataFolderType.MD_Project:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Attributes:
                        return true;
                    default:
                        return false;
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the selected node is web searchable
        /// </summary>
        /// <returns>bool</returns>
        public bool CanSearchWebNode()
        {
            try {
                // Without a selection web search is disabled.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanSearchWebNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to determine if the specified node is web searchable
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the searchable status for</param>
        /// <returns>bool</returns>
        public bool CanSearchWebNode(ExplorerNode eNode)
        {
            try {
                // Web search is offered for the same node types as the show-all toggle except ROOT
                // and VIEW.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.MD_Calendar:
                    case MetaDataServices.MetaDataFolderType.MD_Company:
                    case MetaDataServices.MetaDataFolderType.MD_Application:
                    case MetaDataServices.MetaDataFolderType.MD_Person:
                    case MetaDataServices.MetaDataFolderType.MD_Website:
                    case MetaDataServices.MetaDataFolderType.MD_Type:
                    case MetaDataServices.MetaDataFolderType.SECTOR:
                    case MetaDataServices.MetaDataFolderType.MD_Attribute:
                    case MetaDataServices.MetaDataFolderType.MD_Grouping:
                    case MetaDataServices.MetaDataFolderType.MD_Project:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Attributes:
                        {
                            return true;
                        }
                    default:
                        {
                            return false;
                        }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be web searched"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the selected node is email sendable
        /// </summary>
        /// <returns>bool</returns>
        public bool CanSendEmailNode()
        {
            try {
                // Without a selection sending e-mail is disabled.
                if (tView.SelectedNode == null)
                    return false;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;

                return CanSendEmailNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node is delete-able"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to determine if the specified node provided is email sendable
        /// </summary>
        /// <param name="eNode">ExplorerNode object> the node to determine the sendable status for</param>
        /// <returns>bool</returns>
        public bool CanSendEmailNode(ExplorerNode eNode)
        {
            try {
                // Persons, e-mail address nodes, and company, project and grouping directories can
                // be e-mailed. AfterSelect uses this to tell the host to enable or disable
                // sending.
                switch (eNode.nodeType) {
                    case MetaDataServices.MetaDataFolderType.MD_Person:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Directory:
                    case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                        return true;
                    default:
                        return false;
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error determining if node can be deleted"
                    , ex); throw;
            }
        }


        /// <summary>
        /// Method to erase all the removable folder tree nodes in treeview
        /// </summary>
        public void DeleteTreeNode()
        {
            try {
                // Nothing happens without a selection; otherwise the selected node goes through
                // the same confirmation and deletion as an explicit node.
                if (tView.SelectedNode == null)
                    return;
                ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;
                DeleteTreeNode(eNode);
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error deleting tree node from treeview"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to erase all the removable folders under a specific tree node
        /// </summary>
        /// <param name="eNode">ExplorerNode object - the selected tree node</param>
        public void DeleteTreeNode(ExplorerNode eNode)
        {
            try {
                // The parent is cast to ExplorerNode whenever it exists, while the grandparent is
                // used only when it is exactly an ExplorerNode. deleted controls whether the tree
                // node is removed afterwards; refreshPath controls whether the grandparent is
                // reloaded.
                bool deleted = false;
                bool refreshPath = false;
                ExplorerNode parentNode = null;
                ExplorerNode parentParentNode = null;

                if (eNode.Parent != null) {
                    parentNode = (ExplorerNode)eNode.Parent;
                }
                if (parentNode != null && parentNode.Parent != null && ((object)parentNode.Parent).GetType().Equals(typeof(ExplorerNode))) {
                    parentParentNode = (ExplorerNode)parentNode.Parent;
                }

                // Answering No leaves both the database and the tree unchanged.
                if (System.Windows.Forms.MessageBox.Show("Are you sure you want to delete " + eNode.Text + "?", "Warning!"
                        , System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                        == System.Windows.Forms.DialogResult.Yes) {

                    switch (eNode.nodeType) {
                        case MetaDataServices.MetaDataFolderType.MD_Company:
                        case MetaDataServices.MetaDataFolderType.MD_Application:
                        case MetaDataServices.MetaDataFolderType.MD_Person:
                        case MetaDataServices.MetaDataFolderType.MD_Website:
                        case MetaDataServices.MetaDataFolderType.MD_Grouping:
                        case MetaDataServices.MetaDataFolderType.MD_Project:
                        case MetaDataServices.MetaDataFolderType.MD_Email:
                            {
                                // Entity nodes at the root are unlinked from "ROOT". Under a
                                // parent, the item is first moved up the parent's index and then
                                // unlinked from the parent. A new GUID fills the first argument of
                                // the hierarchy object; only the parent and child ids come from
                                // the tree.
                                if (parentNode == null)
                                {
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), @"ROOT", eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                }
                                else 
                                {
                                    string parentIndex = parentNode.indexId;
                                    string parentUnique = parentNode.uniqueId;
                                    db.MoveItemUpIndex(parentIndex, parentUnique, eNode.uniqueId);
                                    
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                }
                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.ROOT:
                        case MetaDataServices.MetaDataFolderType.VIEW:
                            {
                                // ROOT and VIEW nodes are unlinked the same way as entity nodes,
                                // and deleted is set only in the parent branch.
                                if (parentNode == null)
                                {
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), @"ROOT", eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                }
                                else 
                                {
                                    string parentIndex = parentNode.indexId;
                                    string parentUnique = parentNode.uniqueId;
                                    db.MoveItemUpIndex(parentIndex, parentUnique, eNode.uniqueId);
                                    
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                    deleted = true;
                                }
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDAttr_Grouping_Directory:
                        case MetaDataServices.MetaDataFolderType.MDAttr_Project_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Project_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Grouping_Attributes:
                            {
                                //Delete Association object linking folder/node to parent (either another node or the associated object)
                                if (parentNode != null) {
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                }

                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MDFolder_News_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_News_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_News_Attributes:
                            {
                                // News nodes outside the Companies and Contacts branches are
                                // removed as subscriptions. Inside those branches the news
                                // attribute is only detached from the company or contact above it.
                                if (eNode != null && eNode.FullPath != null && !eNode.FullPath.StartsWith(@"Jalrolio\Companies") && !eNode.FullPath.StartsWith(@"Jalrolio\Contacts"))
                                {
                                    DialogResult unsubscribe = DialogResult.None;

                                    // The unsubscribe offer is made only for a news site listed
                                    // directly under a root-index node.
                                    if (parentNode != null && parentNode.indexId.Equals("ROOT"))
                                    {
                                        unsubscribe = System.Windows.Forms.MessageBox.Show("Would you like to unsubscribe from " + eNode.Text + "?", "Delete News Site", MessageBoxButtons.YesNo);
                                        if (unsubscribe == DialogResult.Yes)
                                        {
                                            RssWatcher.UnSubscribeToRssFeed(eNode.Text, mdPref);
                                        }
                                    }

                                    // Answering Yes deletes every index item under the node and
                                    // the attribute found by the node's text. Answering No keeps
                                    // the attribute but changes its type to plain ATTR, so it
                                    // stays in the database without counting as news.
                                    unsubscribe = System.Windows.Forms.MessageBox.Show("Would you like to delete all the existing news items for " + eNode.Text + "?", "Delete News Site", MessageBoxButtons.YesNo);

                                    MetaDataServices.MetaDataAttr pAttr = db.GetAttrByName(eNode.Text);

                                    if (unsubscribe == DialogResult.Yes)
                                    {
                                        System.Collections.ArrayList indexes = db.GetAllIndexItems(eNode.indexId);
                                        if (indexes != null && indexes.Count > 0)
                                        {
                                            db.DeleteObjects(indexes);
                                        }

                                        if (pAttr != null)
                                        {
                                            db.DeleteAttr(pAttr.AttrId);
                                        }
                                    }
                                    else if (pAttr != null) {
                                        pAttr.AttrType = MetaDataServices.MetaDataAttr.AttrTypes.ATTR;
                                        db.UpdateObject(pAttr);
                                    }
                                    
                                    if (parentNode != null)
                                    {
                                        MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                        db.DeleteObject(fHier);
                                    }
                                }
                                else if (parentNode != null && parentParentNode != null)
                                {
                                    // Inside Companies or Contacts the attribute is removed from
                                    // the indexes that carry the grandparent. If this was the
                                    // parent group's only child, the group is also unlinked from
                                    // the grandparent, and the grandparent is reloaded at the end.
                                    db.RemoveAttrFromIndexesWithAttr(parentParentNode.uniqueId, eNode.uniqueId);
                                    if (parentNode.Nodes.Count == 1)
                                    {
                                        MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentParentNode.uniqueId, parentNode.uniqueId);
                                        db.DeleteObject(fHier);
                                        refreshPath = true;
                                    }
                                }

                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MDFolder_Application_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Application_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Application_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_EmailAddress_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Type_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Type_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Type_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Website_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Website_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Website_Attributes:
                            {
                                // Outside Companies and Contacts the attribute is kept but its
                                // type becomes plain ATTR, then the node is unlinked from its
                                // parent. Inside those branches it is only detached from the
                                // grandparent, as with news.
                                if (eNode != null && eNode.FullPath != null && !eNode.FullPath.StartsWith(@"Jalrolio\Companies") && !eNode.FullPath.StartsWith(@"Jalrolio\Contacts"))
                                {
                                    MetaDataServices.MetaDataAttr delAttr = db.GetAttrById(eNode.uniqueId);
                                    
                                    delAttr.AttrType = MetaDataServices.MetaDataAttr.AttrTypes.ATTR;
                                    db.UpdateObject(delAttr);
                                    
                                    if (parentNode != null)
                                    {
                                        MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                        db.DeleteObject(fHier);
                                    }
                                }
                                else if (parentNode != null && parentParentNode != null)
                                {
                                    db.RemoveAttrFromIndexesWithAttr(eNode.uniqueId, parentParentNode.uniqueId);
                                    // The group node is unlinked only when this was its last
                                    // child, since parentNode.Nodes still includes the node being
                                    // deleted at this point.
                                    if (parentNode.Nodes.Count == 1)
                                    {
                                        MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentParentNode.uniqueId, parentNode.uniqueId);
                                        db.DeleteObject(fHier);
                                        refreshPath = true;
                                    }
                                }

                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MDFolder_Company_Folder:
                        case MetaDataServices.MetaDataFolderType.MDAttr_Company_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Company_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Company_Attributes:
                            {
                                // Company nodes are only unlinked from their parent.
                                if (parentNode != null)
                                {
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                    db.DeleteObject(fHier);
                                }

                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MDFolder_Person_Folder:
                        case MetaDataServices.MetaDataFolderType.MDAttr_Person_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Person_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Person_Attributes:
                            {
                                if (parentNode != null)
                                {
                                    // Person nodes are removed from the parent folder with
                                    // RemoveSubFolder; the parent's type name is inspected, and
                                    // both branches make the same call.
                                    string nodeType = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), parentNode.nodeType);
                                    if (nodeType.EndsWith("_Directory") || nodeType.EndsWith("_SubDirectories"))
                                    {
                                        db.RemoveSubFolder(parentNode.uniqueId, eNode.uniqueId);
                                    }
                                    else
                                    {
                                        db.RemoveSubFolder(parentNode.uniqueId, eNode.uniqueId);
                                    }
                                }

                                deleted = true;
                                break;
                            }
                        case MetaDataServices.MetaDataFolderType.MD_Calendar:
                        case MetaDataServices.MetaDataFolderType.MD_Keyword:
                        case MetaDataServices.MetaDataFolderType.MD_Type:
                        case MetaDataServices.MetaDataFolderType.SECTOR:
                        case MetaDataServices.MetaDataFolderType.MD_Entities:
                        case MetaDataServices.MetaDataFolderType.MDSpecial_Calendar:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Year_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Day_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Folder:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Directory:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Month_Attributes:
                        case MetaDataServices.MetaDataFolderType.MDDate_Today:
                        case MetaDataServices.MetaDataFolderType.MDDate_Yesterday:
                        case MetaDataServices.MetaDataFolderType.MDDate_ThisWeek:
                        case MetaDataServices.MetaDataFolderType.MDDate_LastWeek:
                        case MetaDataServices.MetaDataFolderType.MDDate_ThisMonth:
                        case MetaDataServices.MetaDataFolderType.MDDate_LastMonth:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Years:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Months:
                        case MetaDataServices.MetaDataFolderType.MDFolder_Calendar_Days:
                            {
                                // Calendar, keyword, type and date nodes are removed only from a
                                // workspace; under any other parent nothing changes and deleted
                                // stays false.
                                if (parentNode != null && parentNode.nodeType == MetaDataFolderType.MDSpecial_Workspace)
                                {
                                    MetaDataFolderHierarchy fHier = new MetaDataFolderHierarchy(System.Guid.NewGuid().ToString(), parentNode.uniqueId, eNode.uniqueId);
                                    db.DeleteObject(fHier);

                                    
                                    deleted = true;
                                }
                                
                                break;
                            }
                    }


                    // The node is taken out of the tree, then whatever node is selected afterwards
                    // is refreshed from the database.
                    if (deleted) {
                        eNode.Remove();
                        this.Refresh(tView.SelectedNode);
                    }

                    // The grandparent is forced to state NONE so PopulateSubNodes reloads it
                    // rather than keeping its cached children.
                    if (refreshPath && parentParentNode != null) {
                        parentParentNode.currentState = ExplorerNode.NodeState.NONE;
                        this.Refresh(parentParentNode);
                    }

                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error deleting tree node"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to paste the clipboard listview items into currently selected tree node
        /// </summary>
        public virtual void PasteListViewItemsFromClipboard()
        {
            try {
                // Nothing is pasted without a selection.
                if (tView.SelectedNode != null)
                {
                    ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;
                    PasteListViewItemsFromClipboard(eNode);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error pasting listview items into treeview"
                    , ex); throw;
            }
        }
        public virtual void PasteListViewItemsFromClipboard(ExplorerNode destinationNode)
        {
            try {
                // The wait cursor is reset at the end and in the catch, so a failure does not
                // leave it showing.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                IDataObject idata = Clipboard.GetDataObject();
                // Only list-view items are handled here; a tree node on the clipboard is left for
                // PasteTreeNodeFromClipboard.
                if (idata.GetDataPresent(typeof(ListViewClipboardCollection)))
                {
                    ListViewClipboardCollection lvClip = (ListViewClipboardCollection)idata.GetData(typeof(ListViewClipboardCollection));
                    if (lvClip.ListViewItems.GetLength(0) > 0)
                    {
                        for (int i = 0; i < lvClip.ListViewItems.GetLength(0); i++)
                        {
                            // Each item is rebuilt as the list-view class named by its recorded
                            // type, and the source tree node is found again from the handle stored
                            // with the collection. If that node no longer exists, FromHandle fails
                            // or returns null and the item is skipped. Items of any other type
                            // name are skipped too.
                            ListViewClipboardItem lvcItem = lvClip.ListViewItems[i];
                            switch (lvcItem.ListViewItemType)
                            {
                                case "MetaDataForms.MetaDataListViewItem":                                    
                                    MetaDataListViewItem mdlvi = new MetaDataListViewItem(lvcItem.Text, lvcItem.UniqueId, lvcItem.UniqueApplicationId, lvcItem.ItemType);
                                    TreeNode targetNode = null;
                                    try {
                                        targetNode = TreeNode.FromHandle(destinationNode.TreeView, lvClip.NodeHandle);
                                    }
                                    catch {
                                        targetNode = null;
                                    }
                                    if (targetNode != null) 
                                    {
                                        ExplorerNode targetExplorerNode = (ExplorerNode)targetNode;
                                        // The resolved node is passed in the same position as the
                                        // list view's own node in DragDropListViewItems, so the
                                        // drop manager handles a paste the same way as a drag.
                                        this.dropManager.DragDropListViewItem(destinationNode, targetExplorerNode, mdlvi);
                                    }
                                    break;
                                case "MetaDataForms.FileListViewItem":                                
                                    FileListViewItem flvi = new FileListViewItem(lvcItem.Text, lvcItem.UniqueId, lvcItem.UniqueApplicationId);
                                    TreeNode targetNode2 = null;
                                    try {
                                        targetNode2 = TreeNode.FromHandle(destinationNode.TreeView, lvClip.NodeHandle);
                                    }
                                    catch {
                                        targetNode2 = null;
                                    }
                                    if (targetNode2 != null)
                                    {
                                        ExplorerNode targetExplorerNode = (ExplorerNode)targetNode2;
                                        this.dropManager.DragDropListViewItem(destinationNode, targetExplorerNode, flvi);
                                    }
                                    break;
                                case "MetaDataForms.OutlookListViewItem":
                                    OutlookListViewItem olvi = new OutlookListViewItem(lvcItem.Text, lvcItem.UniqueId, lvcItem.UniqueApplicationId, lvcItem.StoreId);
                                    TreeNode targetNode3 = null;
                                    try {
                                        targetNode3 = TreeNode.FromHandle(destinationNode.TreeView, lvClip.NodeHandle);
                                    }
                                    catch {
                                        targetNode3 = null;
                                    }
                                    if (targetNode3 != null) 
                                    {
                                        ExplorerNode targetExplorerNode = (ExplorerNode)targetNode3;
                                        this.dropManager.DragDropListViewItem(destinationNode, targetExplorerNode, olvi);
                                    }
                                    break;
                                case "MetaDataForms.SimpleMapiListViewItem":                                    
                                    SimpleMapiListViewItem smapi = new SimpleMapiListViewItem(lvcItem.Text, lvcItem.UniqueId, lvcItem.UniqueApplicationId);
                                    TreeNode targetNode4 = null;
                                    try {
                                        targetNode4 = TreeNode.FromHandle(destinationNode.TreeView, lvClip.NodeHandle);
                                    }
                                    catch {
                                        targetNode4 = null;
                                    }
                                    if (targetNode4 != null)
                                    {
                                        ExplorerNode targetExplorerNode = (ExplorerNode)targetNode4;
                                        this.dropManager.DragDropListViewItem(destinationNode, targetExplorerNode, smapi);
                                    }
                                    break;
                            }                            
                        }

                        // The destination is refreshed once after all items, not once per item.
                        this.Refresh(destinationNode);                                          
                    }
                }
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)             {
                System.Windows.Forms.Cursor.Current = Cursors.Default;
                ExceptionHandler.HandleMethodException("Error pasting listview items from clipboard"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Method to paste the clipboard treenode into currently selected tree node
        /// </summary>
        public virtual void PasteTreeNodeFromClipboard()
        {
            try {
                // Nothing is pasted without a selection.
                if (tView.SelectedNode != null)
                {
                    ExplorerNode eNode = (ExplorerNode)tView.SelectedNode;
                    this.PasteTreeNodeFromClipboard(eNode);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error pasting tree node from clipboard"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to paste the clipboard treenode into provided tree node
        /// </summary>
        /// <param name="targetNode">ExplorerNode object - the target node where item will be pasted into</param>
        public virtual void PasteTreeNodeFromClipboard(ExplorerNode targetNode)
        {
            try {
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                IDataObject idata = Clipboard.GetDataObject();

                // Only a tree node copied by CopyTreeNodeToClipboard is handled here; list-view
                // items use the other paste method.
                if (idata.GetDataPresent(typeof(TreeViewClipboardItem)))
                {
                    TreeViewClipboardItem clip = (TreeViewClipboardItem)idata.GetData(typeof(TreeViewClipboardItem));
                    if (!clip.Equals(null))
                    {
                        TreeNode node = null;
                        try {
                            // The stored handle is resolved in this tree first; if the lookup
                            // throws it is treated as not found.
                            node = TreeNode.FromHandle(this.tView, clip.nodeHandle);
                        }
                        catch {
                            node = null;
                        }
                        // A node cut from the tree is pasted as it was put on the clipboard.
                        if (node == null && this.clipboardNode != null && this.clipboardNode.Handle == clip.nodeHandle) {
                            node = this.clipboardNode;
                        }
                        // A node copied from another tree resolves to null. Pasting it does
                        // nothing, and the wait cursor is not reset.
                        if (node == null) {
                            return;
                        }
                        ExplorerNode eNode = (ExplorerNode)node;
                        // The copied node is passed to the drop manager as the dragged node and
                        // the selected node as the target, the same call a tree drag uses, then
                        // the target is refreshed.
                        this.dropManager.DragDropTreeNode(targetNode, eNode);

                        this.Refresh(targetNode);
                    }
                }
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error pasting tree node from clipboard"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Method to add the selected node to the Workspace node
        /// </summary>
        public void AddNodeToWorkspace(ExplorerNode favNode)
        {
            try {
                // The selected node is the one added, and favNode is the workspace node that
                // receives it; nothing happens without a selection.
                if (tView.SelectedNode != null)
                {
                    this.AddNodeToWorkspace(favNode, (ExplorerNode)tView.SelectedNode);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error adding selected node to Workspace"
                    , ex); throw;
            }
        }
        public void AddNodeToWorkspace(ExplorerNode favNode, ExplorerNode node) 
        {
            try {
                // Both nodes must be present. The add goes through the same drop path as dragging
                // one node onto another, and the workspace node is refreshed so the new entry
                // appears.
                if (favNode != null && node != null)
                {
                    this.dropManager.DragDropTreeNode(favNode, node);
                    UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("REFRESHNODE", favNode);
                    this.Refresh(favNode);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error adding node to Workspace"
                    , ex); throw;
            }
        }
        #region Event Handlers

        /// <summary>
        /// Event handler to deal with before expand event on treeview
        /// </summary>
        /// <param name="source">source of the event</param>
        /// <param name="e">event arguments</param>
        public void BeforeExpand(object source, System.Windows.Forms.TreeViewCancelEventArgs e)
        {
            try {
                // Children are loaded on demand just before expansion. If loading leaves the node
                // with no children, the expansion is cancelled, so a placeholder that led nowhere
                // does not leave an open but empty node.
                ExplorerNode eNode = (ExplorerNode)e.Node;                
                tView.BeginUpdate();
                this.PopulateSubNodes(eNode);

                if (eNode.Nodes.Count == 0) {
                    e.Cancel = true;                                       
                }
                tView.EndUpdate();
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error issuing before expand"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Event handler to deal with the drag enter event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the drag event argument</param>
        public void DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try {
                // The flag makes AfterSelect ignore the selection changes DragOver makes while
                // hovering, and the current selection is saved so DragLeave or an empty drop can
                // restore it.
                this.dragStart = true;
                this.startNode = tView.SelectedNode;

                // Drag event coordinates are in screen space and are converted to client
                // coordinates before hit-testing. The effect is set only when the pointer is over
                // a node; DragOver refines it as the pointer moves.
                System.Windows.Forms.TreeNode tNode = tView.GetNodeAt(tView.PointToClient(new System.Drawing.Point(e.X, e.Y)));

                if (tNode != null) 
                {
                    if(e.Data.GetDataPresent(typeof(MetaDataListViewItem)))
                    {
                        e.Effect = System.Windows.Forms.DragDropEffects.Copy;
                    }
                    else 
                    {
                        e.Effect = System.Windows.Forms.DragDropEffects.Copy;
                    }
                }

                return;
            } catch (Exception ex) {
                ExceptionHandler.HandleMethodException("Error processing drag enter event"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Event handler to deal with the drag drop event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the drag event argument</param>
        public void DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try {
                // The host is told a drop has started before the target is known; the target
                // lookup that follows converts the screen coordinates.
                this.UpdateCaller(this, new UpdateCallerArgs("MESSAGE", "DRAGDROP"));

                // Null when the drop lands on empty space. The drop is then ignored.
                ExplorerNode targetNode = (ExplorerNode)tView.GetNodeAt(tView.PointToClient(new System.Drawing.Point(e.X, e.Y)));
                // Dropping on empty space restores the selection from before the drag and ends the
                // drag state.
                if (targetNode == null)
                {
                    tView.SelectedNode = startNode;
                    this.dragStart = false;
                    return;
                }

                // Formats are tested in a fixed order: list-view selections, search result rows, a
                // tree node, and finally outside objects.
                if (e.Data.GetDataPresent(typeof(ListViewSelectedClipboardCollection)))
                {
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    ListViewSelectedClipboardCollection listViewCollection = (ListViewSelectedClipboardCollection)e.Data.GetData(typeof(ListViewSelectedClipboardCollection));

                    if (listViewCollection.ListViewItems != null)
                    {
                        // The list view's node is passed along with its selected items so the drop
                        // manager knows where the items came from.
                        this.DragDropListViewItems(targetNode, listViewCollection.CurrentTreeNode, listViewCollection.ListViewItems);
                    }
                    System.Windows.Forms.Cursor.Current = Cursors.Default;

                    // After list-view and search drops the target is marked as not showing all
                    // items before its refresh, so it can reload its item list.
                    targetNode.allFilesAdded = false;
                    this.Refresh(targetNode);
                }
                else if (e.Data.GetDataPresent(typeof(GoogleSelectedClipboardCollection)))
                {
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    GoogleSelectedClipboardCollection googleSearchCollection = (GoogleSelectedClipboardCollection)e.Data.GetData(typeof(GoogleSelectedClipboardCollection));

                    if (googleSearchCollection.SelectedRows != null)
                    {
                        this.dropManager.DragDropGoogleSearchItems(targetNode, googleSearchCollection.SelectedRows);
                    }
                    System.Windows.Forms.Cursor.Current = Cursors.Default;

                    targetNode.allFilesAdded = false;
                    this.Refresh(targetNode);         
                }
                else if (e.Data.GetDataPresent(typeof(ExplorerNode)))
                {
                    bool isAssociation = false;
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    ExplorerNode browserNode = (ExplorerNode)e.Data.GetData(typeof(ExplorerNode));
                    string bNodeType = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), browserNode.nodeType);
                    // A company or person node dropped on a node of exactly the same type is
                    // treated as an association between the two.
                    if ((bNodeType.IndexOf("Company") >= 0 || bNodeType.IndexOf("Person") >= 0) &&
                        browserNode.nodeType == targetNode.nodeType)
                    {
                        isAssociation = true;
                    }
                    // The drop manager makes the change before the target is refreshed and the
                    // cursor reset.
                    this.dropManager.DragDropTreeNode(targetNode, browserNode);
                    System.Windows.Forms.Cursor.Current = Cursors.Default;

                    this.Refresh(targetNode);
                    
                    // When the association target sits directly under a node labelled "Workspace",
                    // the Companies or Contacts branch is refreshed too if it is expanded, and the
                    // target is scrolled back into view.
                    if (isAssociation && targetNode.Parent != null && targetNode.Parent.Text.Equals("Workspace"))
                    {
                        if (bNodeType.IndexOf("Company") >= 0)
                        {
                            TreeNode cNodes = this.FindNode(@"Jalrolio\Companies");
                            if (cNodes != null && cNodes.IsExpanded)
                            {
                                this.Refresh(cNodes);
                            }
                            targetNode.EnsureVisible();
                        }
                        else if (bNodeType.IndexOf("Person") >= 0) {
                            TreeNode pNodes = this.FindNode(@"Jalrolio\Contacts");
                            if (pNodes != null && pNodes.IsExpanded)
                            {
                                this.Refresh(pNodes);
                            }
                            targetNode.EnsureVisible();
                        }
                    }

                    // The host is told to refresh for tree-node drops and outside drops, but not
                    // for list-view or search drops.
                    if (this.UpdateCaller != null)
                    {
                        UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("DRAGREFRESH", targetNode);
                        this.UpdateCaller(this, args);
                    }
                }
                else
                {
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    // A URL is recognised only when both the URL and file descriptor formats are
                    // present; Outlook messages and file drops are checked after that. A drop in
                    // none of these formats changes nothing but still refreshes the target.
                    if (e.Data.GetDataPresent("UniformResourceLocator") && e.Data.GetDataPresent("FileGroupDescriptor"))
                    {
                        this.dropManager.DragDropOutsideObject(targetNode, @"URL", e.Data);
                    }
                    else if (e.Data.GetDataPresent("RenPrivateMessages"))
                    {
                        this.dropManager.DragDropOutsideObject(targetNode, @"OutlookMessages", e.Data);
                    }
                    else if (e.Data.GetDataPresent(DataFormats.FileDrop, false))
                    {
                        this.dropManager.DragDropOutsideObject(targetNode, @"FileObject", e.Data);
                    }

                    this.Refresh(targetNode);

                    if (this.UpdateCaller != null)
                    {
                        UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("DRAGREFRESH", targetNode);
                        this.UpdateCaller(this, args);
                    }
                }
                

                // The drag flag is cleared before the target is selected, so this selection goes
                // through AfterSelect normally.
                this.dragStart = false;
                tView.SelectedNode = targetNode;
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing drag drop event"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Event handler to deal with the item drag event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the item drag event argument</param>
        public void ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
        {
            try {
                // Only left-button drags start a drag-and-drop operation.
                if (e.Button.Equals(System.Windows.Forms.MouseButtons.Left)) {
                    TreeNode n = (TreeNode)e.Item;
                    startNode = tView.SelectedNode;

                    // The drag type from the drop manager goes into the data object so DragOver
                    // can compare it with what each node accepts.
                    ObjectDragTypes dType = dropManager.GetTreeNodeDragType(n);

                    System.Windows.Forms.DataObject dragObject = new System.Windows.Forms.DataObject();
                    dragObject.SetData(typeof(ExplorerNode), (ExplorerNode)n);
                    dragObject.SetData(typeof(ObjectDragTypes), dType);


                    // A table holding the dragged node's unique id goes along with the data so
                    // DragOver can refuse a drop onto the dragged node itself.
                    Hashtable selectedNodeTable = new Hashtable(1);
                    selectedNodeTable.Add(((ExplorerNode)n).uniqueId, null);
                    dragObject.SetData(selectedNodeTable.GetType(), selectedNodeTable);

                    // DoDragDrop does not return until the drop finishes or is cancelled.
                    tView.DoDragDrop(dragObject, System.Windows.Forms.DragDropEffects.Scroll | System.Windows.Forms.DragDropEffects.Move | System.Windows.Forms.DragDropEffects.Copy);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing item drag event"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Event handler to deal with the drag over event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the drag event argument</param>
        public void DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try {

                // Nothing is changed while the pointer is over empty space; the previous effect
                // stays in place.
                TreeNode tNode = tView.GetNodeAt(tView.PointToClient(new System.Drawing.Point(e.X, e.Y)));
                if (tNode != null) {
                    ExplorerNode targetNode = (ExplorerNode)tNode;

                    // Invoked without a null check on every move over a node, so a handler has to
                    // be attached.
                    this.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("MESSAGE", "GETTINGDATAPRESENT"));
                    if (e.Data.GetDataPresent(typeof(ObjectDragTypes)))
                    {
                        ObjectDragTypes dType = (ObjectDragTypes)e.Data.GetData(typeof(ObjectDragTypes));
                        ObjectDragTypes acceptedDragTypes = this.dropManager.GetAcceptedDragTypes(targetNode);
                        // The drop is allowed when every flag of the dragged type is among the
                        // target's accepted flags. For example, with accepted
                        // FileObject|OutlookMail and dragged FileObject, the OR is unchanged and
                        // the drop is allowed; a flag outside that set changes the OR and the drop
                        // is refused.
                        if ((dType | acceptedDragTypes) == acceptedDragTypes)
                        {
                            // Disallow the drop in physical objects of recursive nature
                            try
                            {
                                System.Collections.Hashtable dragDropNodeTable = (System.Collections.Hashtable)e.Data.GetData(typeof(System.Collections.Hashtable));
                                // Dropping a node onto itself (same unique id) is refused. If the
                                // id table is missing, the lookup throws and the catch allows a
                                // move.
                                if (dragDropNodeTable.Contains(targetNode.uniqueId))
                                {
                                    e.Effect = System.Windows.Forms.DragDropEffects.None;
                                }
                                else
                                {
                                    e.Effect = System.Windows.Forms.DragDropEffects.Move;
                                }
                            }
                            catch
                            {
                                e.Effect = System.Windows.Forms.DragDropEffects.Move;
                            }
                        }
                        else
                        {
                            e.Effect = System.Windows.Forms.DragDropEffects.None;
                        }
                    }
                    else if (e.Data.GetDataPresent(DataFormats.FileDrop, false))
                    {
                        ObjectDragTypes acceptedDragTypes = this.dropManager.GetAcceptedDragTypes(targetNode);
                        // Outside files need the FileObject flag and are offered as a copy.
                        if ((acceptedDragTypes | ObjectDragTypes.FileObject) == acceptedDragTypes)
                        {
                            e.Effect = System.Windows.Forms.DragDropEffects.Copy;
                        }
                        else
                        {
                            e.Effect = System.Windows.Forms.DragDropEffects.None;
                        }
                    }
                    else if (e.Data.GetDataPresent("RenPrivateMessages"))
                    {
                        ObjectDragTypes acceptedDragTypes = this.dropManager.GetAcceptedDragTypes(targetNode);
                        // Outlook messages need the OutlookMail flag and are offered as a copy.
                        if ((acceptedDragTypes | ObjectDragTypes.OutlookMail) == acceptedDragTypes)
                        {
                            e.Effect = DragDropEffects.Copy;
                        }
                        else
                        {
                            e.Effect = System.Windows.Forms.DragDropEffects.None;
                        }
                    }
                    else if (e.Data.GetDataPresent("UniformResourceLocator"))
                    {
                        ObjectDragTypes acceptedDragTypes = this.dropManager.GetAcceptedDragTypes(targetNode);
                        // URLs also need the FileObject flag, but are offered as a link.
                        if ((acceptedDragTypes | ObjectDragTypes.FileObject) == acceptedDragTypes)
                        {
                            e.Effect = DragDropEffects.Link;
                        }
                        else
                        {
                            e.Effect = System.Windows.Forms.DragDropEffects.None;
                        }
                    }
                    else
                    {
                        e.Effect = System.Windows.Forms.DragDropEffects.None;
                    }

                    // The hovered node is selected to show the drop target; AfterSelect ignores
                    // this because the drag flag is set.
                    tView.SelectedNode = tNode;
                    // The first position comes from Cursor.Position and later ones from the event,
                    // both in screen coordinates; the stored point is updated whenever X or Y
                    // changes.
                    if (cursorPt.IsEmpty)
                    {
                        cursorPt = Cursor.Position;
                    }
                    else {
                        if (cursorPt.X != e.X)
                        {
                            cursorPt.X = e.X;
                            cursorPt.Y = e.Y;
                        }
                        else if (cursorPt.Y != e.Y)
                        {
                            cursorPt.X = e.X;
                            cursorPt.Y = e.Y;
                        }
                    }
                }

            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing drag over operation"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Event handler to deal with the after select event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the tree view event arguments</param>
        public void AfterSelect(object sender, TreeViewEventArgs e)
        {
            try {                
                // Selection changes during a drag or while nodes are being cleared are ignored
                // entirely, including history.
                if (!dragStart && !clearingNodes) {
                    tView.BeginUpdate();
                    ExplorerNode eNode = (ExplorerNode)e.Node;
                    if (eNode != null) {
                        // Invoked whenever a handler is attached, with or without children.
                        if (this.UpdateCaller != null)
                        {
                            TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("UPDATEAFTERSELECT", eNode);
                            // The host is told of every selection with a node, whether or not the
                            // node has children.
                            this.UpdateCaller(this, args);
                        }

                        if (this.UpdateCaller != null)
                        {                        
                            // The host enables or disables sending e-mail according to the node's
                            // type.
                            if (CanSendEmailNode(eNode))
                            {
                                TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("ENABLESENDMAIL", eNode);
                                this.UpdateCaller(this, args);
                            }
                            else {
                                TreeViewDataHandler.UpdateCallerArgs args = new TreeViewDataHandler.UpdateCallerArgs("DISABLESENDMAIL", eNode);
                                this.UpdateCaller(this, args);
                            }
                        }
                        // The previous node is pushed onto the back stack unless a history step is
                        // in progress or that node has been removed from the tree (its TreeView is
                        // null). Any new selection clears the forward stack. For example,
                        // selecting A and then B pushes A's path and empties the forward stack.
                        if (!this.followingNav && this.previousNode != null && this.previousNode.TreeView != null) {

                            string previousStr = previousNode.FullPath;
                            // The oldest entry is dropped first when the back stack is full.
                            if (this.backStack.Count >= this.stackLimit) {
                                this.backStack.DeQueue();
                            }                            
                            this.backStack.Push(previousStr);

                            this.forwardStack.Clear();
                        }
                    }
                    tView.EndUpdate();
                }  
            }
            catch (Exception ex)             {
                System.Windows.Forms.Cursor.Current = Cursors.Default;
                ExceptionHandler.HandleMethodException("Error after select on tree view"
                    , ex); throw;
            }
        }
        
        /// <summary>
        /// Event handler to deal with the before select event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the tree view event arguments</param>
        public void BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            try {
                // Captured before the change so AfterSelect can record where the selection came
                // from.
                this.previousNode = this.tView.SelectedNode;                    
            }
            catch (Exception ex)             {
                System.Windows.Forms.Cursor.Current = Cursors.Default;
                ExceptionHandler.HandleMethodException("Error before select on tree view"
                    , ex); throw;
            }
        }
        /// <summary>
        /// Event handler to deal with the give feedback event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the give feed back object</param>
        public void GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
        {
        }

        /// <summary>
        /// Event handler to deal with the drag leave event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the event argument</param>
        public void DragLeave(object sender, System.EventArgs e)
        {
            try {
                // Leaving the tree during a drag restores the selection from before the drag and
                // ends the drag state, then the host is told.
                tView.SelectedNode = startNode;
                dragStart = false;

                this.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("MESSAGE", "DRAGLEAVE"));
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing drag leave event"
                    , ex); throw;
            }
        }

        /// <summary>
        /// Event handler to deal with the after label edit event called from treeview
        /// </summary>
        /// <param name="sender">source of the event</param>
        /// <param name="e">the event argument</param>
        public void AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            try {
                // The label is null when editing is cancelled. Blank or unchanged labels are
                // ignored; otherwise the database gets the node's id, the new label and the old
                // text. The edit is not cancelled, so the tree keeps showing the new label.
                if (e.Label != null && e.Label.Trim().Length > 0 && !e.Label.Equals(e.Node.Text)) {
                    
                    ExplorerNode eNode = (ExplorerNode)e.Node;
                    db.UpdateNodeText(eNode.uniqueId, e.Label, e.Node.Text);
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing after label edit event"
                    , ex); throw;
            }
        }
        public void MetaDataSearchClicked(object sender, MetaDataControls.MetaDataSearchClickedEventArgs e)
        {
            try {
                MetaDataServices.MetaDataFolder fldr = null;
                // When the clicked node's parent is exactly an ExplorerNode, that parent is turned
                // into a folder object and passed to the search form as its context.
                if (e.Node.Parent != null && (e.Node.Parent).GetType().ToString().Equals("MetaDataForms.ExplorerNode"))
                {
                    ExplorerNode eNode = (ExplorerNode)e.Node.Parent;
                    fldr = new MetaDataServices.MetaDataFolder(eNode.uniqueId, eNode.Text, eNode.nodeType, eNode.indexId);
                }

                MetaDataForms.MetaDataSearchFolderForm searchForm = new MetaDataSearchFolderForm(db, tView.ImageList, fileImageHandler, fldr);
                // The form is modal; after it closes and is disposed, the whole tree is rebuilt
                // from the roots, so expansion and selection are lost.
                searchForm.ShowDialog();
                searchForm.Dispose();
                PopulateRootNodes();
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing meta data search clicked"
                    , ex); throw;
            }
        }

        public void KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try {
                // Ctrl+C copies the selected node to the clipboard.
                if (e.Control && e.KeyCode == System.Windows.Forms.Keys.C)
                {
                    this.CopyTreeNodeToClipboard();
                }
                else if (e.Control && e.KeyCode == System.Windows.Forms.Keys.X)
                {
                    // Cut copies the node first and then deletes it from its place.
                    this.CopyTreeNodeToClipboard();
                    this.DeleteTreeNode();
                }
                else if (e.Control && e.KeyCode == System.Windows.Forms.Keys.V)
                {
                    // Ctrl+V pastes only a tree node; list-view items on the clipboard are not
                    // handled by this key.
                    this.PasteTreeNodeFromClipboard();
                }
                else if (e.KeyCode == System.Windows.Forms.Keys.Delete)
                {
                    // The Delete key is matched without checking modifiers, so Ctrl+Delete lands
                    // here too, and the node is deleted only after this prompt is answered Yes.
                    if (System.Windows.Forms.MessageBox.Show("Are you sure you want to delete the selected item?", "Warning!"
                        , System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning)
                        == System.Windows.Forms.DialogResult.Yes)
                    {
                        this.DeleteTreeNode();
                    }
                }
            }
            catch (Exception ex)             {
                ExceptionHandler.HandleMethodException("Error processing key down event"
                    , ex); throw;
            }
        }
        public void MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }
        public void MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
                
        }

        #endregion
    }
}
