/*
 * Handles a drop of an external object onto an ExplorerNode by switching first on the node's
 * nodeType and then on the dragObjectType string ("URL", "OutlookMessages" or "FileObject"). Each
 * branch turns the dropped data into MetaDataItem records and links them to an index id through
 * MetaDataIndexItem rows, AttachItemToIndexAndCalendar or MetaDataFolderHierarchy rows. Some
 * branches also create helper subfolders under the node. URL drops read a name from the
 * "FileGroupDescriptor" stream and the location from the text format, then probe the location as a
 * feed. Any exception is reported through ExceptionHandler and rethrown.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Text;
using System.Collections;

using MetaDataServices;
using Win32Library;
using OutlookLibraries;
using GoogleSearchLibraries;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	public partial class DragDropManager
	{
		/// <summary>
		/// this takes an object dropped on a folder node and updates its doc assignments.
		/// </summary>
		public void DragDropOutsideObject(ExplorerNode targetNode, string dragObjectType, IDataObject dataObject)
		{
			// Every branch below runs inside this try. A failure from a lookup, a cast of the drop
			// data or a dialog goes to ExceptionHandler and is then rethrown to the caller. Writes
			// made before the failure are not undone in this method.
			try
			{
                //get the attribute of the node that was dragged onto
                string attrId = null;
                // folderName and folderType are scratch values shared by the subfolder steps. Each
                // step assigns both just before it looks up or creates a child folder of the
                // target node: first the "Calendar" folder, then a category folder.
                string folderName = null;
                MetaDataFolderType folderType;
                // Set to true only in the attributes group, and only for the three Attributes*
                // folder types. Paths that see it true set the node's currentState to NONE when
                // their work is done; every other group leaves it false.
                bool resetNodeState = false;

                // The outer switch picks behaviour by the target node's type, and a type that no
                // case lists leaves the drop without effect. Each inner switch then tests
                // dragObjectType, and an unknown drag type string also does nothing.
                switch(targetNode.nodeType)
				{
					// the folders the user makes: companies, contacts, groupings, projects
					case MetaDataFolderType.MDAttr_Company_Directory:
					case MetaDataFolderType.MDAttr_Person_Directory:
					case MetaDataFolderType.MDAttr_Grouping_Directory:
					case MetaDataFolderType.MDAttr_Project_Directory:
                        // In this group every dropped object is linked straight to the target
                        // node's own indexId. No extra attributes are added and no helper
                        // subfolders are created.
                        switch (dragObjectType)
						{
							// A URL drop carries two parts. A stream under the
							// "FileGroupDescriptor" format holds the shortcut's file name, and the
							// text format holds the link location.
							case "URL":
                                //get drop name data
                                System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");
                                
                                // One Read of up to 512 bytes is taken and the stream is closed at
                                // once, so bytes past 512 are never looked at. The array is
                                // freshly allocated, so any slot the Read does not fill stays zero
                                // and ends the name scan below.
                                byte[] dataKey = new byte[512];
                                oStreamKey.Read(dataKey, 0, 512);
                                oStreamKey.Close();

                                StringBuilder name = new StringBuilder();
                                // The name is read from byte 76 onward until the first zero byte,
                                // and each byte becomes one char. For example, bytes N, e, w, s,
                                // ., u, r, l, 0 starting at that offset give "News.url".
                                int nameConstant = 76;
                                for (; dataKey[nameConstant] != 0; ++nameConstant)
                                    name.Append((char)dataKey[nameConstant]);

                                // Only names ending in ".url" in any letter case go on. "News.URL"
                                // is lowered to ".url" and passes, while "notes.txt" returns from
                                // the method with nothing written.
                                if (!name.ToString(name.Length - 4, 4).ToLower().Equals(".url"))
                                {
                                    return;
                                }

                                // The last four chars are cut off to form the display name.
                                // "News.url" becomes "News", which later names a new URL item.
                                string urlName = name.ToString(0, name.Length - 4);
                                
                                // The location comes from the same data object under the text
                                // format. It serves both as the feed address to probe and as the
                                // stored item's path.
                                string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                // GetFeed is tried first with one argument. It is called again
                                // with true only when its ErrorMessage is exactly "Unable to find
                                // root <rss> node", and urlHttpOnly records that second mode so
                                // the subscription keeps it.
                                bool urlHttpOnly = false;
                                RssScannerLibraries.RssFeed tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation);

                                if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Equals("Unable to find root <rss> node"))
                                {
                                    tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation, true);
                                    urlHttpOnly = true;
                                }

                                // A null or whitespace-only ErrorMessage counts as a readable feed
                                // and leads to the subscribe prompt. Any other message sends the
                                // drop to the else branch, which stores the link as a plain URL
                                // item without asking.
                                if (tempFeed.ErrorMessage == null || tempFeed.ErrorMessage.Trim().Length == 0)
                                {
                                    // The owning form is brought to the front through
                                    // SetForegroundWindow before the message box opens, so the
                                    // prompt is not hidden behind the drag source. FindForm can
                                    // return null when the tree view sits on no form, and then
                                    // this step is skipped.
                                    Form parentForm = targetNode.TreeView.FindForm();

                                    if (parentForm != null)
                                    {
                                        User32Library.SetForegroundWindow(parentForm.Handle);
                                    }

                                    // Three answers are handled. Yes subscribes and may add a news
                                    // folder, No stores the link as an item in this folder, and
                                    // Cancel falls through with nothing written.
                                    DialogResult decidedOption = MessageBox.Show("Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to " + tempFeed.Title + "?", "News Feed Detected", MessageBoxButtons.YesNoCancel);

                                    if (decidedOption == DialogResult.Yes)
                                    {
                                        MetaDataPref tempPref = MetaDataPref.GetMetaDataPref();

                                        // The feed info is built before CheckData rewrites the
                                        // title, so it keeps the title as read from the feed. It
                                        // also carries urlHttpOnly, so the same read mode is kept
                                        // for this subscription.
                                        RssScannerLibraries.RssFeedInfo info = new RssScannerLibraries.RssFeedInfo(tempFeed.Title, urlLocation, tempFeed.Link, tempFeed.LastBuildDate, urlHttpOnly);
                                        // The name lookups that follow use the title returned by
                                        // CheckData. The attribute and folder must therefore match
                                        // that form of the title, not the raw one.
                                        tempFeed.Title = db.CheckData(tempFeed.Title);

                                        // CheckNewsSite runs with the feed info before the
                                        // attribute lookup below. That lookup searches for an
                                        // attribute named after the checked title; when none is
                                        // found, no folder is made and the drop ends here.
                                        RssScannerLibraries.RssWatcher watcher = new RssScannerLibraries.RssWatcher(db);
                                        watcher.CheckNewsSite(info, true);

                                        MetaDataAttr potentialAttr = db.GetAttrByName(tempFeed.Title);
                                        if (potentialAttr != null)
                                        {
                                            // If a subfolder with the feed title already exists
                                            // under the target node, nothing more is created.
                                            // Dropping the same feed twice on one folder therefore
                                            // yields a single news folder.
                                            MetaDataFolder potentialFolder = db.GetSubFolderByName(targetNode.uniqueId, tempFeed.Title);
                                            if (potentialFolder == null)
                                            {
                                                // GetIndexFromAttrs is asked for the index of the
                                                // one-element attribute set, with false as its flag.
                                                // A null result means no folder is created.
                                                MetaDataAttrIndex tempAttrIndex = db.GetIndexFromAttrs(new MetaDataAttr[] { potentialAttr }, false);

                                                if (tempAttrIndex != null)
                                                {
                                                    // The new folder gets a fresh Guid, the checked
                                                    // title, the UserDefinedFavoriteNewsFolder type and
                                                    // the found index id, which ties it to that single
                                                    // feed attribute.
                                                    potentialFolder = new MetaDataFolder(Guid.NewGuid().ToString(), tempFeed.Title, MetaDataFolderType.UserDefinedFavoriteNewsFolder, tempAttrIndex.AttrIndexId);

                                                    // In this method, DeleteObject on the same object
                                                    // comes right before each InsertObject. Keep the
                                                    // pair together when changing any of these writes.
                                                    db.DeleteObject(potentialFolder);
                                                    db.InsertObject(potentialFolder);

                                                    // The hierarchy row makes the new folder a child of
                                                    // the target node: it pairs targetNode.uniqueId as
                                                    // parent with the folder's FolderId. Without this
                                                    // row the folder has no parent link to the node.
                                                    MetaDataFolderHierarchy tempMetaDataFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, potentialFolder.FolderId);
                                                    db.DeleteObject(tempMetaDataFolderHierarchy);
                                                    db.InsertObject(tempMetaDataFolderHierarchy);
                                                }
                                            }
                                        }
                                    }
                                    else if (decidedOption == DialogResult.No)
                                    {
                                        //make the url into an item
                                        MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                        // The path lookup comes first, so a link already stored at
                                        // this location is reused. Only when it returns null is a
                                        // new item made from urlLocation and urlName, with size 0,
                                        // the current time and the type "URL".
                                        if (newURLItem == null)
                                        {
                                            newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                            db.InsertObject(newURLItem);
                                        }

                                        //insert it into the current folder
                                        attrId = targetNode.indexId;
                                        // The index item is just the pair of attrId and item id,
                                        // with no generated key. Dropping the same link twice on
                                        // one folder builds the same pair both times, and
                                        // DeleteObject runs on that pair before it is inserted.
                                        MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, newURLItem.ItemId);
                                        db.DeleteObject(newIndexItem);
                                        db.InsertObject(newIndexItem);

                                        // AttachItemToIndexAndCalendar receives the same attrId
                                        // and item id as the index item just written.
                                        AttachItemToIndexAndCalendar(db,ruleServer,attrId, newURLItem.ItemId);
                                    }
                                }
                                else
                                {
                                    //make the url into an item
                                    MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                    // Reached when the feed probe reports an error. The link is
                                    // stored as a plain URL item and linked to this folder with
                                    // the same steps as a No answer, but without any prompt.
                                    if (newURLItem == null)
                                    {
                                        newURLItem = new MetaDataItem(Guid.NewGuid().ToString(),urlLocation,urlName,0,DateTime.Now,"URL",null);
                                        db.InsertObject(newURLItem);
                                    }

                                    //insert it into the current folder
                                    attrId = targetNode.indexId;
                                    MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId,newURLItem.ItemId);
                                    db.DeleteObject(newIndexItem);
                                    db.InsertObject(newIndexItem);

                                    AttachItemToIndexAndCalendar(db, ruleServer, attrId, newURLItem.ItemId);
                                }

                                break;

                            case "OutlookMessages":

                                // The dragged messages are not read from dataObject. They come
                                // from the static OutlookListViewDataHandler.GetDragDropItems,
                                // already as MetaDataItem objects.
                                MetaDataItem[] draggedOutlookItems = OutlookListViewDataHandler.GetDragDropItems();

                                // GetLength(0) of this one-dimensional array is its length, so
                                // each dragged item is handled once, in array order.
                                for (int i = 0; i < draggedOutlookItems.GetLength(0); ++i)
                                {
                                    MetaDataItem outlookItemFromObject = draggedOutlookItems[i];
                                    MetaDataItem outlookItem = outlookItemFromObject;
                                    // Stored items are matched on the pair of application ids. A
                                    // null result means no item with that pair exists, and the
                                    // dragged object itself is inserted.
                                    MetaDataItem[] existingItems = db.GetObjectsFromApplicationIds(outlookItemFromObject.ItemFirstApplicationId, outlookItemFromObject.ItemSecondApplicationId);

                                    if (existingItems == null)
                                    {
                                        db.InsertObject(outlookItemFromObject);
                                    }
                                    else
                                    {
                                        // When items with the same application ids exist, one
                                        // counts as the same only if its ItemDescription equals
                                        // the dragged one's, and the first such match replaces
                                        // outlookItem so its stored ItemId is linked. If two
                                        // stored items share the ids but both differ in
                                        // description, the dragged object is inserted as a new
                                        // item and its own ItemId is linked.
                                        bool itemAlreadyInserted = false;

                                        foreach (MetaDataItem item in existingItems)
                                        {
                                            if (item.ItemDescription.Equals(outlookItemFromObject.ItemDescription))
                                            {
                                                itemAlreadyInserted = true;

                                                outlookItem = item;
                                                break;
                                            }
                                        }

                                        if (!itemAlreadyInserted)
                                            db.InsertObject(outlookItemFromObject);
                                    }

                                    // The chosen item, stored or newly inserted, is linked to the
                                    // target node's index and then passed to
                                    // AttachItemToIndexAndCalendar.
                                    attrId = targetNode.indexId;
                                    MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, outlookItem.ItemId);
                                    db.DeleteObject(newIndexItem);
                                    db.InsertObject(newIndexItem);

                                    AttachItemToIndexAndCalendar(db, ruleServer, attrId, outlookItem.ItemId);
                                }
                                
                                break;
                                
                            case "FileObject":

                                // FileDrop gives the full paths of all dragged files and folders
                                // as a string array.
                                string[] draggedFiles = (string[])dataObject.GetData(DataFormats.FileDrop);

                                foreach (string droppedFile in draggedFiles)
                                {
                                    // Only paths with no item yet are handled. A path that
                                    // GetObjectFromPath already knows is left as it is and gets no
                                    // new link to this folder.
                                    MetaDataItem droppedItem = db.GetObjectFromPath(droppedFile);

                                    if (droppedItem == null)
                                    {
                                        FileInfo theInfo = new FileInfo(droppedFile);
                                        // For an existing file, the new item takes its full path,
                                        // file name, length in bytes and last write time, with the
                                        // type "FILE". It is then linked to the target index.
                                        if (theInfo.Exists)
                                        {
                                            droppedItem = new MetaDataItem(Guid.NewGuid().ToString(), theInfo.FullName, theInfo.Name, theInfo.Length, theInfo.LastWriteTime, "FILE", null);
                                            db.InsertObject(droppedItem);

                                            attrId = targetNode.indexId;
                                            MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, droppedItem.ItemId);
                                            db.DeleteObject(newIndexItem);
                                            db.InsertObject(newIndexItem);

                                            AttachItemToIndexAndCalendar(db, ruleServer, attrId, droppedItem.ItemId);
                                        }
                                        else
                                        {
                                            // see if the file is actually a directory
                                            System.IO.DirectoryInfo dirInfo = new System.IO.DirectoryInfo(droppedFile);

                                            // A dropped directory is not scanned here. It can only
                                            // be linked when a folder exists under "ROOT" at the
                                            // fixed scanned-content prefix followed by the dropped
                                            // path. A path that is neither a file nor a directory
                                            // is skipped silently.
                                            if (dirInfo.Exists)
                                            {
                                                // directory was scanned in, link to the original
                                                MetaDataFolder existingDir = db.GetFolderByPath("ROOT", @"Jalrolio\Scanned Content\" + droppedFile);

                                                if (existingDir != null)
                                                {
                                                    // The hierarchy row adds the existing scanned folder
                                                    // as a child of the target node, so the folder is
                                                    // linked in place rather than copied.
                                                    MetaDataFolderHierarchy newFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, existingDir.FolderId);
                                                    db.DeleteObject(newFolderHierarchy);
                                                    db.InsertObject(newFolderHierarchy);
                                                }
                                                else
                                                {
                                                    // Without a matching scanned folder, the user is
                                                    // told how to add the directory, and the loop goes
                                                    // on with the next dropped path.
                                                    MessageBox.Show("Jalrolio has not scanned the content in folder " + droppedFile + " so this folder cannot be dragged into another item in Jalrolio.  If you would like to add this folder to Jalrolio, please go to Tools -> Add Content and select " + droppedFile + " from the list of directories to scan.", "Unable to Add Directory", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                                }
                                            }
                                        }
                                    }
                                }

                                break;
						}
						break;

					// These three all-items views follow the same steps as the user folders above,
					// with two differences. The ".url" suffix test is case-sensitive, and a
					// dragged message is matched by its application ids alone.
					case MetaDataFolderType.AllItemsFolder:
					case MetaDataFolderType.AllItemsOfAttrsFolder:
					case MetaDataFolderType.AllItemsOfLinksFolder:
							
						switch(dragObjectType)
						{
							case "URL":
                                //get drop name data
                                System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");
                                
                                byte[] dataKey = new byte[512];
                                oStreamKey.Read(dataKey, 0, 512);
                                oStreamKey.Close();

                                StringBuilder name = new StringBuilder();
                                int nameConstant = 76;
                                for (; dataKey[nameConstant] != 0; ++nameConstant)
                                    name.Append((char)dataKey[nameConstant]);

                                // This suffix test does not lower the name, so a shortcut whose
                                // name ends in ".URL" returns here with nothing written.
                                if (!name.ToString(name.Length - 4, 4).Equals(".url"))
                                {
                                    return;
                                }

                                string urlName = name.ToString(0, name.Length - 4);
                                
                                string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                bool urlHttpOnly = false;
                                // Same two-step feed probe as in the user folder group. GetFeed is
                                // retried with true only after the exact missing root <rss> node
                                // message, and urlHttpOnly is set to match.
                                RssScannerLibraries.RssFeed tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation);

                                if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Equals("Unable to find root <rss> node"))
                                {
                                    tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation, true);
                                    urlHttpOnly = true;
                                }

                                // A readable feed leads to the three-way prompt; an error leads to
                                // the plain link path further down.
                                if (tempFeed.ErrorMessage == null || tempFeed.ErrorMessage.Trim().Length == 0)
                                {
                                    Form parentForm = targetNode.TreeView.FindForm();

                                    if (parentForm != null)
                                    {
                                        User32Library.SetForegroundWindow(parentForm.Handle);
                                    }

                                    // Yes subscribes, No stores the link as an item in this view,
                                    // and Cancel writes nothing.
                                    DialogResult decidedOption = MessageBox.Show("Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to " + tempFeed.Title + "?", "News Feed Detected", MessageBoxButtons.YesNoCancel);

                                    if (decidedOption == DialogResult.Yes)
                                    {
                                        MetaDataPref tempPref = MetaDataPref.GetMetaDataPref();

                                        // Built from the unchecked title, the link, LastBuildDate
                                        // and urlHttpOnly, before the title goes through
                                        // CheckData.
                                        RssScannerLibraries.RssFeedInfo info = new RssScannerLibraries.RssFeedInfo(tempFeed.Title, urlLocation, tempFeed.Link, tempFeed.LastBuildDate, urlHttpOnly);
                                        tempFeed.Title = db.CheckData(tempFeed.Title);

                                        RssScannerLibraries.RssWatcher watcher = new RssScannerLibraries.RssWatcher(db);
                                        // The news folder step after this call depends on finding
                                        // an attribute named after the checked title.
                                        watcher.CheckNewsSite(info, true);

                                        MetaDataAttr potentialAttr = db.GetAttrByName(tempFeed.Title);
                                        if (potentialAttr != null)
                                        {
                                            // An existing subfolder with that title under the node
                                            // blocks a second copy.
                                            MetaDataFolder potentialFolder = db.GetSubFolderByName(targetNode.uniqueId, tempFeed.Title);
                                            if (potentialFolder == null)
                                            {
                                                MetaDataAttrIndex tempAttrIndex = db.GetIndexFromAttrs(new MetaDataAttr[] { potentialAttr }, false);

                                                if (tempAttrIndex != null)
                                                {
                                                    // The folder points at the index of the single feed
                                                    // attribute. The hierarchy row that follows places
                                                    // it under the node.
                                                    potentialFolder = new MetaDataFolder(Guid.NewGuid().ToString(), tempFeed.Title, MetaDataFolderType.UserDefinedFavoriteNewsFolder, tempAttrIndex.AttrIndexId);

                                                    db.DeleteObject(potentialFolder);
                                                    db.InsertObject(potentialFolder);

                                                    MetaDataFolderHierarchy tempMetaDataFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, potentialFolder.FolderId);
                                                    db.DeleteObject(tempMetaDataFolderHierarchy);
                                                    db.InsertObject(tempMetaDataFolderHierarchy);
                                                }
                                            }
                                        }
                                    }
                                    else if (decidedOption == DialogResult.No)
                                    {
                                        //make the url into an item
                                        MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                        // An item already stored at this location is reused;
                                        // otherwise a new one is created, named from the shortcut,
                                        // with size 0 and the current time.
                                        if (newURLItem == null)
                                        {
                                            newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                            db.InsertObject(newURLItem);
                                        }

                                        //insert it into the current folder
                                        attrId = targetNode.indexId;
                                        // Links the item to this view's indexId. The delete before
                                        // the insert runs on the same attrId and item id pair.
                                        MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, newURLItem.ItemId);
                                        db.DeleteObject(newIndexItem);
                                        db.InsertObject(newIndexItem);

                                        AttachItemToIndexAndCalendar(db, ruleServer, attrId, newURLItem.ItemId);
                                    }
                                }
                                else
                                {
                                    //make the url into an item
                                    MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                    // The feed probe failed, so the location is stored as a URL
                                    // item and linked to this view's index without asking.
                                    if (newURLItem == null)
                                    {
                                        newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                        db.InsertObject(newURLItem);
                                    }

                                    //insert it into the current folder
                                    attrId = targetNode.indexId;
                                    MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, newURLItem.ItemId);
                                    db.DeleteObject(newIndexItem);
                                    db.InsertObject(newIndexItem);

                                    AttachItemToIndexAndCalendar(db, ruleServer, attrId, newURLItem.ItemId);
                                }

                                break;
								
							case "OutlookMessages":

								// As in the group above, the messages come from the static drag
								// list, not from dataObject.
								MetaDataItem[] draggedOutlookItems = OutlookListViewDataHandler.GetDragDropItems();

								for(int i = 0; i < draggedOutlookItems.GetLength(0); ++i)
								{
									MetaDataItem outlookItem = draggedOutlookItems[i];
									// Here GetObjectFromApplicationIds returns one item, and no
									// description comparison is made. Any stored item with the
									// same application ids is reused; only when the lookup returns
									// null is the dragged object inserted and used.
									MetaDataItem storedItem = db.GetObjectFromApplicationIds(outlookItem.ItemFirstApplicationId, outlookItem.ItemSecondApplicationId);

									if(storedItem == null)
									{
										db.InsertObject(outlookItem);
					
										storedItem = outlookItem;
									}

									attrId = targetNode.indexId;
									// The index item and the attach call both use storedItem, so
									// after the null branch they refer to the dragged object's own
									// ItemId.
									MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId,storedItem.ItemId);
									db.DeleteObject(newIndexItem);
									db.InsertObject(newIndexItem);
								
									AttachItemToIndexAndCalendar(db,ruleServer,attrId,storedItem.ItemId);
								}

								break;

							case "FileObject":

								// Each path in the FileDrop list is handled on its own, by the
								// same rules as in the user folder group.
								string[] draggedFiles = (string[])dataObject.GetData(DataFormats.FileDrop);

								foreach (string droppedFile in draggedFiles)
								{
									// Known paths are skipped. New paths that are existing files
									// become "FILE" items linked to the node's index.
									MetaDataItem droppedItem = db.GetObjectFromPath(droppedFile);

									if (droppedItem == null)
									{
										FileInfo theInfo = new FileInfo(droppedFile);
										if (theInfo.Exists)
										{
											droppedItem = new MetaDataItem(Guid.NewGuid().ToString(), theInfo.FullName, theInfo.Name, theInfo.Length, theInfo.LastWriteTime, "FILE", null);
											db.InsertObject(droppedItem);

											attrId = targetNode.indexId;
											MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, droppedItem.ItemId);
											db.DeleteObject(newIndexItem);
											db.InsertObject(newIndexItem);

											AttachItemToIndexAndCalendar(db, ruleServer, attrId, droppedItem.ItemId);
										}
										else
										{
											// see if the file is actually a directory
											System.IO.DirectoryInfo dirInfo = new System.IO.DirectoryInfo(droppedFile);

											// A dropped directory links the matching scanned
											// folder under the node when one exists at the fixed
											// prefix plus the path. Otherwise an information box
											// explains how to add it.
											if (dirInfo.Exists)
											{
												// directory was scanned in, link to the original
												MetaDataFolder existingDir = db.GetFolderByPath("ROOT", @"Jalrolio\Scanned Content\" + droppedFile);

												if (existingDir != null)
												{
													MetaDataFolderHierarchy newFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, existingDir.FolderId);
													db.DeleteObject(newFolderHierarchy);
													db.InsertObject(newFolderHierarchy);
												}
												else
												{
													MessageBox.Show("Jalrolio has not scanned the content in folder " + droppedFile + " so this folder cannot be dragged into another item in Jalrolio.  If you would like to add this folder to Jalrolio, please go to Tools -> Add Content and select " + droppedFile + " from the list of directories to scan.", "Unable to Add Directory", MessageBoxButtons.OK, MessageBoxIcon.Information);
												}
											}
										}
									}
								}


								break;

						}
						break;
					// The three all-files views use the same steps as the all-items group just
					// above. That includes the case-sensitive ".url" test and the single-item
					// application id lookup.
					case MetaDataFolderType.AllFilesFolder:
					case MetaDataFolderType.AllFilesOfTypesFolder:
					case MetaDataFolderType.AllFilesOfExtensionsFolder:

						switch(dragObjectType)
						{
								
							case "URL":
                                //get drop name data
                                System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");
                                
                                byte[] dataKey = new byte[512];
                                oStreamKey.Read(dataKey, 0, 512);
                                oStreamKey.Close();

                                StringBuilder name = new StringBuilder();
                                int nameConstant = 76;
                                for (; dataKey[nameConstant] != 0; ++nameConstant)
                                    name.Append((char)dataKey[nameConstant]);

                                // Case-sensitive suffix test: only a name ending exactly in
                                // lowercase ".url" goes on.
                                if (!name.ToString(name.Length - 4, 4).Equals(".url"))
                                {
                                    return;
                                }

                                string urlName = name.ToString(0, name.Length - 4);
                                
                                string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                bool urlHttpOnly = false;
                                // Feed probe with the same single retry on the missing root <rss>
                                // node message.
                                RssScannerLibraries.RssFeed tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation);

                                if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Equals("Unable to find root <rss> node"))
                                {
                                    tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation, true);
                                    urlHttpOnly = true;
                                }

                                if (tempFeed.ErrorMessage == null || tempFeed.ErrorMessage.Trim().Length == 0)
                                {
                                    Form parentForm = targetNode.TreeView.FindForm();

                                    if (parentForm != null)
                                    {
                                        User32Library.SetForegroundWindow(parentForm.Handle);
                                    }

                                    // As in the groups above, Yes subscribes, No stores the link,
                                    // and Cancel does nothing.
                                    DialogResult decidedOption = MessageBox.Show("Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to " + tempFeed.Title + "?", "News Feed Detected", MessageBoxButtons.YesNoCancel);

                                    if (decidedOption == DialogResult.Yes)
                                    {
                                        MetaDataPref tempPref = MetaDataPref.GetMetaDataPref();

                                        RssScannerLibraries.RssFeedInfo info = new RssScannerLibraries.RssFeedInfo(tempFeed.Title, urlLocation, tempFeed.Link, tempFeed.LastBuildDate, urlHttpOnly);
                                        // The lookups below use the checked title, while the feed
                                        // info above kept the title as read.
                                        tempFeed.Title = db.CheckData(tempFeed.Title);

                                        RssScannerLibraries.RssWatcher watcher = new RssScannerLibraries.RssWatcher(db);
                                        watcher.CheckNewsSite(info, true);

                                        MetaDataAttr potentialAttr = db.GetAttrByName(tempFeed.Title);
                                        if (potentialAttr != null)
                                        {
                                            MetaDataFolder potentialFolder = db.GetSubFolderByName(targetNode.uniqueId, tempFeed.Title);
                                            if (potentialFolder == null)
                                            {
                                                // This one-attribute index decides whether the news
                                                // folder can be made; a null result leaves the node
                                                // unchanged.
                                                MetaDataAttrIndex tempAttrIndex = db.GetIndexFromAttrs(new MetaDataAttr[] { potentialAttr }, false);

                                                if (tempAttrIndex != null)
                                                {
                                                    potentialFolder = new MetaDataFolder(Guid.NewGuid().ToString(), tempFeed.Title, MetaDataFolderType.UserDefinedFavoriteNewsFolder, tempAttrIndex.AttrIndexId);

                                                    db.DeleteObject(potentialFolder);
                                                    db.InsertObject(potentialFolder);

                                                    MetaDataFolderHierarchy tempMetaDataFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, potentialFolder.FolderId);
                                                    db.DeleteObject(tempMetaDataFolderHierarchy);
                                                    db.InsertObject(tempMetaDataFolderHierarchy);
                                                }
                                            }
                                        }
                                    }
                                    else if (decidedOption == DialogResult.No)
                                    {
                                        //make the url into an item
                                        MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                        if (newURLItem == null)
                                        {
                                            // The item is created only when the location has no
                                            // stored item yet.
                                            newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                            db.InsertObject(newURLItem);
                                        }

                                        //insert it into the current folder
                                        attrId = targetNode.indexId;
                                        MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, newURLItem.ItemId);
                                        db.DeleteObject(newIndexItem);
                                        db.InsertObject(newIndexItem);

                                        AttachItemToIndexAndCalendar(db, ruleServer, attrId, newURLItem.ItemId);
                                    }
                                }
                                else
                                {
                                    //make the url into an item
                                    MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                    // Error path: the location is stored as a plain URL item
                                    // without a prompt.
                                    if (newURLItem == null)
                                    {
                                        newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                        db.InsertObject(newURLItem);
                                    }

                                    //insert it into the current folder
                                    attrId = targetNode.indexId;
                                    MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, newURLItem.ItemId);
                                    db.DeleteObject(newIndexItem);
                                    db.InsertObject(newIndexItem);

                                    AttachItemToIndexAndCalendar(db, ruleServer, attrId, newURLItem.ItemId);
                                }

                                break;
								
							case "OutlookMessages":

								MetaDataItem[] draggedOutlookItems = OutlookListViewDataHandler.GetDragDropItems();

								for(int i = 0; i < draggedOutlookItems.GetLength(0); ++i)
								{
									MetaDataItem outlookItem = draggedOutlookItems[i];
									// One stored item per application id pair is looked up; null
									// means the dragged object is inserted and used.
									MetaDataItem storedItem = db.GetObjectFromApplicationIds(outlookItem.ItemFirstApplicationId, outlookItem.ItemSecondApplicationId);

									if(storedItem == null)
									{
										db.InsertObject(outlookItem);
					
                                        storedItem = outlookItem;
                                    }

                                    attrId = targetNode.indexId;
									MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId,storedItem.ItemId);
									db.DeleteObject(newIndexItem);
									db.InsertObject(newIndexItem);
								
									AttachItemToIndexAndCalendar(db,ruleServer,attrId,storedItem.ItemId);
								}

								break;
								
							case "FileObject":

								string[] draggedFiles = (string[])dataObject.GetData(DataFormats.FileDrop);

								// Each dropped path is handled in turn.
								foreach (string droppedFile in draggedFiles)
								{
									MetaDataItem droppedItem = db.GetObjectFromPath(droppedFile);

									// A path with no item yet becomes a "FILE" item when it is an
									// existing file, or a folder link when it is a scanned
									// directory.
									if (droppedItem == null)
									{
										FileInfo theInfo = new FileInfo(droppedFile);
										if (theInfo.Exists)
										{
											droppedItem = new MetaDataItem(Guid.NewGuid().ToString(), theInfo.FullName, theInfo.Name, theInfo.Length, theInfo.LastWriteTime, "FILE", null);
											db.InsertObject(droppedItem);

                                            attrId = targetNode.indexId;
                                            MetaDataIndexItem newIndexItem = new MetaDataIndexItem(attrId, droppedItem.ItemId);
                                            db.DeleteObject(newIndexItem);
                                            db.InsertObject(newIndexItem);

                                            AttachItemToIndexAndCalendar(db, ruleServer, attrId, droppedItem.ItemId);
										}
										else
										{
											// see if the file is actually a directory
											System.IO.DirectoryInfo dirInfo = new System.IO.DirectoryInfo(droppedFile);

											if (dirInfo.Exists)
											{
												// directory was scanned in, link to the original
												MetaDataFolder existingDir = db.GetFolderByPath("ROOT", @"Jalrolio\Scanned Content\" + droppedFile);

												if (existingDir != null)
												{
													MetaDataFolderHierarchy newFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, existingDir.FolderId);
													db.DeleteObject(newFolderHierarchy);
													db.InsertObject(newFolderHierarchy);
												}
												else
												{
													MessageBox.Show("Jalrolio has not scanned the content in folder " + droppedFile + " so this folder cannot be dragged into another item in Jalrolio.  If you would like to add this folder to Jalrolio, please go to Tools -> Add Content and select " + droppedFile + " from the list of directories to scan.", "Unable to Add Directory", MessageBoxButtons.OK, MessageBoxIcon.Information);
												}
											}
										}
									}
                                }


								break;

						}
						break;
						
					// This group adds attributes as well as links. Besides linking to the node's
					// own index, a drop builds a second index from the node's attributes plus one
					// new attribute. It also makes sure "Calendar" and a category folder exist
					// under the node.
					case MetaDataFolderType.AttributesFolder:
					case MetaDataFolderType.AttributesWithItemsFolder:
					case MetaDataFolderType.AttributesWithoutItemsFolder:

					case MetaDataFolderType.AllItemsOfAttrFolder:
					case MetaDataFolderType.AllItemsOfPriorityFolder:
					case MetaDataFolderType.AllItemsOfStatusFolder:
                            // Only the three Attributes* types set resetNodeState. So only drops
                            // on them reach the resets to NONE guarded by this flag in the cases
                            // below.
                            resetNodeState = targetNode.nodeType == MetaDataFolderType.AttributesFolder
                                || targetNode.nodeType == MetaDataFolderType.AttributesWithItemsFolder
                                || targetNode.nodeType == MetaDataFolderType.AttributesWithoutItemsFolder;

                            switch (dragObjectType)
							{
                                case "FileObject":

                                    string[] draggedFiles = (string[])dataObject.GetData(DataFormats.FileDrop);

                                    foreach (string droppedFile in draggedFiles)
                                    {
                                        // attrId is set on every pass, but it is always the same
                                        // target indexId.
                                        attrId = targetNode.indexId;
                                        // Unlike the other groups, a path that already has an item
                                        // is reused here and still linked. A path that is not an
                                        // existing file ends the whole method, so a dropped
                                        // directory or a missing file stops every file after it
                                        // from being handled.
                                        MetaDataItem droppedItem = db.GetObjectFromPath(droppedFile);

                                        if (droppedItem == null)
                                        {
                                            FileInfo theInfo = new FileInfo(droppedFile);
                                            if (theInfo.Exists)
                                            {
                                                droppedItem = new MetaDataItem(Guid.NewGuid().ToString(), theInfo.FullName, theInfo.Name, theInfo.Length, theInfo.LastWriteTime, "FILE", null);
                                                db.InsertObject(droppedItem);
                                            }
                                            else
                                            {
                                                return;
                                            }
                                        }

                                        // The item is attached to the target node's own index
                                        // first, before the extra folder attribute is added below.
                                        AttachItemToIndexAndCalendar(db, ruleServer, attrId, droppedItem.ItemId);

                                        // The "Calendar" subfolder is looked up by name under the
                                        // node. It is created with the node's indexId only when
                                        // missing, together with the hierarchy row that places it
                                        // under the node.
                                        folderName = "Calendar";
                                        folderType = MetaDataFolderType.CalendarFolder;
                                        //check the folder's existence
                                        MetaDataFolder newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                        //if the folder doesn't exist for this account create it
                                        if (newFolder == null)
                                        {
                                            newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                            db.DeleteObject(newFolder);
                                            db.InsertObject(newFolder);
                                            
                                            MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                            db.DeleteObject(newHierarchy);
                                            db.InsertObject(newHierarchy);
                                        }

                                        // When a list view handler is set, a row for the folder is
                                        // added to the current list view unless ItemExists reports
                                        // an equal row. Enum.GetName turns the FolderType value
                                        // into its member name for the row, and iconImageHandler
                                        // picks the icon.
                                        if (lViewHandler != null)
                                        {
                                            string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                            MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                            tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                            if (!ItemExists(tempitem))
                                            {
                                                lViewHandler.CurrentListView.Items.Add(tempitem);
                                            }
                                        }

                                        // The category folder is named with the display name of
                                        // the Folder attribute type and has the FilesFolder type.
                                        // Like the calendar folder, it uses the node's indexId and
                                        // is created once per node.
                                        folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.Folder);
                                        folderType = MetaDataFolderType.FilesFolder;
                                        //check the folder's existence
                                        newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                        //if the folder doesn't exist for this account create it
                                        if (newFolder == null)
                                        {
                                            newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                            db.DeleteObject(newFolder);
                                            db.InsertObject(newFolder);

                                            MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                            db.DeleteObject(newHierarchy);
                                            db.InsertObject(newHierarchy);
                                        }

                                        if (droppedFile != null)
                                        {
                                            //get the attribute names
                                            string directoryName = Path.GetDirectoryName(droppedFile);
                                            // The attribute name is the last segment of the file's
                                            // directory. For C:\Docs\Reports\q1.xls,
                                            // GetDirectoryName gives C:\Docs\Reports, and the text
                                            // after the last backslash is Reports.
                                            directoryName = directoryName.Substring(directoryName.LastIndexOf(@"\") + 1);

                                            // The node's attributes plus a Folder attribute for
                                            // that directory name form a new set, and
                                            // GetIndexFromAttrs is called for it with true. For a
                                            // node indexed by attributes A and B and a file in
                                            // Reports, the set is A, B, Reports.
                                            ArrayList tempAttrs = db.GetAttrsByIndexId(targetNode.indexId);
                                            MetaDataAttr tempattrfromtype = db.GetAttrByNameOrCreate(directoryName, MetaDataAttr.AttrTypes.Folder);
                                            tempAttrs.Add(tempattrfromtype);

                                            //get the index item with the appended attribute list
                                            MetaDataAttr[] tempmetaattr = (MetaDataAttr[])tempAttrs.ToArray(typeof(MetaDataAttr));
                                            MetaDataAttrIndex theIndex = db.GetIndexFromAttrs(tempmetaattr, true);

                                            // The file is also linked to the combined index. It
                                            // therefore ends up under both the node's own index
                                            // and the index that adds the directory attribute.
                                            MetaDataIndexItem newIndexItem = new MetaDataIndexItem(theIndex.AttrIndexId, droppedItem.ItemId);
                                            db.DeleteObject(newIndexItem);
                                            db.InsertObject(newIndexItem);

                                            // The category folder row is added to the list view
                                            // when a handler is set and no equal row exists.
                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                        }
                                    }

                                    // Once all files are handled, the node state is cleared, but
                                    // only for the Attributes* node types.
                                    if (resetNodeState)
                                    {
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;
                                    }

                                    break;

                                case "OutlookMessages":

                                    // The dragged messages again come from the static drag list.
                                    MetaDataItem[] draggedOutlookItems = OutlookListViewDataHandler.GetDragDropItems();

                                    for (int i = 0; i < draggedOutlookItems.GetLength(0); ++i)
                                    {
                                        MetaDataItem outlookItemFromObject = draggedOutlookItems[i];
                                        // One stored item per application id pair is looked up.
                                        // When none exists, the dragged object is inserted and
                                        // used from then on.
                                        MetaDataItem outlookItem = db.GetObjectFromApplicationIds(outlookItemFromObject.ItemFirstApplicationId, outlookItemFromObject.ItemSecondApplicationId);

                                        if (outlookItem == null)
                                        {
                                            db.InsertObject(outlookItemFromObject);

                                            outlookItem = outlookItemFromObject;
                                        }

                                        attrId = targetNode.indexId;
                                        MetaDataFolder fileFolder = null;
                                        //get the attribute names
                                        string selectedFolder = OutlookListViewDataHandler.GetCurrentFolderName();
                                        ArrayList attributeNames = db.GetAttrsByIndexId(targetNode.indexId);

                                        if (outlookItem.ItemType.Equals("Outlook Contact"))
                                        {
                                            // A contact item dropped on a node whose index has no
                                            // attributes first gets a contacts Folder attribute.
                                            // The built set then holds that attribute plus the
                                            // current folder's one, not the folder attribute
                                            // alone.
                                            if (attributeNames.Count == 0)
                                                attributeNames.Add(db.GetAttrByNameOrCreate("Outlook Contacts", MetaDataAttr.AttrTypes.Folder));
                                        }

                                        // The folder attribute is found by name, or, when missing,
                                        // made with a fresh Guid and the Folder type and written
                                        // with the delete-then-insert pair.
                                        MetaDataAttr attrOfOutlookFolder = db.GetAttrByName(selectedFolder);

                                        if (attrOfOutlookFolder == null)
                                        {
                                            attrOfOutlookFolder = new MetaDataAttr(Guid.NewGuid().ToString(), selectedFolder, MetaDataAttr.AttrTypes.Folder);

                                            db.DeleteObject(attrOfOutlookFolder);
                                            db.InsertObject(attrOfOutlookFolder);
                                        }

                                        // With node attributes A and B and a current folder named
                                        // Inbox, the list becomes A, B, Inbox, and
                                        // GetIndexFromAttrs with true returns the index for that
                                        // set.
                                        attributeNames.Add(attrOfOutlookFolder);

                                        //get the index item with the appended attribute list
                                        MetaDataAttr[] attrArrayNames = (MetaDataAttr[])attributeNames.ToArray(typeof(MetaDataAttr));
                                        MetaDataAttrIndex tempIndex = db.GetIndexFromAttrs(attrArrayNames, true);

                                        // Items other than contacts go through
                                        // AttachItemToIndexAndCalendar on the combined index and
                                        // get the "Calendar" subfolder. Contacts get a plain index
                                        // item on the combined index and no calendar folder.
                                        if (!outlookItem.ItemType.Equals("Outlook Contact"))
                                        {
                                            AttachItemToIndexAndCalendar(db, ruleServer, tempIndex.AttrIndexId, outlookItem.ItemId);

                                            folderName = "Calendar";
                                            folderType = MetaDataFolderType.CalendarFolder;
                                            //check the folder's existence
                                            fileFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                            //if the folder doesn't exist for this account create it
                                            if (fileFolder == null)
                                            {
                                                fileFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                                db.DeleteObject(fileFolder);
                                                db.InsertObject(fileFolder);
                                                
                                                MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, fileFolder.FolderId);
                                                db.DeleteObject(newHierarchy);
                                                db.InsertObject(newHierarchy);
                                            }

                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), fileFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(fileFolder.FolderName, fileFolder.FolderId, fileFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(fileFolder.FolderType, fileFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Contacts are linked only by this index item, which
                                            // uses the combined index rather than the node's own.
                                            MetaDataIndexItem newIndexItem = new MetaDataIndexItem(tempIndex.AttrIndexId, outlookItem.ItemId);
                                            db.DeleteObject(newIndexItem);
                                            db.InsertObject(newIndexItem);
                                        }

                                        // Every message, contact or not, makes sure the
                                        // FilesFolder category folder exists under the node.
                                        folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.Folder);
                                        folderType = MetaDataFolderType.FilesFolder;
                                        //check the folder's existence
                                        fileFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                        //if the folder doesn't exist for this account create it
                                        if (fileFolder == null)
                                        {
                                            fileFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                            db.DeleteObject(fileFolder);
                                            db.InsertObject(fileFolder);
                                            
                                            MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, fileFolder.FolderId);
                                            db.DeleteObject(newHierarchy);
                                            db.InsertObject(newHierarchy);
                                        }

                                        // With a list view handler set, the folder row is added
                                        // here. With none, the node state is cleared for each
                                        // message, whatever the node type.
                                        if (lViewHandler != null)
                                        {
                                            string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), fileFolder.FolderType);
                                            MetaDataListViewItem tempitem = new MetaDataListViewItem(fileFolder.FolderName, fileFolder.FolderId, fileFolder.IndexId, myEnumName);
                                            tempitem.ImageIndex = iconImageHandler.GetImageIndex(fileFolder.FolderType, fileFolder.FolderName);

                                            if (!ItemExists(tempitem))
                                            {
                                                lViewHandler.CurrentListView.Items.Add(tempitem);
                                            }
                                        }
                                        else
                                        {
                                            targetNode.currentState = ExplorerNode.NodeState.NONE;
                                        }
                                    }

                                    // After the loop, the Attributes* node types get their state
                                    // cleared once more.
                                    if (resetNodeState)
                                    {
                                        targetNode.currentState = ExplorerNode.NodeState.NONE;
                                    }

                                    break;

                                // A URL dropped on an attribute view is probed as a feed. The
                                // answer decides whether a CHANNEL or a WEBSITE attribute is added
                                // to the node's attributes.
                                case "URL":
                                    //get drop name data
                                    System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");

                                    byte[] dataKey = new byte[512];
                                    oStreamKey.Read(dataKey, 0, 512);
                                    oStreamKey.Close();

                                    StringBuilder name = new StringBuilder();
                                    int nameConstant = 76;
                                    for (; dataKey[nameConstant] != 0; ++nameConstant)
                                        name.Append((char)dataKey[nameConstant]);

                                    // The suffix test runs only when the name is longer than four
                                    // chars, and it ignores case. A name of four chars or fewer is
                                    // not tested here.
                                    if (name.ToString().Length > 4 && !name.ToString(name.Length - 4, 4).ToLower().Equals(".url"))
                                    {
                                        return;
                                    }

                                    // Removes the last four chars, so "News.url" becomes "News".
                                    string urlName = name.ToString(0, name.Length - 4);

                                    string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                    bool urlHttpOnly = false;
                                    // Same single retry of GetFeed with true after the missing
                                    // root <rss> node message, recorded in urlHttpOnly.
                                    RssScannerLibraries.RssFeed tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation);

                                    if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Equals("Unable to find root <rss> node"))
                                    {
                                        tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation, true);
                                        urlHttpOnly = true;
                                    }

                                    // A readable feed leads to the prompt. A failed probe goes to
                                    // the else branch below, which treats the location as a
                                    // website without asking.
                                    if (tempFeed.ErrorMessage == null || tempFeed.ErrorMessage.Trim().Length == 0)
                                    {
                                        Form parentForm = targetNode.TreeView.FindForm();

                                        if (parentForm != null)
                                        {
                                            User32Library.SetForegroundWindow(parentForm.Handle);
                                        }

                                        DialogResult decidedOption = MessageBox.Show("Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to " + tempFeed.Title + "?", "News Feed Detected", MessageBoxButtons.YesNoCancel);

                                        if (decidedOption == DialogResult.Yes)
                                        {
                                            MetaDataPref tempPref = MetaDataPref.GetMetaDataPref();

                                            // The feed info keeps the raw title and urlHttpOnly
                                            // and is passed to CheckNewsSite. The checked title
                                            // then names the CHANNEL attribute.
                                            RssScannerLibraries.RssFeedInfo info = new RssScannerLibraries.RssFeedInfo(tempFeed.Title, urlLocation, tempFeed.Link, tempFeed.LastBuildDate, urlHttpOnly);
                                            tempFeed.Title = db.CheckData(tempFeed.Title);

                                            RssScannerLibraries.RssWatcher watcher = new RssScannerLibraries.RssWatcher(db);
                                            watcher.CheckNewsSite(info, true);

                                            // The feed title becomes a CHANNEL attribute, found or
                                            // created by name, and is added to the node's
                                            // attributes. GetIndexFromAttrs with true is then
                                            // asked for the combined set.
                                            MetaDataAttr newFolderAttr = db.GetAttrByNameOrCreate(tempFeed.Title, MetaDataAttr.AttrTypes.CHANNEL);
                                            ArrayList oldAttrList = db.GetAttrsByIndexId(targetNode.indexId);
                                            oldAttrList.Add(newFolderAttr);
                                            MetaDataAttr[] newAttrList = (MetaDataAttr[])oldAttrList.ToArray(typeof(MetaDataAttr));
                                            MetaDataAttrIndex newAttrIndex = db.GetIndexFromAttrs(newAttrList, true);

                                            // The calendar folder is ensured under the node as in
                                            // the file case. When no list view handler is set, the
                                            // node state is cleared instead of adding a row.
                                            folderName = "Calendar";
                                            folderType = MetaDataFolderType.CalendarFolder;
                                            //check the folder's existence
                                            MetaDataFolder newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                            //if the folder doesn't exist for this account create it
                                            if (newFolder == null)
                                            {
                                                newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                                db.DeleteObject(newFolder);
                                                db.InsertObject(newFolder);

                                                MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                                db.DeleteObject(newHierarchy);
                                                db.InsertObject(newHierarchy);
                                            }

                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                            else
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }

                                            // The category folder here is the NewsChannelsFolder,
                                            // named with the display name of the CHANNEL type.
                                            folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.CHANNEL);
                                            folderType = MetaDataFolderType.NewsChannelsFolder;
                                            //check the folder's existence
                                            newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                            //if the folder doesn't exist for this account create it
                                            if (newFolder == null)
                                            {
                                                newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                                db.DeleteObject(newFolder);
                                                db.InsertObject(newFolder);

                                                MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                                db.DeleteObject(newHierarchy);
                                                db.InsertObject(newHierarchy);
                                            }

                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                            else
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }

                                            // The CHANNEL attribute's id and the node's uniqueId
                                            // are passed to CopyAttrToIndexes; the null test
                                            // guards that call.
                                            if (newFolderAttr != null)
                                            {
                                                db.CopyAttrToIndexes(newFolderAttr.AttrId, targetNode.uniqueId);
                                            }

                                            // Attributes* nodes have their state cleared after a
                                            // Yes answer.
                                            if (resetNodeState)
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }
                                        }
                                        else if (decidedOption == DialogResult.No)
                                        {
                                            //make the url into an item
                                            string newAttributeName = urlLocation;
                                            if (newAttributeName.StartsWith("http://") || newAttributeName.StartsWith("https://"))
                                            {
                                                newAttributeName = newAttributeName.Substring(newAttributeName.IndexOf("://") + 3);
                                            }

                                            int indexFirstForwardSlash = newAttributeName.IndexOf("/");
                                            if (indexFirstForwardSlash >= 0)
                                            {
                                                newAttributeName = newAttributeName.Substring(0, indexFirstForwardSlash);
                                            }

                                            int indexFirstDot = newAttributeName.IndexOf(".");
                                            // The first dot and what precedes it are removed only
                                            // when something follows the dot. A host with no dot,
                                            // such as localhost, is kept whole, and a host ending
                                            // in its only dot stays as it is.
                                            if (indexFirstDot >= 0 && indexFirstDot + 1 < newAttributeName.Length)
                                            {
                                                newAttributeName = newAttributeName.Substring(indexFirstDot + 1);
                                            }

                                            // A name longer than one char gets an upper-case first
                                            // letter and a lower-case rest; a one-char name is
                                            // just upper-cased.
                                            if (newAttributeName.Length > 1)
                                            {
                                                newAttributeName = newAttributeName.Substring(0, 1).ToUpper() + newAttributeName.Substring(1).ToLower();
                                            }
                                            else
                                            {
                                                newAttributeName = newAttributeName.ToUpper();
                                            }

                                            // The site name becomes a WEBSITE attribute, found or
                                            // created by name, and is added to the node's
                                            // attributes to form the combined index.
                                            MetaDataAttr newWebSiteAttr = db.GetAttrByNameOrCreate(newAttributeName, MetaDataAttr.AttrTypes.WEBSITE);
                                            ArrayList oldAttrList = db.GetAttrsByIndexId(targetNode.indexId);
                                            oldAttrList.Add(newWebSiteAttr);
                                            MetaDataAttr[] newAttrList = (MetaDataAttr[])oldAttrList.ToArray(typeof(MetaDataAttr));
                                            MetaDataAttrIndex newAttrIndex = db.GetIndexFromAttrs(newAttrList, true);

                                            // The URL item is reused by location or newly made. It
                                            // is attached to the combined index rather than the
                                            // node's own one.
                                            MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                            if (newURLItem == null)
                                            {
                                                newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                                db.InsertObject(newURLItem);
                                            }

                                            AttachItemToIndexAndCalendar(db, ruleServer, newAttrIndex.AttrIndexId, newURLItem.ItemId);

                                            // The calendar folder and then the Websites category
                                            // folder are ensured. Each gets a list view row when a
                                            // handler is set and a node state reset when none is.
                                            folderName = "Calendar";
                                            folderType = MetaDataFolderType.CalendarFolder;
                                            //check the folder's existence
                                            MetaDataFolder newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                            //if the folder doesn't exist for this account create it
                                            if (newFolder == null)
                                            {
                                                newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                                db.DeleteObject(newFolder);
                                                db.InsertObject(newFolder);

                                                MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                                db.DeleteObject(newHierarchy);
                                                db.InsertObject(newHierarchy);
                                            }

                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                            else
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }

                                            // The category folder is the WebsitesFolder, named
                                            // with the display name of the WEBSITE type.
                                            folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.WEBSITE);
                                            folderType = MetaDataFolderType.WebsitesFolder;
                                            //check the folder's existence
                                            newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                            //if the folder doesn't exist for this account create it
                                            if (newFolder == null)
                                            {
                                                newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                                db.DeleteObject(newFolder);
                                                db.InsertObject(newFolder);

                                                MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                                db.DeleteObject(newHierarchy);
                                                db.InsertObject(newHierarchy);
                                            }

                                            if (lViewHandler != null)
                                            {
                                                string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                                MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                                tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                                if (!ItemExists(tempitem))
                                                {
                                                    lViewHandler.CurrentListView.Items.Add(tempitem);
                                                }
                                            }
                                            else
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }

                                            // Attributes* nodes are reset at the end of the No
                                            // path too. A Cancel answer writes nothing and leaves
                                            // the state as it is.
                                            if (resetNodeState)
                                            {
                                                targetNode.currentState = ExplorerNode.NodeState.NONE;
                                            }
                                        }

                                    }
                                    else
                                    {
                                        // A location that could not be read as a feed gets the
                                        // same website handling as a No answer, without a prompt.
                                        string newAttributeName = urlLocation;
                                        if (newAttributeName.StartsWith("http://") || newAttributeName.StartsWith("https://"))
                                        {
                                            newAttributeName = newAttributeName.Substring(newAttributeName.IndexOf("://") + 3);
                                        }

                                        int indexFirstForwardSlash = newAttributeName.IndexOf("/");
                                        if (indexFirstForwardSlash >= 0)
                                        {
                                            newAttributeName = newAttributeName.Substring(0, indexFirstForwardSlash);
                                        }

                                        int indexFirstDot = newAttributeName.IndexOf(".");
                                        if (indexFirstDot >= 0 && indexFirstDot + 1 < newAttributeName.Length)
                                        {
                                            newAttributeName = newAttributeName.Substring(indexFirstDot + 1);
                                        }

                                        if (newAttributeName.Length > 1)
                                        {
                                            newAttributeName = newAttributeName.Substring(0, 1).ToUpper() + newAttributeName.Substring(1).ToLower();
                                        }
                                        else
                                        {
                                            newAttributeName = newAttributeName.ToUpper();
                                        }

                                        // Same WEBSITE attribute step: the derived site name is
                                        // found or created and appended to the node's attributes.
                                        MetaDataAttr newFolderAttr = db.GetAttrByNameOrCreate(newAttributeName, MetaDataAttr.AttrTypes.WEBSITE);
                                        ArrayList oldAttrList = db.GetAttrsByIndexId(targetNode.indexId);
                                        oldAttrList.Add(newFolderAttr);
                                        MetaDataAttr[] newAttrList = (MetaDataAttr[])oldAttrList.ToArray(typeof(MetaDataAttr));
                                        MetaDataAttrIndex newAttrIndex = db.GetIndexFromAttrs(newAttrList, true);

                                        // The item is reused by location, or created with the
                                        // shortcut name, size 0 and the current time.
                                        MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                        if (newURLItem == null)
                                        {
                                            newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                            db.InsertObject(newURLItem);
                                        }

                                        // The link goes to the combined index that includes the
                                        // site attribute.
                                        AttachItemToIndexAndCalendar(db, ruleServer, newAttrIndex.AttrIndexId, newURLItem.ItemId);

                                        // The calendar folder is ensured under the node, with a
                                        // list view row or a state reset.
                                        folderName = "Calendar";
                                        folderType = MetaDataFolderType.CalendarFolder;
                                        //check the folder's existence
                                        MetaDataFolder newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                        //if the folder doesn't exist for this account create it
                                        if (newFolder == null)
                                        {
                                            newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                            db.DeleteObject(newFolder);
                                            db.InsertObject(newFolder);

                                            MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                            db.DeleteObject(newHierarchy);
                                            db.InsertObject(newHierarchy);
                                        }

                                        if (lViewHandler != null)
                                        {
                                            string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                            MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                            tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                            if (!ItemExists(tempitem))
                                            {
                                                lViewHandler.CurrentListView.Items.Add(tempitem);
                                            }
                                        }
                                        else
                                        {
                                            targetNode.currentState = ExplorerNode.NodeState.NONE;
                                        }

                                        // The Websites category folder is ensured in the same way.
                                        folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.WEBSITE);
                                        folderType = MetaDataFolderType.WebsitesFolder;
                                        //check the folder's existence
                                        newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                        //if the folder doesn't exist for this account create it
                                        if (newFolder == null)
                                        {
                                            newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                            db.DeleteObject(newFolder);
                                            db.InsertObject(newFolder);

                                            MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                            db.DeleteObject(newHierarchy);
                                            db.InsertObject(newHierarchy);
                                        }

                                        if (lViewHandler != null)
                                        {
                                            string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                            MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                            tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                            if (!ItemExists(tempitem))
                                            {
                                                lViewHandler.CurrentListView.Items.Add(tempitem);
                                            }
                                        }
                                        else
                                        {
                                            targetNode.currentState = ExplorerNode.NodeState.NONE;
                                        }

                                        // Attributes* nodes are reset once this path is done.
                                        if (resetNodeState)
                                        {
                                            targetNode.currentState = ExplorerNode.NodeState.NONE;
                                        }
                                    }

                                    break;
							}
						break;

					// Drops on the websites view skip the feed probe. A link always becomes a
					// WEBSITE attribute added to the node's attributes, and the suffix test is
					// case-sensitive.
					case MetaDataFolderType.WebsitesFolder:

						switch(dragObjectType)
						{
								
							case "URL":
                                //get drop name data
                                System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");
                                
                                byte[] dataKey = new byte[512];
                                oStreamKey.Read(dataKey, 0, 512);
                                oStreamKey.Close();

                                StringBuilder name = new StringBuilder();
                                int nameConstant = 76;
                                for (; dataKey[nameConstant] != 0; ++nameConstant)
                                    name.Append((char)dataKey[nameConstant]);

                                // No lowering here, so only a name ending exactly in ".url" goes
                                // on.
                                if (!name.ToString(name.Length - 4, 4).Equals(".url"))
                                {
                                    return;
                                }

                                string urlName = name.ToString(0, name.Length - 4);
                                
                                string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                //make the url into an item
                                string newAttributeName = urlLocation;
                                // The site name is derived with the same steps as in the attribute
                                // views: drop the scheme, cut at the first slash, drop up to the
                                // first dot, then fix the case.
                                if (newAttributeName.StartsWith("http://") || newAttributeName.StartsWith("https://"))
                                {
                                    newAttributeName = newAttributeName.Substring(newAttributeName.IndexOf("://") + 3);
                                }

                                int indexFirstForwardSlash = newAttributeName.IndexOf("/");
                                if (indexFirstForwardSlash >= 0)
                                {
                                    newAttributeName = newAttributeName.Substring(0, indexFirstForwardSlash);
                                }

                                int indexFirstDot = newAttributeName.IndexOf(".");
                                if (indexFirstDot >= 0 && indexFirstDot + 1 < newAttributeName.Length)
                                {
                                    newAttributeName = newAttributeName.Substring(indexFirstDot + 1);
                                }

                                if (newAttributeName.Length > 1)
                                {
                                    newAttributeName = newAttributeName.Substring(0, 1).ToUpper() + newAttributeName.Substring(1).ToLower();
                                }
                                else
                                {
                                    newAttributeName = newAttributeName.ToUpper();
                                }

                                // The derived name is found or created as a WEBSITE attribute.
                                MetaDataAttr newWebSiteAttr = db.GetAttrByNameOrCreate(newAttributeName, MetaDataAttr.AttrTypes.WEBSITE);

                                //insert that item into the index
                                ArrayList tempAttributes = db.GetAttrsByIndexId(targetNode.indexId);

                                // The node's attributes plus the site attribute give the index the
                                // URL item is attached to.
                                tempAttributes.Add(newWebSiteAttr);
                                MetaDataAttr[] tempmetaattr = (MetaDataAttr[])tempAttributes.ToArray(typeof(MetaDataAttr));
                                MetaDataAttrIndex theIndex = db.GetIndexFromAttrs(tempmetaattr, true);

                                MetaDataItem newURLItem = db.GetObjectFromPath(urlLocation);
                                if (newURLItem == null)
                                {
                                    newURLItem = new MetaDataItem(Guid.NewGuid().ToString(), urlLocation, urlName, 0, DateTime.Now, "URL", null);
                                    db.InsertObject(newURLItem);
                                }

                                // The item is attached to the combined index, not the node's own.
                                AttachItemToIndexAndCalendar(db, ruleServer, theIndex.AttrIndexId, newURLItem.ItemId);

                                // The calendar folder is ensured under the node; when no list view
                                // handler is set, the node state is cleared.
                                folderName = "Calendar";
                                folderType = MetaDataFolderType.CalendarFolder;
                                //check the folder's existence
                                MetaDataFolder newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                //if the folder doesn't exist for this account create it
                                if (newFolder == null)
                                {
                                    newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                    db.DeleteObject(newFolder);
                                    db.InsertObject(newFolder);

                                    MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                    db.DeleteObject(newHierarchy);
                                    db.InsertObject(newHierarchy);
                                }

                                if (lViewHandler != null)
                                {
                                    string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                    MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                    tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                    if (!ItemExists(tempitem))
                                    {
                                        lViewHandler.CurrentListView.Items.Add(tempitem);
                                    }
                                }
                                else
                                {
                                    targetNode.currentState = ExplorerNode.NodeState.NONE;
                                }

                                // The Websites category folder is ensured under the node in the
                                // same way.
                                folderName = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.WEBSITE);
                                folderType = MetaDataFolderType.WebsitesFolder;
                                //check the folder's existence
                                newFolder = db.GetSubFolderByName(targetNode.uniqueId, folderName);

                                //if the folder doesn't exist for this account create it
                                if (newFolder == null)
                                {
                                    newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folderName, folderType, targetNode.indexId);
                                    db.DeleteObject(newFolder);
                                    db.InsertObject(newFolder);

                                    MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
                                    db.DeleteObject(newHierarchy);
                                    db.InsertObject(newHierarchy);
                                }

                                if (lViewHandler != null)
                                {
                                    string myEnumName = System.Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), newFolder.FolderType);
                                    MetaDataListViewItem tempitem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId, newFolder.IndexId, myEnumName);
                                    tempitem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

                                    if (!ItemExists(tempitem))
                                    {
                                        lViewHandler.CurrentListView.Items.Add(tempitem);
                                    }
                                }
                                else
                                {
                                    targetNode.currentState = ExplorerNode.NodeState.NONE;
                                }

                                if (resetNodeState)
                                {
                                    targetNode.currentState = ExplorerNode.NodeState.NONE;
                                }

								break;
								
							// Dropped files on the websites view are accepted, but nothing is done
							// with them.
							case "FileObject":

								break;
								
						}
						break;
						
						
					// Drops on this folder type are accepted and ignored.
					case MetaDataFolderType.OutlookFoldersFolder:
						
						break;

                    // Drops on the news views can only subscribe. OPML files are imported and feed
                    // links subscribed, and nothing here creates items or index links.
                    case MetaDataFolderType.NewsChannelsFolder:
                    case MetaDataFolderType.MDFolder_News_Attributes:

                        switch (dragObjectType)
                        {
                            case "FileObject":

                                string[] draggedFiles = (string[])dataObject.GetData(DataFormats.FileDrop);

                                foreach (string droppedFile in draggedFiles)
                                {
                                    FileInfo droppedInfo = new FileInfo(droppedFile);

                                    // Only files whose extension is ".opml" in any case are
                                    // imported; other paths are ignored. Each one gets its own
                                    // StatusForm, shown modelessly before ImportOPMLFile is called
                                    // on it with the path and db.
                                    if (droppedInfo.Extension.ToLower().Equals(".opml"))
                                    {
                                        StatusForm opmlStatusForm = new StatusForm();
                                        opmlStatusForm.Show();

                                        opmlStatusForm.ImportOPMLFile(droppedFile, db);
                                    }
                                }
                                break;

                            case "URL":
                                //get drop name data
                                System.IO.Stream oStreamKey = (System.IO.Stream)dataObject.GetData("FileGroupDescriptor");

                                byte[] dataKey = new byte[512];
                                oStreamKey.Read(dataKey, 0, 512);
                                oStreamKey.Close();

                                StringBuilder name = new StringBuilder();
                                int nameConstant = 76;
                                for (; dataKey[nameConstant] != 0; ++nameConstant)
                                    name.Append((char)dataKey[nameConstant]);

                                // Case-insensitive suffix test, as in the user folder group.
                                if (!name.ToString(name.Length - 4, 4).ToLower().Equals(".url"))
                                {
                                    return;
                                }

                                string urlName = name.ToString(0, name.Length - 4);

                                string urlLocation = (string)dataObject.GetData(DataFormats.Text);

                                bool urlHttpOnly = false;
                                RssScannerLibraries.RssFeed tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation);

                                if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Equals("Unable to find root <rss> node"))
                                {
                                    tempFeed = RssScannerLibraries.RssReader.GetFeed(urlLocation, true);
                                    urlHttpOnly = true;
                                }

                                // Here any non-empty error ends the drop. A link that is not a
                                // readable feed is therefore not stored at all, unlike in the
                                // other views.
                                if (tempFeed.ErrorMessage != null && tempFeed.ErrorMessage.Trim().Length != 0)
                                {
                                    return;
                                }

                                Form parentForm = targetNode.TreeView.FindForm();

                                if (parentForm != null)
                                {
                                    User32Library.SetForegroundWindow(parentForm.Handle);
                                }

                                DialogResult decidedOption = MessageBox.Show("Jalrolio has determined that the link you are dragging is a News Feed.  Would you like to subscribe to " + tempFeed.Title + "?", "News Feed Detected", MessageBoxButtons.YesNoCancel);

                                // No and Cancel both end the drop with nothing written.
                                if (decidedOption != DialogResult.Yes)
                                {
                                    return;
                                }

                                MetaDataPref tempPref = MetaDataPref.GetMetaDataPref();

                                // The last-build value passed on is the current time minus thirty
                                // days as text, not the feed's LastBuildDate. A drop made on a
                                // given day stores the date thirty days earlier, in DateTime's
                                // default text form for the current culture.
                                RssScannerLibraries.RssFeedInfo info = new RssScannerLibraries.RssFeedInfo(tempFeed.Title, urlLocation, tempFeed.Link, DateTime.Now.AddDays(-30).ToString(), urlHttpOnly);
                                tempFeed.Title = db.CheckData(tempFeed.Title);

                                RssScannerLibraries.RssWatcher watcher = new RssScannerLibraries.RssWatcher(db);
                                // After CheckNewsSite, no folder or index link is created in this
                                // view.
                                watcher.CheckNewsSite(info, true);

                                break;

                        }
                        break;
						
					// Drops on the parent folder return at once.
					case MetaDataFolderType.MetaDataParentFolder:
						return;

				}

            }
            catch (Exception e)
            {
				// The failure is reported with a fixed message through ExceptionHandler and then
				// thrown again, so the caller still sees it.
				ExceptionHandler.HandleMethodException("Error dragging outside object into Jalrolio",e);
				
				throw e;
			}
		}
	}
}
