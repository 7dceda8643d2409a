/*
 * Records a search result dropped onto an explorer node in the metadata database (db), as an item
 * linked to the node's index. It first branches on the node's folder type, then on the result's
 * numeric ResultType. Values 1 to 6 take a file route: reuse the item found by path, or build one
 * from the file on disk, with http and https addresses sent to the web route instead. Value 10
 * takes the web route, which derives a tag from the host name and files the item under a combined
 * index. Values 7 and 8 take an Outlook route. Campaign and placeholder targets also get
 * "Calendar" and extension or tag subfolders under the node, and the Outlook connection is kept in
 * the oc field for later drops.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.IO;
using System.Collections;
using MetaDataServices;
using MetaDataExceptionManagement;
using OutlookLibraries;
using System.Runtime.InteropServices;

namespace MetaDataForms
{
    public partial class DragDropManager
    {
        #region Google Drag and Drop Handlers

        /// <summary>
        /// Returns true when the branch that ran recorded the result, and false for folder types or
        /// ResultType values that match no case, for missing files in branches that return early,
        /// and for paths that never set retVal. For a "Contacts" or "Scanned Content" subdirectory
        /// node, targetNode is replaced by its parent before any work is done. gItem.ResultUrl is
        /// read without a null check on every route, so a null address throws and goes through the
        /// catch at the end.
        /// </summary>
        public bool DragDropGoogleSearchItem(ExplorerNode targetNode, GoogleSearchLibraries.GoogleResults.GoogleResultRow gItem)
        {
            // Only branches that finish their writes set this to true. Every other path returns
            // the initial false, including ResultType values outside 1 to 8 and 10, which match no
            // inner case.
            bool retVal = false;

            // One try block covers the whole dispatch, so a database, file system, cast or Outlook
            // failure in any branch reaches the single handler at the end of the method.
            try
            {
                MetaDataServices.MetaDataRuleEnforcer ruleEnforcer = new MetaDataRuleEnforcer(db, this.ruleServer);
                // A single variable reused for every parent-to-child folder link the method
                // writes, whatever branch creates the folder.
                MetaDataServices.MetaDataFolderHierarchy folderHierarchyItem;
                // Whenever it is assigned, name gets targetNode.indexId. It then keys both the
                // AttachItemToIndexAndCalendar call and the direct MetaDataIndexItem link in the
                // same block.
                string name;
                // Holds the subfolder most recently found or created. Each lookup overwrites it,
                // so code after a lookup always refers to that folder and not to an earlier one.
                MetaDataServices.MetaDataFolder rFolder = null;
                // Reused for every direct link between an index id and an item id written outside
                // the campaign Outlook loop.
                MetaDataServices.MetaDataIndexItem indexItemItem;

                string tStr = null;
                // Starts as None, meaning no folder type has been chosen yet. The
                // subfolder steps below set tStr and tType together before each lookup or create.
                MetaDataServices.MetaDataFolderType tType = MetaDataServices.MetaDataFolderType.None;

                // The outer switch chooses by the node's folder type. Folder types with no case
                // here leave the switch at once, write nothing and return false.
                switch (targetNode.nodeType)
                {
                    // Subdirectory nodes are not written to directly. A node whose indexId is
                    // "ROOT" is handled on its own, a "Contacts" or "Scanned Content" child with a
                    // placeholder or campaign parent is sent on to that parent's branch, and any
                    // other subdirectory node ends at the break with false.
                    case MetaDataFolderType.MDFolder_SubDirectories:
                        // indexId is tested for null before Equals so the call is never made on a
                        // null reference. Only an exact, case-sensitive "ROOT" takes the root
                        // path.
                        if (targetNode.indexId != null &&
                            targetNode.indexId.Equals("ROOT"))
                        {
                            // Special case, our target is the root folder.
                            if (targetNode.Text.Equals("Companies"))
                            {
                                // Insert the item into the index.
                                MetaDataServices.MetaDataItem[] tItems = this.ProcessGoogleOutlookItem(gItem);
                            }
                            else if (targetNode.Text.Equals("Contacts"))
                            {
                                // Insert the item into the index.
                                MetaDataServices.MetaDataItem[] tItems = this.ProcessGoogleOutlookItem(gItem);
                            }

                            // This is set for any root node once the block runs, including one
                            // whose text is neither "Companies" nor "Contacts", where nothing was
                            // processed.
                            retVal = true;
                        }
                        else if (targetNode.Parent != null)
                        {
                            // The text comparison is exact and case-sensitive, so a node labelled
                            // "contacts" is not redirected and leaves through the break with
                            // false.
                            if (targetNode.Text.Equals("Contacts")
                                || targetNode.Text.Equals("Scanned Content"))
                            {
                                // Handle the drop as if it was made on the parent folder.
                                targetNode = (ExplorerNode)targetNode.Parent;

                                // Because the parameter itself is reassigned, the case jumped to
                                // below uses the parent's indexId and uniqueId, so links and
                                // subfolders land under the parent. The cast above throws
                                // InvalidCastException if the parent is a TreeNode of another
                                // type.
                                if (targetNode.nodeType == MetaDataFolderType.EmailPlaceholdersFolder
                                    || targetNode.nodeType == MetaDataFolderType.LabelPlaceholdersFolder
                                    || targetNode.nodeType == MetaDataFolderType.PostPlaceholdersFolder)
                                {
                                    // goto case moves control into the outer switch's placeholder
                                    // section, which is the only way C# lets one switch section
                                    // continue in another. The three placeholder types share that
                                    // section, so jumping to the Email label covers all of them.
                                    goto case MetaDataFolderType.EmailPlaceholdersFolder;
                                }

                                if (targetNode.nodeType == MetaDataFolderType.EmailCampaignsFolder
                                    || targetNode.nodeType == MetaDataFolderType.LabelCampaignsFolder
                                    || targetNode.nodeType == MetaDataFolderType.PostCampaignsFolder)
                                {
                                    // Campaign parents are handled the same way. A parent of any
                                    // other type matches neither test, so control falls to the
                                    // break below with retVal still false.
                                    goto case MetaDataFolderType.EmailCampaignsFolder;
                                }
                            }
                        }

                        break;
                    // These four folder types share one branch. It links the result straight to
                    // the node's index and creates no subfolders and no list view entries.
                    case MetaDataFolderType.UnsortedFolder:
                    case MetaDataFolderType.MDSpecial_Workspace:
                    case MetaDataFolderType.MDAttr_Grouping_Directory:
                    case MetaDataFolderType.MDAttr_Project_Directory:
                        // ResultType is compared as a plain int here. It is cast to
                        // GoogleSearchResultType only on the campaign and placeholder Outlook
                        // routes. A value with no case label does nothing and returns false.
                        switch (gItem.ResultType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                {
                                    // Each case body is braced so that its locals, such as
                                    // gDocItem and upperStr, exist only in that block and the same
                                    // names can be declared again in the other sections. The path
                                    // lookup comes first so that a result already in the database
                                    // is reused instead of getting a second item with a new Guid.
                                    MetaDataServices.MetaDataItem gDocItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (gDocItem == null)
                                    {
                                        // Only results with no stored item reach this test. A
                                        // file-type result whose address is a web address is
                                        // handed to the web route, because FileInfo would not find
                                        // it on disk.
                                        if (gItem.ResultUrl.StartsWith("http://")
                                            || gItem.ResultUrl.StartsWith("https://"))
                                        {
                                            // goto case 10 targets the inner switch, which is the
                                            // nearest switch enclosing it, so control stays within
                                            // this folder-type branch.
                                            goto case 10; // Web addresses are handled as URLs.
                                        }

                                        // FileInfo treats the address as a local path. An empty or
                                        // malformed path makes the constructor throw, and that
                                        // exception reaches the outer catch.
                                        FileInfo fInfo = new FileInfo(gItem.ResultUrl);

                                        // FileInfo.Exists is false for a directory as well as for
                                        // a missing file, so a dropped directory path also takes
                                        // the message branch.
                                        if (fInfo.Exists)
                                        {
                                            // The new item gets a fresh Guid as its id and its
                                            // details from disk: full path, file name, size in
                                            // bytes, last write time and the type "FILE". For
                                            // example, C:\Docs\q1.doc of 2048 bytes yields the
                                            // name q1.doc and the size 2048.
                                            gDocItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                        fInfo.FullName,
                                                                        fInfo.Name,
                                                                        fInfo.Length,
                                                                        fInfo.LastWriteTime,
                                                                        "FILE",
                                                                        null);

                                            // The item row is inserted before any link refers to
                                            // its ItemId, so the links written next point at a
                                            // stored item.
                                            this.db.InsertObject(gDocItem);

                                            name = targetNode.indexId;
                                            // In this branch the item is passed to
                                            // AttachItemToIndexAndCalendar before the direct index
                                            // link is written. The list and mailing branches do
                                            // the same two steps in the opposite order.
                                            AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);

                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gDocItem.ItemId);
                                            // The same index/item pair goes through DeleteObject
                                            // just before InsertObject. This is the
                                            // delete-then-insert pattern used for every link in
                                            // this method, so a repeat drop replaces the pair
                                            // rather than adding to it.
                                            this.db.DeleteObject(indexItemItem);
                                            this.db.InsertObject(indexItemItem);

                                            // Success is reported only after both the attach call
                                            // and the link have run. The not-found path below
                                            // leaves retVal false.
                                            retVal = true;
                                        }
                                        else
                                        {
                                            // The message shows the unresolved address. Nothing is
                                            // written for this drop, and the method goes on to
                                            // return false.
                                            MessageBox.Show("Item " + gItem.ResultUrl + " could not be found.  This item may have been moved or deleted.", "Cound not find object",
                                                MessageBoxButtons.OK,
                               MessageBoxIcon.Information);
                                        }
                                    }
                                    else
                                    {
                                        // An item that is already stored is only linked. Its
                                        // stored size, date and name are not refreshed from the
                                        // file on disk.
                                        name = targetNode.indexId;
                                        AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);

                                        indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                               gDocItem.ItemId);
                                        this.db.DeleteObject(indexItemItem);
                                        this.db.InsertObject(indexItemItem);

                                        retVal = true;
                                    }

                                    // Leaves the inner switch only. The outer break after the
                                    // inner switch then ends this folder-type branch.
                                    break;
                                }
                            // Reached directly for ResultType 10, or by goto from the file route.
                            // It reduces the address to a host name, drops the host's first label,
                            // capitalizes what remains and files the item under a user tag of that
                            // name.
                            case 10:
                                {
                                    string upperStr = gItem.ResultUrl;

                                    if (upperStr.StartsWith("http://"))
                                    {
                                        upperStr = upperStr.Substring(7);
                                    }
                                    else if (upperStr.StartsWith("https://"))
                                    {
                                        upperStr = upperStr.Substring(8);
                                    }

                                    // Everything from the first slash onward is removed, leaving
                                    // the host: "abc.def.ghi/page" becomes "abc.def.ghi". When
                                    // there is no slash, the whole remainder is kept.
                                    int indEnd = upperStr.IndexOf("/");

                                    if (indEnd >= 0)
                                    {
                                        upperStr = upperStr.Substring(0, indEnd);
                                    }

                                    int sInd = upperStr.IndexOf(".");
                                    // Only the first label is dropped, so "abc.def.ghi" becomes
                                    // "def.ghi" and a host with no dot stays whole. The length
                                    // test stops a trailing dot from producing an empty string, so
                                    // "abc." is left unchanged.
                                    if (sInd >= 0 && (sInd + 1 < upperStr.Length))
                                    {
                                        upperStr = upperStr.Substring(sInd + 1);
                                    }

                                    // The first character is upper-cased and the rest lower-cased:
                                    // "def.ghi" becomes "Def.ghi". A one-character name is simply
                                    // upper-cased. An empty name, from an address that was only a
                                    // scheme, stays empty.
                                    if (upperStr.Length > 1)
                                    {
                                        upperStr = upperStr.Substring(0, 1).ToUpper() + upperStr.Substring(1).ToLower();
                                    }
                                    else
                                    {
                                        upperStr = upperStr.ToUpper();
                                    }

                                    // The derived name and the UserTagAttr type go to
                                    // GetAttrByNameOrCreate, and the attribute it returns is the
                                    // one used to build the combined index below.
                                    MetaDataServices.MetaDataAttr webAttr = this.db.GetAttrByNameOrCreate(upperStr,
                                                                                                            MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);

                                    // The target index's attributes, plus the host tag, form the
                                    // attribute set. GetIndexFromAttrs, called with true, returns
                                    // the index for that combined set, and the web item is filed
                                    // there.
                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);
                                    attrCollection.Add(webAttr);

                                    // ToArray with an element type is what turns the non-generic
                                    // ArrayList into a typed MetaDataAttr[]. An element of any
                                    // other type would throw InvalidCastException.
                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                    // The address is looked up again even when control arrived by
                                    // goto from the file route, where the same lookup had already
                                    // returned null, so in that case a new URL item is created.
                                    MetaDataServices.MetaDataItem webItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (webItem == null)
                                    {
                                        // A new web item stores 0 as its size and the drop time as
                                        // its date. It takes ResultTitle in the position where
                                        // file items take the file name, and the type "URL".
                                        webItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                gItem.ResultUrl,
                                                                                gItem.ResultTitle,
                                                                                0,
                                                                                DateTime.Now,
                                                                                "URL",
                                                                                null);
                                        this.db.InsertObject(webItem);
                                    }

                                    // The web item is attached to the combined tag index here, not
                                    // to the target's own index.
                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                        webItem.ItemId);

                                    // A second, direct link to the target's own index is also
                                    // written, so the web item is linked to both indexes.
                                    indexItemItem = new MetaDataServices.MetaDataIndexItem(targetNode.indexId,
                                                                                           webItem.ItemId);
                                    this.db.DeleteObject(indexItemItem);
                                    this.db.InsertObject(indexItemItem);

                                    retVal = true;

                                    break;
                                }
                            case 7:
                            case 8:
                                {
                                    // ProcessGoogleOutlookItem turns the Outlook result into
                                    // items. A null return leaves retVal false, while an empty
                                    // array still counts as success here.
                                    MetaDataServices.MetaDataItem[] gOutlookItems = this.ProcessGoogleOutlookItem(gItem);

                                    if (gOutlookItems != null)
                                    {
                                        // GetLength(0) equals Length for this one-dimensional
                                        // array. Each item gets only a direct link to the target's
                                        // index, with no AttachItemToIndexAndCalendar call.
                                        for (int i = 0; i < gOutlookItems.GetLength(0); i++)
                                        {
                                            MetaDataServices.MetaDataItem gOutlookItem = gOutlookItems[i];

                                            name = targetNode.indexId;
                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gOutlookItem.ItemId);
                                            this.db.DeleteObject(indexItemItem);
                                            this.db.InsertObject(indexItemItem);
                                        }

                                        retVal = true;
                                    }

                                    break;
                                }
                        }

                        break;
                    // List folders offer the same three routes as the unsorted branch. The main
                    // difference is that the file route writes the index link before calling
                    // AttachItemToIndexAndCalendar.
                    case MetaDataFolderType.EmailListsFolder:
                    case MetaDataFolderType.PostListsFolder:
                    case MetaDataFolderType.LabelListsFolder:
                        switch (gItem.ResultType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                {
                                    // The path lookup comes first here too, so a document stored
                                    // by an earlier drop is linked again rather than duplicated.
                                    MetaDataServices.MetaDataItem gDocItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (gDocItem == null)
                                    {
                                        if (gItem.ResultUrl.StartsWith("http://")
                                            || gItem.ResultUrl.StartsWith("https://"))
                                        {
                                            // This jumps to case 10 of this branch's inner switch,
                                            // so a web address follows the list branch's own web
                                            // route.
                                            goto case 10; // Web addresses are handled as URLs.
                                        }

                                        // As in the unsorted branch, a malformed path throws in
                                        // this constructor and a directory path reports Exists as
                                        // false.
                                        FileInfo fInfo = new FileInfo(gItem.ResultUrl);

                                        if (fInfo.Exists)
                                        {
                                            gDocItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                        fInfo.FullName,
                                                                        fInfo.Name,
                                                                        fInfo.Length,
                                                                        fInfo.LastWriteTime,
                                                                        "FILE",
                                                                        null);

                                            // The new file item is stored before the link below
                                            // refers to its ItemId.
                                            this.db.InsertObject(gDocItem);

                                            name = targetNode.indexId;
                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gDocItem.ItemId);

                                            // Attach the newly created index item to our current index
                                            this.db.DeleteObject(indexItemItem); // Clear out any existing copy
                                            // The link is written before
                                            // AttachItemToIndexAndCalendar runs on the same index
                                            // and item ids, the reverse of the order in the
                                            // unsorted branch.
                                            this.db.InsertObject(indexItemItem);

                                            AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);
                                        }
                                        else
                                        {
                                            // Only the message is shown on this path. No item row
                                            // and no link are written for the missing file.
                                            MessageBox.Show("Item " + gItem.ResultUrl + " could not be found.  This item may have been moved or deleted.", "Cound not find object",
                                                MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information);
                                        }
                                    }
                                    else
                                    {
                                        // An already stored item goes through the same
                                        // link-then-attach order as a new one.
                                        name = targetNode.indexId;

                                        indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                               gDocItem.ItemId);
                                        this.db.DeleteObject(indexItemItem);
                                        this.db.InsertObject(indexItemItem);

                                        AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);
                                    }

                                    retVal = true;
                                    break;
                                }
                            // This route matches the unsorted branch's web route step for step:
                            // host tag, combined index, attach to the combined index, then a
                            // direct link to the target's index.
                            case 10:
                                {
                                    string upperStr = gItem.ResultUrl;

                                    // The scheme is stripped by fixed lengths, as in the unsorted
                                    // branch, and an upper-case scheme is left in place.
                                    if (upperStr.StartsWith("http://"))
                                    {
                                        upperStr = upperStr.Substring(7);
                                    }
                                    else if (upperStr.StartsWith("https://"))
                                    {
                                        upperStr = upperStr.Substring(8);
                                    }

                                    // The host is cut at the first slash, and then its first
                                    // dot-separated label is dropped.
                                    int indEnd = upperStr.IndexOf("/");

                                    if (indEnd >= 0)
                                    {
                                        upperStr = upperStr.Substring(0, indEnd);
                                    }

                                    int sInd = upperStr.IndexOf(".");
                                    if (sInd >= 0 && (sInd + 1 < upperStr.Length))
                                    {
                                        upperStr = upperStr.Substring(sInd + 1);
                                    }

                                    // The capitalization rule is the same: "def.ghi" becomes
                                    // "Def.ghi", and a single character is upper-cased.
                                    if (upperStr.Length > 1)
                                    {
                                        upperStr = upperStr.Substring(0, 1).ToUpper() + upperStr.Substring(1).ToLower();
                                    }
                                    else
                                    {
                                        upperStr = upperStr.ToUpper();
                                    }

                                    MetaDataServices.MetaDataAttr webAttr = this.db.GetAttrByNameOrCreate(upperStr,
                                                                                                            MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);

                                    // The target's attributes are read fresh and the host tag is
                                    // appended, so the combined index differs from the target's
                                    // index by that one tag.
                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);
                                    attrCollection.Add(webAttr);

                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                    // An existing item with this address is reused. Otherwise a
                                    // new "URL" item with size 0 is stored before any link refers
                                    // to it.
                                    MetaDataServices.MetaDataItem webItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (webItem == null)
                                    {
                                        webItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                gItem.ResultUrl,
                                                                                gItem.ResultTitle,
                                                                                0,
                                                                                DateTime.Now,
                                                                                "URL",
                                                                                null);
                                        this.db.InsertObject(webItem);
                                    }

                                    // The attach call goes to the combined index, and the direct
                                    // link below goes to the target's own index.
                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                                        webItem.ItemId);

                                    indexItemItem = new MetaDataServices.MetaDataIndexItem(targetNode.indexId,
                                                                                           webItem.ItemId);
                                    this.db.DeleteObject(indexItemItem);
                                    this.db.InsertObject(indexItemItem);

                                    retVal = true;

                                    break;
                                }
                            case 7:
                            case 8:
                                {
                                    // Outlook results are turned into items by
                                    // ProcessGoogleOutlookItem. Each item is linked to the
                                    // target's index only.
                                    MetaDataServices.MetaDataItem[] gOutlookItems = this.ProcessGoogleOutlookItem(gItem);

                                    if (gOutlookItems != null)
                                    {
                                        for (int i = 0; i < gOutlookItems.GetLength(0); i++)
                                        {
                                            MetaDataServices.MetaDataItem gOutlookItem = gOutlookItems[i];

                                            name = targetNode.indexId;

                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gOutlookItem.ItemId);

                                            this.db.DeleteObject(indexItemItem);
                                            this.db.InsertObject(indexItemItem);
                                        }

                                        // This is set once the array is non-null, so an empty
                                        // array still returns true.
                                        retVal = true;
                                    }

                                    break;
                                }
                        }

                        break;
                    // Mailing folders repeat the list branch step for step. Only the Outlook route
                    // differs, in when it sets retVal.
                    case MetaDataFolderType.EmailMailingsFolder:
                    case MetaDataFolderType.PostMailingsFolder:
                    case MetaDataFolderType.LabelMailingsFolder:
                        switch (gItem.ResultType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                {
                                    // The path lookup decides whether a new "FILE" item is needed
                                    // or the stored one is linked again.
                                    MetaDataServices.MetaDataItem gDocItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (gDocItem == null)
                                    {
                                        if (gItem.ResultUrl.StartsWith("http://")
                                            || gItem.ResultUrl.StartsWith("https://"))
                                        {
                                            // An unmatched web address leaves the file route for
                                            // this branch's web route.
                                            goto case 10; // Web addresses are handled as URLs.
                                        }

                                        FileInfo fInfo = new FileInfo(gItem.ResultUrl);

                                        if (fInfo.Exists)
                                        {
                                            gDocItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                        fInfo.FullName,
                                                                        fInfo.Name,
                                                                        fInfo.Length,
                                                                        fInfo.LastWriteTime,
                                                                        "FILE",
                                                                        null);

                                            // The row is inserted before it is linked to the
                                            // target's index and passed to
                                            // AttachItemToIndexAndCalendar.
                                            this.db.InsertObject(gDocItem);

                                            name = targetNode.indexId;
                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gDocItem.ItemId);

                                            // Attach the newly created index item to our current index
                                            this.db.DeleteObject(indexItemItem); // Clear out any existing copy
                                            this.db.InsertObject(indexItemItem);


                                            AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);
                                        }
                                        else
                                        {
                                            // A path that is neither stored nor found on disk gets
                                            // only the message. Nothing is written for it.
                                            MessageBox.Show("Item " + gItem.ResultUrl + " could not be found.  This item may have been moved or deleted.", "Cound not find object",
                                                MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information);
                                        }
                                    }
                                    else
                                    {
                                        // A stored item is linked to the target's index and then
                                        // attached, in the same order as a new item.
                                        name = targetNode.indexId;

                                        indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                               gDocItem.ItemId);
                                        this.db.DeleteObject(indexItemItem);
                                        this.db.InsertObject(indexItemItem);

                                        AttachItemToIndexAndCalendar(this.db, this.ruleServer, name, gDocItem.ItemId);
                                    }

                                    retVal = true;
                                    break;
                                }
                            // This is the same host-tag web route: derive the tag, build the
                            // combined index, attach the item there, and link it directly to the
                            // target's index.
                            case 10:
                                {
                                    string upperStr = gItem.ResultUrl;

                                    if (upperStr.StartsWith("http://"))
                                    {
                                        upperStr = upperStr.Substring(7);
                                    }
                                    else if (upperStr.StartsWith("https://"))
                                    {
                                        upperStr = upperStr.Substring(8);
                                    }

                                    int indEnd = upperStr.IndexOf("/");

                                    if (indEnd >= 0)
                                    {
                                        upperStr = upperStr.Substring(0, indEnd);
                                    }

                                    int sInd = upperStr.IndexOf(".");
                                    if (sInd >= 0 && (sInd + 1 < upperStr.Length))
                                    {
                                        upperStr = upperStr.Substring(sInd + 1);
                                    }

                                    if (upperStr.Length > 1)
                                    {
                                        upperStr = upperStr.Substring(0, 1).ToUpper() + upperStr.Substring(1).ToLower();
                                    }
                                    else
                                    {
                                        upperStr = upperStr.ToUpper();
                                    }

                                    MetaDataServices.MetaDataAttr webAttr = this.db.GetAttrByNameOrCreate(upperStr,
                                                                                                            MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);

                                    // The host tag is added to a fresh copy of the target's
                                    // attributes, which gives the combined index the item is
                                    // attached to.
                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);
                                    attrCollection.Add(webAttr);

                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                    // The address lookup reuses a stored URL item, and only a
                                    // missing one is created and inserted.
                                    MetaDataServices.MetaDataItem webItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (webItem == null)
                                    {
                                        webItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                gItem.ResultUrl,
                                                                                gItem.ResultTitle,
                                                                                0,
                                                                                DateTime.Now,
                                                                                "URL",
                                                                                null);
                                        this.db.InsertObject(webItem);
                                    }

                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                                        webItem.ItemId);

                                    // The direct link to the target's own index is written after
                                    // the attach to the combined index.
                                    indexItemItem = new MetaDataServices.MetaDataIndexItem(targetNode.indexId,
                                                                                           webItem.ItemId);
                                    this.db.DeleteObject(indexItemItem);
                                    this.db.InsertObject(indexItemItem);

                                    retVal = true;

                                    break;
                                }
                            case 7:
                            case 8:
                                {
                                    // The items from ProcessGoogleOutlookItem are each linked to
                                    // the target's index, with no attach call.
                                    MetaDataServices.MetaDataItem[] gOutlookItems = this.ProcessGoogleOutlookItem(gItem);

                                    if (gOutlookItems != null)
                                    {
                                        for (int i = 0; i < gOutlookItems.GetLength(0); i++)
                                        {
                                            MetaDataServices.MetaDataItem gOutlookItem = gOutlookItems[i];

                                            name = targetNode.indexId;

                                            indexItemItem = new MetaDataServices.MetaDataIndexItem(name,
                                                                                                    gOutlookItem.ItemId);

                                            this.db.DeleteObject(indexItemItem);
                                            this.db.InsertObject(indexItemItem);
                                            // Here success is set inside the loop, so an empty
                                            // array from ProcessGoogleOutlookItem leaves retVal
                                            // false.
                                            retVal = true;
                                        }
                                    }

                                    break;
                                }
                        }

                        break;
                    // Campaign folders also build subfolders under the node: a "Calendar" folder
                    // on every route that writes items, an extension folder for files, and a tag
                    // folder for web results. The Outlook route here reads the mail through an
                    // Outlook connection instead of calling ProcessGoogleOutlookItem.
                    case MetaDataFolderType.EmailCampaignsFolder:
                    case MetaDataFolderType.PostCampaignsFolder:
                    case MetaDataFolderType.LabelCampaignsFolder:
                        switch (gItem.ResultType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                {
                                    // gUrl keeps the original address for the directory-attribute
                                    // step at the end of this case.
                                    string gUrl = gItem.ResultUrl;
                                    MetaDataServices.MetaDataItem gDocItem = this.db.GetObjectFromPath(gUrl);

                                    if (gDocItem == null)
                                    {
                                        if (gItem.ResultUrl.StartsWith("http://")
                                            || gItem.ResultUrl.StartsWith("https://"))
                                        {
                                            // An unmatched web address moves to this branch's web
                                            // route, which builds the tag subfolder instead of the
                                            // extension one.
                                            goto case 10; // Web addresses are handled as URLs.
                                        }

                                        // The file is looked up on disk only when no stored item
                                        // matched the address.
                                        FileInfo fInfo = new FileInfo(gUrl);

                                        if (fInfo.Exists)
                                        {
                                            gDocItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                        fInfo.FullName,
                                                                        fInfo.Name,
                                                                        fInfo.Length,
                                                                        fInfo.LastWriteTime,
                                                                        "FILE",
                                                                        null);

                                            this.db.InsertObject(gDocItem);
                                        }
                                        else
                                        {
                                            MessageBox.Show("Item " + gItem.ResultUrl + " could not be found.  This item may have been moved or deleted.", "Cound not find object",
                                                MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information);
                                            // Returning here skips the attach call and all
                                            // subfolder setup, so a missing file changes nothing
                                            // in the database.
                                            return false;
                                        }
                                    }

                                    // Attach all items to our index regardless.
                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, targetNode.indexId, gDocItem.ItemId);

                                    // Subfolders are found by name under the node's uniqueId, so
                                    // this name is what stops a second "Calendar" folder from
                                    // being created on later drops.
                                    tStr = "Calendar";
                                    tType = MetaDataFolderType.AlwaysDescendingFolder;
                                    // GetSubFolderByName searches the children of
                                    // targetNode.uniqueId. A null result means no child with that
                                    // name exists yet.
                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        // A new folder gets a fresh Guid, the name and type set
                                        // just above, and the target's indexId, so it points at
                                        // the same index as its parent node.
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                            tStr,                                            
                                                                                        tType,
                                                                                        targetNode.indexId);
                                        this.db.DeleteObject(rFolder);
                                        // The folder row is stored first. The hierarchy row below
                                        // is what places it under the node.
                                        this.db.InsertObject(rFolder);

                                        // The hierarchy row links the parent uniqueId to the new
                                        // FolderId. Without it the folder row would exist but not
                                        // appear under the node.
                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                               targetNode.uniqueId,
                                                                                               rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        // This is set only when a folder was created. Finding an
                                        // existing folder leaves the node's state as it was.
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            // The enum name of the folder type is passed as the
                                            // icon key string, and GetImageIndex chooses the list
                                            // image from the folder's type and name.
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                                                                    rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                                                                    rFolder.FolderId,
                                                                                                    rFolder.IndexId,
                                                                                                    iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType, rFolder.FolderName);

                                            // ItemExists is checked first so that an equal entry
                                            // already in the current list view is not added again.
                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    // This block runs whether or not the folder was just created.
                                    // When it was, the block above has already added it, and the
                                    // ItemExists check is what prevents a second entry. rFolder
                                    // here is the Calendar folder, whether found or created.
                                    if (this.lViewHandler != null)
                                    {
                                        string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                                                rFolder.FolderType);

                                        MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                                                                rFolder.FolderId,
                                                                                                rFolder.IndexId,
                                                                                                iconStr);

                                        lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType, rFolder.FolderName);

                                        if (!this.ItemExists(lvItem))
                                        {
                                            this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                        }
                                    }

                                    // The extension folder's name is the display name of
                                    // ExtensionAttr. tStr and tType are set together before the
                                    // lookup, as for the Calendar folder.
                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                    tType = MetaDataFolderType.FileExtensionFolder;

                                    // The same find-or-create steps follow. The difference is that
                                    // this folder's list view entry is added only when it is newly
                                    // created.
                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                                        tStr,
                                                                                        tType,
                                                                                        targetNode.indexId);
                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                               targetNode.uniqueId,
                                                                                               rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        // The node state is reset only when this folder had to be
                                        // created.
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                                          rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                                                                   rFolder.FolderId,
                                                                                                   rFolder.IndexId,
                                                                                                   iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType, rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    if (gUrl != null)
                                    {
                                        // The last directory name of the path becomes an extension
                                        // attribute. "C:\Docs\Reports\q1.doc" gives the directory
                                        // "C:\Docs\Reports", and the text after its last backslash
                                        // is "Reports". With no backslash, LastIndexOf returns -1,
                                        // so +1 is 0 and the whole directory string is kept.
                                        string catStr = System.IO.Path.GetDirectoryName(gUrl);
                                        catStr = catStr.Substring(catStr.LastIndexOf("\\") + 1);

                                        // The target's attributes plus the directory attribute
                                        // select a second index for the document, which keeps
                                        // files from different directories apart under the same
                                        // node.
                                        ArrayList catCollection = this.db.GetAttrsByIndexId(targetNode.indexId);

                                        MetaDataServices.MetaDataAttr catAttr = this.db.GetAttrByNameOrCreate(catStr, MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                        catCollection.Add(catAttr);

                                        MetaDataServices.MetaDataAttr[] catArray = (MetaDataServices.MetaDataAttr[])catCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                        // GetIndexFromAttrs is called with true, as on the web
                                        // route, and the index it returns receives the link below.
                                        MetaDataServices.MetaDataAttrIndex catIndex = this.db.GetIndexFromAttrs(catArray, true);

                                        MetaDataServices.MetaDataIndexItem addItem = new MetaDataServices.MetaDataIndexItem(catIndex.AttrIndexId,
                                                                                                                            gDocItem.ItemId);
                                        // Only a direct link is written to this directory index.
                                        // AttachItemToIndexAndCalendar is not called for it.
                                        this.db.DeleteObject(addItem);
                                        this.db.InsertObject(addItem);
                                    }

                                    break;
                                }
                            // A web result dropped on a campaign is attached to the combined
                            // host-tag index and gets the "Calendar" and tag subfolders. No direct
                            // link to the target's own index is written on this route.
                            case 10:
                                {
                                    string upperStr = gItem.ResultUrl;

                                    // The host name is derived from the address with the same
                                    // scheme, slash, first-label and capitalization rules as in
                                    // the other web routes.
                                    if (upperStr.StartsWith("http://"))
                                    {
                                        upperStr = upperStr.Substring(7);
                                    }
                                    else if (upperStr.StartsWith("https://"))
                                    {
                                        upperStr = upperStr.Substring(8);
                                    }

                                    int indEnd = upperStr.IndexOf("/");

                                    if (indEnd >= 0)
                                    {
                                        upperStr = upperStr.Substring(0, indEnd);
                                    }

                                    int sInd = upperStr.IndexOf(".");
                                    if (sInd >= 0 && (sInd + 1 < upperStr.Length))
                                    {
                                        upperStr = upperStr.Substring(sInd + 1);
                                    }

                                    if (upperStr.Length > 1)
                                    {
                                        upperStr = upperStr.Substring(0, 1).ToUpper() + upperStr.Substring(1).ToLower();
                                    }
                                    else
                                    {
                                        upperStr = upperStr.ToUpper();
                                    }

                                    MetaDataServices.MetaDataAttr webAttr = this.db.GetAttrByNameOrCreate(upperStr,
                                                                                                            MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);

                                    // The tag is added to the target's attributes, and the
                                    // resulting combined index is where the web item is attached.
                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);
                                    attrCollection.Add(webAttr);

                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                    // A stored URL item is reused. Only a missing one is created
                                    // with size 0 and the drop time.
                                    MetaDataServices.MetaDataItem webItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (webItem == null)
                                    {
                                        webItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                gItem.ResultUrl,
                                                                                gItem.ResultTitle,
                                                                                0,
                                                                                DateTime.Now,
                                                                                "URL",
                                                                                null);
                                        this.db.InsertObject(webItem);
                                    }

                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                                      webItem.ItemId);

                                    // The Calendar folder is looked up under the node and created
                                    // only if missing. Unlike the file route, its list view entry
                                    // is added only on creation.
                                    tStr = "Calendar";
                                    tType = MetaDataFolderType.AlwaysDescendingFolder;
                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                            tStr,                                            
                                                                                        tType,
                                                                                        targetNode.indexId);

                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                targetNode.uniqueId,
                                                                                                                rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        // The state reset happens only on the creation path,
                                        // matching the campaign file route.
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                rFolder.FolderId,
                                                rFolder.IndexId,
                                                iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType,
                                                                                                                        rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    // The tag folder takes its name from the display name of
                                    // UserTagAttr and has the TagsFolder type. It plays the part
                                    // the extension folder plays on the file route.
                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);
                                    tType = MetaDataFolderType.TagsFolder;

                                    // The lookup by name under the node means a second web drop
                                    // finds this folder and creates nothing.
                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                                        tStr,
                                                                                        tType,
                                                                                        targetNode.indexId);

                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                targetNode.uniqueId,
                                                                                                                rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        // The node state is reset only when the tag folder was
                                        // created.
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                rFolder.FolderId,
                                                rFolder.IndexId,
                                                iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType,
                                                                                                                        rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    break;
                                }
                            // This route opens Outlook itself and builds the mail item and its
                            // attachment items here. If Outlook is not installed, or the id or the
                            // Outlook item cannot be resolved, nothing is written.
                            case 7:
                            case 8:
                                {
                                    if (OutlookUtilityLibrary.IsOutlookInstalled())
                                    {
                                        // The connection is stored in oc and reused by later
                                        // drops, so the setup and wait below run only while oc is
                                        // still null.
                                        if (this.oc == null)
                                        {
                                            try
                                            {
                                                // GetActiveObject returns the running Outlook
                                                // instance and throws when none is registered. Both
                                                // that exception and a null result fall back to the
                                                // parameterless OutlookConnection constructor.
                                                Microsoft.Office.Interop.Outlook.Application tApplication = (Microsoft.Office.Interop.Outlook.Application)Marshal.GetActiveObject("Outlook.Application");

                                                if (tApplication != null)
                                                {
                                                    this.oc = new OutlookConnection(tApplication);
                                                }
                                                else
                                                {
                                                    this.oc = new OutlookConnection();
                                                }
                                            }
                                            catch
                                            {
                                                this.oc = new OutlookConnection();
                                            }

                                            // Open is called on either kind of connection before
                                            // any folder is accessed.
                                            this.oc.Open();

                                            bool complete = false;
                                            int count = 0; // 30 seconds max to wait

                                            // The loop polls GetSpecialFolder for Contacts and
                                            // treats any exception as not ready. Each failure
                                            // sleeps 1000 ms and adds 1000 to count, so after 30
                                            // failures count reaches 30000 and polling stops. The
                                            // method continues even if no attempt succeeded, and
                                            // the calling thread is blocked for the whole wait.
                                            while (!complete && count < 30000)
                                            {
                                                try
                                                {
                                                    this.oc.GetSpecialFolder(OutlookSpecialFolders.Contacts);
                                                    complete = true;
                                                }
                                                catch
                                                {
                                                    System.Threading.Thread.Sleep(1000);
                                                    count += 1000;
                                                }
                                            }
                                        }

                                        // The result address and its ResultType, cast to
                                        // GoogleSearchResultType, are turned into an Outlook id. A
                                        // null id ends this route with no writes.
                                        string oId = GoogleSearchLibraries.GoogleSearchResult.GetId(gItem.ResultUrl, (GoogleSearchLibraries.GoogleSearchResultType)gItem.ResultType);

                                        if (oId != null)
                                        {
                                            // The second argument is passed as null. A null item
                                            // also ends the route with no writes.
                                            OutlookLibraries.OutlookItem oItem = this.oc.GetOutlookItem(oId, null);

                                            if (oItem != null)
                                            {
                                                // The parent folder's name is used below as an
                                                // extension attribute for every item built from this
                                                // mail.
                                                OutlookLibraries.OutlookFolderInfo oFolderItem = oItem.GetParentFolderInfo();

                                                ArrayList oItems = new ArrayList();
                                                // The row serves only as a container filled by
                                                // FillDataRow and is never added to the table. A
                                                // DBNull in Subject, SenderName, Size, ReceivedTime,
                                                // EntryID or StoreID makes the casts below throw,
                                                // and that reaches the outer catch.
                                                DataTable emailTypeTable = oItem.CreateTableFromSchema();

                                                DataRow emailTypeRow = emailTypeTable.NewRow();
                                                oItem.FillDataRow(emailTypeRow);

                                                DateTime receiveDate = new DateTime(4501, 1, 1);

                                                string subj = (String)emailTypeRow["Subject"];
                                                string sndName = (String)emailTypeRow["SenderName"];
                                                int length = (Int32)emailTypeRow["Size"];
                                                receiveDate = (DateTime)emailTypeRow["ReceivedTime"];
                                                string entryId = (String)emailTypeRow["EntryID"];
                                                string storeId = (String)emailTypeRow["StoreID"];
                                                string iType = "Outlook Mail";

                                                // The mail item has the type "Outlook Mail" and
                                                // takes EntryID and StoreID as its two application
                                                // ids, which are what the lookup below matches on.
                                                MetaDataServices.MetaDataItem mailItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                                                            subj,
                                                                                                                            sndName,
                                                                                                                            length,
                                                                                                                            receiveDate,
                                                                                                                            iType,
                                                                                                                            entryId,
                                                                                                                            storeId);
                                                oItems.Add(mailItem);

                                                // Attachment rows are read using the AttachmentItem
                                                // schema. A null array means no attachment items are
                                                // added, and only the mail is processed.
                                                DataRow[] oa = oItem.GetAttachmentRows(new OutlookSchema().AttachmentItem);

                                                if (oa != null)
                                                {
                                                    foreach (DataRow dr in oa)
                                                    {
                                                        string displayName = null;

                                                        if (!dr.IsNull("DisplayName"))
                                                        {
                                                            // Check to see if we have a display name first, otherwise default to the
                                                            // Filename property.
                                                            displayName = (string)dr["DisplayName"];
                                                        }

                                                        // A blank or whitespace display name counts as
                                                        // missing, so the FileName column is tried next. If
                                                        // both are missing, the attachment is skipped.
                                                        if (displayName == null || displayName.Trim().Length == 0)
                                                        {
                                                            if (!dr.IsNull("FileName"))
                                                            {
                                                                displayName = (string)dr["FileName"];
                                                            }
                                                        }

                                                        if (displayName != null && displayName.Trim().Length != 0)
                                                        {
                                                            // The description reuses the mail's ItemDescription
                                                            // with an "Attachment: " prefix, or is just
                                                            // "Attachment" when that is null.
                                                            string description = mailItem.ItemDescription;

                                                            if (description != null)
                                                            {
                                                                description = "Attachment: " + mailItem.ItemDescription;
                                                            }
                                                            else
                                                            {
                                                                description = "Attachment";
                                                            }

                                                            // We have an attachment embedded within, add it in now.
                                                            MetaDataServices.MetaDataItem attachmentItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                                                                            description,
                                                                                                                                            displayName,
                                                                                                                                            mailItem.ItemNumeric,
                                                                                                                                            mailItem.ItemDate,
                                                                                                                                            "Outlook Attachment",
                                                                                                                                            mailItem.ItemFirstApplicationId,
                                                                                                                                            mailItem.ItemSecondApplicationId);

                                                            // Each attachment takes the mail's numeric value,
                                                            // date and both application ids. It can therefore be
                                                            // told apart from the mail only by its type, and
                                                            // from other attachments only by its name.
                                                            oItems.Add(attachmentItem);
                                                        }
                                                    }
                                                }

                                                // Each item, the mail first and then its attachments
                                                // in row order, goes through the same steps: find or
                                                // insert it, choose an index from the target's
                                                // attributes and the Outlook folder name, link it,
                                                // and make sure the subfolders exist.
                                                foreach (MetaDataServices.MetaDataItem indexItem in oItems)
                                                {
                                                    // Existing items are found by their application ids.
                                                    // An attachment carries the mail's ids, so it is
                                                    // matched by its name among the rows with them.
                                                    MetaDataServices.MetaDataItem pItem = this.db.GetObjectFromApplicationIds(indexItem.ItemFirstApplicationId,
                                                                                                                                indexItem.ItemSecondApplicationId);

                                                    if (indexItem.ItemType.Equals("Outlook Attachment"))
                                                    {
                                                        pItem = null;
                                                        // If several stored attachments share the type and
                                                        // name, the loop keeps the last one. If none match,
                                                        // pItem stays null and a new row is inserted.
                                                        foreach (MetaDataServices.MetaDataItem storedItem in this.db.GetObjectsFromApplicationIds(indexItem.ItemFirstApplicationId,
                                                                                                                                                    indexItem.ItemSecondApplicationId))
                                                        {
                                                            if (indexItem.ItemType.Equals(storedItem.ItemType) && indexItem.ItemName.Equals(storedItem.ItemName))
                                                                pItem = storedItem;
                                                        }
                                                    }

                                                    // Only items with no stored match are inserted.
                                                    // After this, pItem is the stored row however it was
                                                    // found, and its ItemId is used for every link
                                                    // below.
                                                    if (pItem == null)
                                                    {
                                                        this.db.InsertObject(indexItem);
                                                        pItem = indexItem;
                                                    }

                                                    MetaDataServices.MetaDataFolder addFolder = null;

                                                    // strAttr is the Outlook folder name, which is the
                                                    // same for every item from this mail.
                                                    string strAttr = oFolderItem.FolderName;

                                                    // The target's attributes are read fresh for each
                                                    // item, because the Add calls below change the list.
                                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);

                                                    // The type is read from pItem, so a stored row found
                                                    // by application ids decides this test even though
                                                    // the items built above are mail or attachment
                                                    // types. "Outlook Contacts" is added only when the
                                                    // target index has no attributes of its own.
                                                    if (pItem.ItemType.Equals("Outlook Contact")
                                                         && attrCollection.Count == 0)
                                                    {
                                                        // Add our outlook contacts container to identify this new index.
                                                        attrCollection.Add(this.db.GetAttrByNameOrCreate("Outlook Contacts", MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr));
                                                    }

                                                    // A missing folder attribute is built here with a
                                                    // fresh Guid as an ExtensionAttr and inserted,
                                                    // rather than through GetAttrByNameOrCreate.
                                                    MetaDataServices.MetaDataAttr tAttr = this.db.GetAttrByName(strAttr);

                                                    if (tAttr == null)
                                                    {
                                                        // Attribute not found, go ahead and insert 
                                                        tAttr = new MetaDataServices.MetaDataAttr(Guid.NewGuid().ToString(),
                                                                                                          strAttr,
                                                                                                        MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                                        this.db.DeleteObject(tAttr);
                                                        this.db.InsertObject(tAttr);
                                                    }

                                                    attrCollection.Add(tAttr);

                                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                                    // The index for the target's attributes plus the
                                                    // folder attribute is the one that receives this
                                                    // item.
                                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                                    // Items that are not contacts are attached to that
                                                    // index and get the Calendar subfolder. Contacts get
                                                    // only the direct link in the else block.
                                                    if (!pItem.ItemType.Equals("Outlook Contact"))
                                                    {
                                                        AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                                                            pItem.ItemId);

                                                        tStr = "Calendar";
                                                        tType = MetaDataFolderType.AlwaysDescendingFolder;

                                                        // The Calendar folder is looked up for every
                                                        // non-contact item. After the first pass it is
                                                        // found, so only one folder is ever created per
                                                        // node.
                                                        addFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                                        if (addFolder == null)
                                                        {
                                                            addFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                tStr,
                                                                                                                tType,
                                                                                                                targetNode.indexId);
                                                            this.db.DeleteObject(addFolder);
                                                            this.db.InsertObject(addFolder);

                                                            folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                                    targetNode.uniqueId,
                                                                                                                                    addFolder.FolderId);

                                                            // Attach the new folder to the target node.
                                                            this.db.DeleteObject(folderHierarchyItem);
                                                            this.db.InsertObject(folderHierarchyItem);

                                                            targetNode.currentState = ExplorerNode.NodeState.NONE; // Always refesh this node

                                                            // Show the folder in the list view.
                                                            if (this.lViewHandler != null)
                                                            {
                                                                string iconStr = Enum.GetName(
                                                                                    typeof(MetaDataServices.MetaDataFolderType),
                                                                                        addFolder.FolderType);

                                                                MetaDataListViewItem lvItem = new MetaDataListViewItem(addFolder.FolderName,
                                                                                                                       addFolder.FolderId,
                                                                                                                       addFolder.IndexId,
                                                                                                                       iconStr);

                                                                lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(addFolder.FolderType, addFolder.FolderName);

                                                                if (!this.ItemExists(lvItem))
                                                                {
                                                                    this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                                                }
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Contact items are only attached to the index.
                                                        indexItemItem = new MetaDataServices.MetaDataIndexItem(attrIndex.AttrIndexId,
                                                                                                                pItem.ItemId);
                                                        this.db.DeleteObject(indexItemItem);
                                                        this.db.InsertObject(indexItemItem);
                                                    }

                                                    // The extension folder is ensured for every item,
                                                    // contacts included, inside the loop. Later passes
                                                    // find it, so it is created at most once per node.
                                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                                    tType = MetaDataFolderType.FileExtensionFolder;
                                                    addFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                                    if (addFolder == null)
                                                    {
                                                        addFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                            tStr,
                                                                                                        tType,
                                                                                                        targetNode.indexId);
                                                        this.db.DeleteObject(addFolder);
                                                        this.db.InsertObject(addFolder);

                                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                            targetNode.uniqueId,
                                                                                                                            addFolder.FolderId);

                                                        // Attach the new folder to the target node.
                                                        this.db.DeleteObject(folderHierarchyItem);
                                                        this.db.InsertObject(folderHierarchyItem);

                                                        targetNode.currentState = ExplorerNode.NodeState.NONE; // Always refesh this node

                                                        // Show the folder in the list view.
                                                        if (this.lViewHandler != null)
                                                        {
                                                            string iconStr = Enum.GetName(
                                                                                    typeof(MetaDataServices.MetaDataFolderType),
                                                                                    addFolder.FolderType);

                                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(addFolder.FolderName,
                                                                                                                   addFolder.FolderId,
                                                                                                                   addFolder.IndexId,
                                                                                                                   iconStr);

                                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(addFolder.FolderType,
                                                                                                                        addFolder.FolderName);

                                                            if (!this.ItemExists(lvItem))
                                                            {
                                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    break;
                                }
                        }

                        break;
                    // Placeholder folders get the same records as campaign folders. New subfolders
                    // created here by the file and Outlook routes do not reset
                    // targetNode.currentState, and the Outlook route adds nothing to the list
                    // view.
                    case MetaDataFolderType.EmailPlaceholdersFolder:
                    case MetaDataFolderType.PostPlaceholdersFolder:
                    case MetaDataFolderType.LabelPlaceholdersFolder:
                        switch (gItem.ResultType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                {
                                    // tUrl keeps the original address for the directory-attribute
                                    // step at the end of this case.
                                    string tUrl = gItem.ResultUrl;

                                    MetaDataServices.MetaDataItem gDocItem = this.db.GetObjectFromPath(tUrl);

                                    if (gDocItem == null)
                                    {
                                        if (gItem.ResultUrl.StartsWith("http://")
                                            || gItem.ResultUrl.StartsWith("https://"))
                                        {
                                            // An unmatched web address moves to this branch's web
                                            // route, which builds the tag subfolder.
                                            goto case 10; // Web addresses are handled as URLs.
                                        }

                                        // Catch any other file / folder / program types
                                        FileInfo fInfo = new FileInfo(tUrl);

                                        if (fInfo.Exists)
                                        {
                                            // Create and insert the item into the database.
                                            gDocItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                        fInfo.FullName,
                                                                        fInfo.Name,
                                                                        fInfo.Length,
                                                                        fInfo.LastWriteTime,
                                                                        "FILE",
                                                                        null);

                                            this.db.InsertObject(gDocItem);
                                        }
                                        else
                                        {
                                            MessageBox.Show("Item " + gItem.ResultUrl + " could not be found.  This item may have been moved or deleted.", "Cound not find object",
                                                MessageBoxButtons.OK,
                                                 MessageBoxIcon.Information);
                                            // Returning here skips the attach call and all
                                            // subfolder setup, so a missing file writes nothing.
                                            return false;
                                        }
                                    }

                                    // Attach all items to our index regardless.
                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, targetNode.indexId, gDocItem.ItemId);


                                    tStr = "Calendar";
                                    tType = MetaDataFolderType.AlwaysDescendingFolder;

                                    // The Calendar folder is found by name under the node's
                                    // uniqueId and created only when missing.
                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                            tStr,                                            
                                                                                        tType,
                                                                                        targetNode.indexId);
                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                               targetNode.uniqueId,
                                                                                               rFolder.FolderId);
                                        this.db.DeleteObject(folderHierarchyItem);
                                        // The hierarchy link is written without resetting the
                                        // node's state, unlike the campaign file route.
                                        this.db.InsertObject(folderHierarchyItem);
                                    }

                                    // Show the folder in the list view.
                                    if (this.lViewHandler != null)
                                    {
                                        // The Calendar folder's list entry is added whether the
                                        // folder was found or created, and ItemExists prevents a
                                        // duplicate entry.
                                        string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                        MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                rFolder.FolderId,
                                                rFolder.IndexId,
                                                iconStr);

                                        lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType, rFolder.FolderName);

                                        if (!this.ItemExists(lvItem))
                                        {
                                            this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                        }
                                    }

                                    // The extension folder is ensured next. After this lookup,
                                    // rFolder refers to it for the rest of the case.
                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                    tType = MetaDataFolderType.FileExtensionFolder;

                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                                        tStr,
                                                                                        tType,
                                                                                        targetNode.indexId);

                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                targetNode.uniqueId,
                                                                                                                rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);
                                    }

                                    // Add the containing directory's name as an attribute.
                                    // This will differentiate each item from the others.
                                    if (tUrl != null)
                                    {
                                        // The directory name rule matches the campaign branch: the
                                        // text after the last backslash of the path's directory
                                        // part becomes an extension attribute.
                                        string catStr = System.IO.Path.GetDirectoryName(tUrl);
                                        catStr = catStr.Substring(catStr.LastIndexOf("\\") + 1);

                                        ArrayList catCollection = this.db.GetAttrsByIndexId(targetNode.indexId);

                                        MetaDataServices.MetaDataAttr catAttr = this.db.GetAttrByNameOrCreate(catStr, MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                        catCollection.Add(catAttr);

                                        MetaDataServices.MetaDataAttr[] catArray = (MetaDataServices.MetaDataAttr[])catCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                        // The target's attributes plus the directory attribute
                                        // select the index the document is linked to. Only a
                                        // direct link is written there.
                                        MetaDataServices.MetaDataAttrIndex catIndex = this.db.GetIndexFromAttrs(catArray, true);

                                        indexItemItem = new MetaDataServices.MetaDataIndexItem(catIndex.AttrIndexId,
                                                                                               gDocItem.ItemId);
                                        this.db.DeleteObject(indexItemItem);
                                        this.db.InsertObject(indexItemItem);

                                        // rFolder at this point is the extension folder, so this
                                        // adds that folder's entry to the list view, and only on
                                        // the path where tUrl is non-null.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                rFolder.FolderId,
                                                rFolder.IndexId,
                                                iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType, rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }
                                }

                                // The file route's break sits after its closing brace. Control
                                // reaches it when the block ends.
                                break;
                            // This route matches the campaign web route: host tag, combined index,
                            // attach there, then ensure the Calendar and tag subfolders, resetting
                            // node state and adding list entries only for newly created folders.
                            case 10:
                                {
                                    string upperStr = gItem.ResultUrl;

                                    // The scheme is stripped by length, 7 or 8 characters, and the
                                    // host is then cut at its first slash.
                                    if (upperStr.StartsWith("http://"))
                                    {
                                        upperStr = upperStr.Substring(7);
                                    }
                                    else if (upperStr.StartsWith("https://"))
                                    {
                                        upperStr = upperStr.Substring(8);
                                    }

                                    int indEnd = upperStr.IndexOf("/");

                                    if (indEnd >= 0)
                                    {
                                        upperStr = upperStr.Substring(0, indEnd);
                                    }

                                    // Dropping the first label turns "abc.def.ghi" into "def.ghi".
                                    // With no dot, the host stays whole.
                                    int sInd = upperStr.IndexOf(".");
                                    if (sInd >= 0 && (sInd + 1 < upperStr.Length))
                                    {
                                        upperStr = upperStr.Substring(sInd + 1);
                                    }

                                    if (upperStr.Length > 1)
                                    {
                                        upperStr = upperStr.Substring(0, 1).ToUpper() + upperStr.Substring(1).ToLower();
                                    }
                                    else
                                    {
                                        upperStr = upperStr.ToUpper();
                                    }

                                    MetaDataServices.MetaDataAttr webAttr = this.db.GetAttrByNameOrCreate(upperStr,
                                                                                                            MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);

                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);
                                    attrCollection.Add(webAttr);

                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                    // The combined index of the target's attributes plus the host
                                    // tag receives the web item.
                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                    MetaDataServices.MetaDataItem webItem = this.db.GetObjectFromPath(gItem.ResultUrl);

                                    if (webItem == null)
                                    {
                                        webItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                gItem.ResultUrl,
                                                                                gItem.ResultTitle,
                                                                                0,
                                                                                DateTime.Now,
                                                                                "URL",
                                                                                null);
                                        this.db.InsertObject(webItem);
                                    }

                                    // No direct link to the target's own index follows on this
                                    // route, the same as for campaigns.
                                    AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                        webItem.ItemId);

                                    tStr = "Calendar";
                                    tType = MetaDataFolderType.AlwaysDescendingFolder;

                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                            tStr,                                            
                                                                                        tType,
                                                                                        targetNode.indexId);

                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                targetNode.uniqueId,
                                                                                                                rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                rFolder.FolderId,
                                                rFolder.IndexId,
                                                iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType,
                                                                                                                        rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    // The tag folder is named from the display name of UserTagAttr
                                    // and is created only when the lookup finds none.
                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.UserTagAttr);
                                    tType = MetaDataFolderType.TagsFolder;

                                    rFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                    if (rFolder == null)
                                    {
                                        rFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                                        tStr,
                                                                                        tType,
                                                                                        targetNode.indexId);

                                        this.db.DeleteObject(rFolder);
                                        this.db.InsertObject(rFolder);

                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                targetNode.uniqueId,
                                                                                                                rFolder.FolderId);

                                        // Attach the new folder to the target node.
                                        this.db.DeleteObject(folderHierarchyItem);
                                        this.db.InsertObject(folderHierarchyItem);

                                        targetNode.currentState = ExplorerNode.NodeState.NONE;

                                        // Show the folder in the list view.
                                        if (this.lViewHandler != null)
                                        {
                                            string iconStr = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType),
                                                rFolder.FolderType);

                                            MetaDataListViewItem lvItem = new MetaDataListViewItem(rFolder.FolderName,
                                                       rFolder.FolderId,
                                                       rFolder.IndexId,
                                                       iconStr);

                                            lvItem.ImageIndex = this.iconImageHandler.GetImageIndex(rFolder.FolderType,
                                                                                                       rFolder.FolderName);

                                            if (!this.ItemExists(lvItem))
                                            {
                                                this.lViewHandler.CurrentListView.Items.Add(lvItem);
                                            }
                                        }
                                    }

                                    break;
                                }
                            case 7:
                            case 8:
                                {
                                    // The connection setup and wait are the same as on the
                                    // campaign Outlook route and use the same oc field, so
                                    // whichever branch handles the first Outlook drop opens the
                                    // connection for both.
                                    if (OutlookUtilityLibrary.IsOutlookInstalled())
                                    {
                                        if (this.oc == null)
                                        {
                                            // Connect to Outlook, reusing a running instance when there is one.
                                            try
                                            {
                                                Microsoft.Office.Interop.Outlook.Application tApplication = (Microsoft.Office.Interop.Outlook.Application)Marshal.GetActiveObject("Outlook.Application");

                                                if (tApplication != null)
                                                {
                                                    this.oc = new OutlookConnection(tApplication);
                                                }
                                                else
                                                {
                                                    this.oc = new OutlookConnection();
                                                }
                                            }
                                            catch
                                            {
                                                this.oc = new OutlookConnection();
                                            }

                                            this.oc.Open();

                                            bool complete = false;
                                            int count = 0; // 30 seconds max to wait

                                            // Up to 30 polls, 1000 ms apart, before the route
                                            // continues whether or not Contacts became reachable.
                                            while (!complete && count < 30000)
                                            {
                                                try
                                                {
                                                    this.oc.GetSpecialFolder(OutlookSpecialFolders.Contacts);
                                                    complete = true;
                                                }
                                                catch
                                                {
                                                    System.Threading.Thread.Sleep(1000);
                                                    count += 1000;
                                                }
                                            }
                                        }

                                        // For Outlook Items and Outlook Item Attachments dragged into a container
                                        string oId = GoogleSearchLibraries.GoogleSearchResult.GetId(gItem.ResultUrl, (GoogleSearchLibraries.GoogleSearchResultType)gItem.ResultType);

                                        // A null id, or below a null Outlook item, ends this route
                                        // with no writes.
                                        if (oId != null)
                                        {
                                            OutlookLibraries.OutlookItem oItem = this.oc.GetOutlookItem(oId, null);

                                            if (oItem != null)
                                            {
                                                OutlookLibraries.OutlookFolderInfo oFolderItem = oItem.GetParentFolderInfo();

                                                ArrayList oItems = new ArrayList();
                                                DataTable emailTypeTable = oItem.CreateTableFromSchema();

                                                DataRow emailTypeRow = emailTypeTable.NewRow();
                                                // As in the campaign route, DBNull in any of the six
                                                // columns read next makes a cast throw into the
                                                // outer catch.
                                                oItem.FillDataRow(emailTypeRow);

                                                DateTime receiveDate = new DateTime(4501, 1, 1);

                                                string subj = (String)emailTypeRow["Subject"];
                                                string sndName = (String)emailTypeRow["SenderName"];
                                                int length = (Int32)emailTypeRow["Size"];
                                                receiveDate = (DateTime)emailTypeRow["ReceivedTime"];
                                                string entryId = (String)emailTypeRow["EntryID"];
                                                string storeId = (String)emailTypeRow["StoreID"];
                                                string iType = "Outlook Mail";

                                                MetaDataServices.MetaDataItem mailItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                                                            subj,
                                                                                                                            sndName,
                                                                                                                            length,
                                                                                                                            receiveDate,
                                                                                                                            iType,
                                                                                                                            entryId,
                                                                                                                            storeId);
                                                oItems.Add(mailItem);

                                                // Each attachment row with a usable display name or
                                                // file name becomes an "Outlook Attachment" item
                                                // carrying the mail's application ids.
                                                DataRow[] oa = oItem.GetAttachmentRows(new OutlookSchema().AttachmentItem);

                                                if (oa != null)
                                                {
                                                    foreach (DataRow dr in oa)
                                                    {
                                                        string displayName = null;

                                                        if (!dr.IsNull("DisplayName"))
                                                        {
                                                            // Check to see if we have a display name first, otherwise default to the
                                                            // Filename property.
                                                            displayName = (string)dr["DisplayName"];
                                                        }

                                                        if (displayName == null || displayName.Trim().Length == 0)
                                                        {
                                                            if (!dr.IsNull("FileName"))
                                                            {
                                                                displayName = (string)dr["FileName"];
                                                            }
                                                        }

                                                        if (displayName != null && displayName.Trim().Length != 0)
                                                        {
                                                            string description = mailItem.ItemDescription;

                                                            if (description != null)
                                                            {
                                                                description = "Attachment: " + mailItem.ItemDescription;
                                                            }
                                                            else
                                                            {
                                                                description = "Attachment";
                                                            }

                                                            // We have an attachment embedded within, add it in now.
                                                            MetaDataServices.MetaDataItem attachmentItem = new MetaDataServices.MetaDataItem(Guid.NewGuid().ToString(),
                                                                                                                                            description,
                                                                                                                                            displayName,
                                                                                                                                            mailItem.ItemNumeric,
                                                                                                                                            mailItem.ItemDate,
                                                                                                                                            "Outlook Attachment",
                                                                                                                                            mailItem.ItemFirstApplicationId,
                                                                                                                                            mailItem.ItemSecondApplicationId);

                                                            oItems.Add(attachmentItem);
                                                        }
                                                    }
                                                }

                                                foreach (MetaDataServices.MetaDataItem indexItem in oItems)
                                                {
                                                    // Items are matched by their application ids.
                                                    // Attachments share the mail's ids, so they are
                                                    // matched by their names among the rows with them.
                                                    MetaDataServices.MetaDataItem pItem = this.db.GetObjectFromApplicationIds(indexItem.ItemFirstApplicationId,
                                                                                                                                indexItem.ItemSecondApplicationId);

                                                    // Attachments are matched again by type and name
                                                    // among the stored rows with the mail's ids. The
                                                    // last match wins, and no match leads to an insert.
                                                    if (indexItem.ItemType.Equals("Outlook Attachment"))
                                                    {
                                                        pItem = null;
                                                        foreach (MetaDataServices.MetaDataItem storedItem in this.db.GetObjectsFromApplicationIds(indexItem.ItemFirstApplicationId,
                                                                                                                                                    indexItem.ItemSecondApplicationId))
                                                        {
                                                            if (indexItem.ItemType.Equals(storedItem.ItemType) && indexItem.ItemName.Equals(storedItem.ItemName))
                                                                pItem = storedItem;
                                                        }
                                                    }

                                                    // A new row is inserted only when no stored match
                                                    // exists, and pItem then refers to the stored row.
                                                    if (pItem == null)
                                                    {
                                                        this.db.InsertObject(indexItem);
                                                        pItem = indexItem;
                                                    }

                                                    // addItem is used only for a contact's direct link
                                                    // to the combined index.
                                                    MetaDataServices.MetaDataIndexItem addItem;
                                                    MetaDataServices.MetaDataFolder addFolder = null;

                                                    string strAttr = oFolderItem.FolderName;

                                                    ArrayList attrCollection = this.db.GetAttrsByIndexId(targetNode.indexId);

                                                    // As in the campaign route, "Outlook Contacts" is
                                                    // added only for a contact whose target index has no
                                                    // attributes.
                                                    if (pItem.ItemType.Equals("Outlook Contact") && attrCollection.Count == 0)
                                                    {
                                                        // Add our outlook contacts container to identify this new index.
                                                        attrCollection.Add(this.db.GetAttrByNameOrCreate("Outlook Contacts", MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr));
                                                    }

                                                    // A missing folder-name attribute is created as an
                                                    // ExtensionAttr with a fresh Guid and stored.
                                                    MetaDataServices.MetaDataAttr tAttr = this.db.GetAttrByName(strAttr);

                                                    if (tAttr == null)
                                                    {
                                                        // Attribute not found, go ahead and insert 
                                                        tAttr = new MetaDataServices.MetaDataAttr(Guid.NewGuid().ToString(),
                                                                                                          strAttr,
                                                                                                        MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                                        this.db.DeleteObject(tAttr);
                                                        this.db.InsertObject(tAttr);
                                                    }

                                                    attrCollection.Add(tAttr);

                                                    MetaDataServices.MetaDataAttr[] attrArray = (MetaDataServices.MetaDataAttr[])attrCollection.ToArray(typeof(MetaDataServices.MetaDataAttr));
                                                    // The combined index of the target's attributes plus
                                                    // the Outlook folder name is where this item is
                                                    // filed.
                                                    MetaDataServices.MetaDataAttrIndex attrIndex = this.db.GetIndexFromAttrs(attrArray, true);

                                                    // Non-contact items are attached and get the
                                                    // Calendar folder. Here, though, a new folder is
                                                    // neither shown in the list view nor followed by a
                                                    // node state reset.
                                                    if (!pItem.ItemType.Equals("Outlook Contact"))
                                                    {
                                                        AttachItemToIndexAndCalendar(this.db, this.ruleServer, attrIndex.AttrIndexId,
                                                                                            pItem.ItemId);

                                                        tStr = "Calendar";
                                                        tType = MetaDataFolderType.AlwaysDescendingFolder;

                                                        addFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                                        if (addFolder == null)
                                                        {
                                                            addFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                                tStr,                                                                
                                                                                                                tType,
                                                                                                                targetNode.indexId);
                                                            this.db.DeleteObject(addFolder);
                                                            this.db.InsertObject(addFolder);

                                                            folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                targetNode.uniqueId,
                                                                addFolder.FolderId);

                                                            // Attach the new folder to the target node.
                                                            this.db.DeleteObject(folderHierarchyItem);
                                                            this.db.InsertObject(folderHierarchyItem);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Contact items are only attached to the index.
                                                        addItem = new MetaDataServices.MetaDataIndexItem(attrIndex.AttrIndexId,
                                                                                                         pItem.ItemId);

                                                        this.db.DeleteObject(addItem);
                                                        this.db.InsertObject(addItem);
                                                    }

                                                    // The extension folder is ensured once per item and
                                                    // is created at most once per node. Nothing is added
                                                    // to the list view for it.
                                                    tStr = MetaDataAttr.GetAttrTypeDisplayName(MetaDataServices.MetaDataAttr.AttrTypes.ExtensionAttr);
                                                    tType = MetaDataFolderType.FileExtensionFolder;

                                                    addFolder = this.db.GetSubFolderByName(targetNode.uniqueId, tStr);

                                                    if (addFolder == null)
                                                    {
                                                        addFolder = new MetaDataServices.MetaDataFolder(Guid.NewGuid().ToString(),
                                                            tStr,
                                                                                                        tType,
                                                                                                        targetNode.indexId);
                                                        this.db.DeleteObject(addFolder);
                                                        this.db.InsertObject(addFolder);

                                                        folderHierarchyItem = new MetaDataServices.MetaDataFolderHierarchy(Guid.NewGuid().ToString(),
                                                                                                                            targetNode.uniqueId,
                                                                                                                            addFolder.FolderId);

                                                        // Attach the new folder to the target node.
                                                        this.db.DeleteObject(folderHierarchyItem);
                                                        this.db.InsertObject(folderHierarchyItem);
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    break;
                                }
                        }

                        break;
                }
            }
            catch (Exception e)
            {
                // The error is passed to ExceptionHandler with a fixed message and then rethrown,
                // so callers see the exception instead of a return value. Writes made before the
                // failure are not undone here.
                ExceptionHandler.HandleMethodException("Error processing drag drop list view item",
                    e);
                throw (e);
            }

            // Reached only when no exception escaped. The value reflects whichever branch ran, and
            // stays false when none set it.
            return retVal;
        }
        #endregion
    }
}
