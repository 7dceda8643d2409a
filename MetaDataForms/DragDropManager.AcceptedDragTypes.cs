/*
 * Decides which kinds of dragged object a list view item or explorer tree node will accept, and
 * carries out two drop-side effects. The first effect links an item to an attribute index widened
 * with year, month and day attributes taken from its date. The second copies missing sub folders
 * under a target node. Both GetAcceptedDragTypes overloads turn a type, an item string or a node's
 * folder type, into a combination of ObjectDragTypes flags, where None means nothing is accepted.
 * The list-view overload reads lViewHandler.CurrentNode when judging sub-directory items, and
 * AddDraggedSubFolders uses the db, lViewHandler and iconImageHandler members. Every method logs
 * failures raised inside its try block through ExceptionHandler and then rethrows them.
 */
using System;
using System.Collections;

using MetaDataServices;
using MetaDataControls;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	public partial class DragDropManager
	{

		/// <summary>
		/// Links an item to the index made from the target index's attributes plus calendar
		/// attributes for the item's date. Attributes are gathered in a Hashtable keyed by
		/// upper-cased name, so names that differ only by case count once and the first one seen is
		/// kept. Year, month and day attributes that don't exist yet are created in the database
		/// before the index is resolved.
		/// </summary>
		public void AttachItemToIndexAndCalendar(MetaDatabase db, MetaDataRuleServer ruleServer, string targetIndexId, string itemId)
		{

		    try
		    {
				
				Hashtable targetAttrList = new Hashtable();
				
				ArrayList attrList = db.GetAttrsByIndexId(targetIndexId);
				
				MetaDataItem mdItem = db.GetObjectFromId(itemId);
				
				foreach (MetaDataAttr mdAttr in attrList)
				{
					
					if (!targetAttrList.Contains(mdAttr.AttrName.ToUpper()))
					{
						
						targetAttrList.Add(mdAttr.AttrName.ToUpper(), mdAttr);
					
					}

				}

				DateTime itemDate = mdItem.ItemDate;
			
				// The "yyyy" format gives the four-digit year, which becomes the year attribute's
				// name.
				string itemYear = itemDate.ToString("yyyy");

				// When the year formats as "4501" the method returns before any attribute is
				// created or any link is written.
				if(itemYear.Equals("4501"))
					return;
				
				// The lookup is by name alone, so an existing attribute with this text is reused
				// whatever its type.
				MetaDataAttr yearAttr = db.GetAttrByName(itemYear);
				
				if(yearAttr == null)
				{
					
					// A new attribute gets a fresh GUID string as its id and is stored at once, so
					// later calls find it by name instead of creating another.
					yearAttr = new MetaDataAttr(System.Guid.NewGuid().ToString(), itemYear, MetaDataAttr.AttrTypes.Year);

					db.InsertObject(yearAttr);
				
				}
				
				// The attribute is added only if no attribute with the same upper-cased name
				// already came from the target index.
				if (!targetAttrList.Contains(yearAttr.AttrName.ToUpper()))
				{
					
					targetAttrList.Add(yearAttr.AttrName.ToUpper(), yearAttr);

				}

				// The "MMMM" format gives the full month name in the current culture, so the
				// attribute name depends on the culture the process runs under.
				string itemMonth = itemDate.ToString("MMMM");
				
				MetaDataAttr monthAttr = db.GetAttrByName(itemMonth);
				
				if(monthAttr == null)
				{
					
					monthAttr = new MetaDataAttr(System.Guid.NewGuid().ToString(), itemMonth, MetaDataAttr.AttrTypes.Month);

					db.InsertObject(monthAttr);
				
				}
				
				if (!targetAttrList.Contains(monthAttr.AttrName.ToUpper()))
				{
					
					targetAttrList.Add(monthAttr.AttrName.ToUpper(), monthAttr);

				}

				// The "dd" format pads to two digits, so the seventh day is named "07", never "7",
				// and shares that name across all months.
				string itemDay = itemDate.ToString("dd");
				
				MetaDataAttr dayAttr = db.GetAttrByName(itemDay);
				
				if(dayAttr == null)
				{
					
					dayAttr = new MetaDataAttr(System.Guid.NewGuid().ToString(), itemDay, MetaDataAttr.AttrTypes.Day);

					db.InsertObject(dayAttr);
				
				}
				
				if (!targetAttrList.Contains(dayAttr.AttrName.ToUpper()))
				{
					
					targetAttrList.Add(dayAttr.AttrName.ToUpper(), dayAttr);

				}

				// Values are copied into the array in the Hashtable's own enumeration order, which
				// need not match the order in which they were added.
				MetaDataAttr[] updatedAttrList = new MetaDataAttr[targetAttrList.Values.Count];
				
				targetAttrList.Values.CopyTo(updatedAttrList,0);
				
				// Resolves the index for the combined attribute set. Its AttrIndexId keys the link
				// written below.
				MetaDataAttrIndex updtIndex = db.GetIndexFromAttrs(updatedAttrList, true);
					
				MetaDataIndexItem indexItem = new MetaDataIndexItem(updtIndex.AttrIndexId, mdItem.ItemId);
                // The link for this index and item id pair is deleted and then inserted, so the
                // insert is the last action on the pair even when it was already linked.
                db.DeleteObject(indexItem);
				db.InsertObject(indexItem);
			
			}
			catch (Exception ex)
			{
				
				// The failure is logged and then rethrown to the caller.
				ExceptionHandler.HandleMethodException("Error attaching item to index and calendar", ex);
				throw ex;

			}

		}
		
		
		/// <summary>
		/// Maps a list view item to the drag types it accepts, chosen by its ItemType string. Only
		/// items whose runtime type is exactly MetaDataListViewItem are inspected. A derived type,
		/// like any ItemType not listed, yields None.
		/// </summary>
		public ObjectDragTypes GetAcceptedDragTypes(ListViewDataItem lvItem)
		{

			// This check runs before the try block, so a null argument is thrown without being
			// passed to ExceptionHandler.
			if (lvItem == null)
				throw new ArgumentNullException("lvItem");

			
			try
			{ 

				ObjectDragTypes dragTypes = ObjectDragTypes.None;

				// Comparing with GetType().Equals rather than "is" excludes subclasses of
				// MetaDataListViewItem.
				if (lvItem.GetType().Equals(typeof(MetaDataListViewItem)))
				{

					MetaDataListViewItem mItem = (MetaDataListViewItem)lvItem;

					string itemType = mItem.ItemType;

					switch (itemType)
					{
						
						// Drives and directories accept both file folders and single files.
						case "OS_Directory":
						case "OS_Drive":
							dragTypes = ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject;
							break;
						
						case "ACT_Activities":
							dragTypes = ObjectDragTypes.ACTActivity;
							break;
						
						case "ACT_Company":
							dragTypes = ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote;
							break;
						
						case "ACT_Contact":
							dragTypes = ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote;
							break;
						
						// These ItemType values accept nothing, the same result the default branch
						// gives.
						case "ACT_Directory":
							dragTypes = ObjectDragTypes.None;
							break;
						
						case "ACT_Notes":
							dragTypes = ObjectDragTypes.ACTNote;
							break;
						
						case "Outlook_Today":
							dragTypes = ObjectDragTypes.None;
							break;
						
						case "Outlook_Calendar":
							dragTypes = ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask;
							break;
						
						case "Outlook_Mail_Sender":
						case "Outlook_MailItems":
							dragTypes = ObjectDragTypes.OutlookMail;
							break;
						
						// The directory attribute entries take file, folder, mail, note, activity
						// and similar types plus MetaDataDirectory. The entries below are measured
						// against this set.
						case "MDAttr_Directory":
						case "MDAttr_Directory_Directory":
						case "MDAttr_Directory_Attributes":
							dragTypes = ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject | ObjectDragTypes.MetaDataDirectory;
							break;
						
						case "MDAttr_Application":
						case "MDAttr_Application_Directory":
						case "MDAttr_Application_Attributes":
						case "MDSpecial_Keywords":
						case "MDSpecial_Start":
							dragTypes = ObjectDragTypes.None;
							break;
						
						case "MDSpecial_Calendar":
							dragTypes = ObjectDragTypes.None;
							break;
						
						// Company entries take the directory set plus MetaDataCompany,
						// MetaDataPerson, MetaDataFolder and MetaDataEmailAddress.
						case "MDAttr_Company":
						case "MDAttr_Company_Directory":
						case "MDAttr_Company_Attributes":
							dragTypes = ObjectDragTypes.MetaDataCompany | ObjectDragTypes.MetaDataPerson | ObjectDragTypes.MetaDataFolder | ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject | ObjectDragTypes.MetaDataDirectory | ObjectDragTypes.MetaDataEmailAddress;
							break;
						
						// Email-address entries take the directory set without MetaDataDirectory.
						case "MDAttr_EmailAddress":
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_EmailAddress_Attributes":
							dragTypes = ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject;
							break;
						
						// Person entries take the company set without MetaDataCompany.
						case "MDAttr_Person":
						case "MDAttr_Person_Directory":
						case "MDAttr_Person_Attributes":
							dragTypes = ObjectDragTypes.MetaDataPerson | ObjectDragTypes.MetaDataFolder | ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject | ObjectDragTypes.MetaDataDirectory | ObjectDragTypes.MetaDataEmailAddress;
							break;
						
						// Website entries take the same set as email-address entries.
						case "MDAttr_Website":
						case "MDAttr_Website_Directory":
						case "MDAttr_Website_Attributes":
							dragTypes = ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject;
							break;
						
						// This is the widest list-view set. It adds OutlookFolder, MetaDataAttr,
						// MetaDataGrouping and MetaDataProject to the company set's members but
						// leaves out MetaDataEmailAddress.
						case "MDSpecial_Workspace":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Directory":
						case "MDAttr_Grouping_Attributes":
						case "MDAttr_Project":
						case "MDAttr_Project_Directory":
						case "MDAttr_Project_Attributes":
							dragTypes = ObjectDragTypes.MetaDataCompany | ObjectDragTypes.MetaDataPerson | ObjectDragTypes.MetaDataFolder | ObjectDragTypes.ACTCompany | ObjectDragTypes.ACTPerson | ObjectDragTypes.ACTActivity | ObjectDragTypes.ACTNote | ObjectDragTypes.OutlookFolder | ObjectDragTypes.OutlookMail | ObjectDragTypes.OutlookNote | ObjectDragTypes.OutlookJournal | ObjectDragTypes.OutlookAppt | ObjectDragTypes.OutlookTask | ObjectDragTypes.FileFolder | ObjectDragTypes.FileObject | ObjectDragTypes.MetaDataAttr | ObjectDragTypes.MetaDataDirectory | ObjectDragTypes.MetaDataGrouping | ObjectDragTypes.MetaDataProject;
							break;
						
						case "MDFolder_SubDirectories":

							dragTypes = ObjectDragTypes.None;

							// A top-level sub-directory entry, whose UniqueApplicationId is
							// "ROOT", is judged by its text alone. Any text other than "Groupings"
							// or "Projects" keeps None, and the current node is not consulted.
							if(lvItem.UniqueApplicationId != null &&
								lvItem.UniqueApplicationId.Equals("ROOT") &&
								lvItem.Text != null)
							{

								if(lvItem.Text.Equals("Groupings"))
								{
									dragTypes = ObjectDragTypes.MetaDataGrouping;
								}
								else if(lvItem.Text.Equals("Projects"))
								{
									dragTypes = ObjectDragTypes.MetaDataProject;
								}

							}
							else 
							if(this.lViewHandler.CurrentNode != null)
							{

								// Otherwise the handler's current node type decides. Under person,
								// plan and project nodes, "Contacts" takes people and "Scanned
								// Content" takes directories. Under website, company and
								// email-address nodes only "Scanned Content" accepts anything.
								if(this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_Person_Folder ||
									this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_Plan_Folder ||
									this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_Project_Folder)
								{
									if(mItem.Text.Equals("Contacts"))
									{
										dragTypes = ObjectDragTypes.MetaDataPerson;
									}
									else 
									if(mItem.Text.Equals("Scanned Content"))
									{
										dragTypes = ObjectDragTypes.MetaDataDirectory;
									}
								}
								else
								if(this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_Website_Folder ||
									this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_Company_Folder ||
									this.lViewHandler.CurrentNode.nodeType == MetaDataFolderType.MetaData_EmailAddress_Folder)
								{
									if(mItem.Text.Equals("Scanned Content"))
									{
										dragTypes = ObjectDragTypes.MetaDataDirectory;
									}
								}
							}
							
							break;
						
						// Unlisted ItemType strings keep the initial None.
						default:
							break;

					}

				}

				return dragTypes;

			}
			catch (Exception ex)
			{
				
				ExceptionHandler.HandleMethodException("Errror getting accepted drag types", ex);
				throw ex;

			}
		}



		/// <summary>
		/// Maps an explorer tree node to its accepted drag types by its nodeType. Folder types that
		/// are not listed fall to the default branch and yield None, and a null node throws before
		/// the try block.
		/// </summary>
		public ObjectDragTypes GetAcceptedDragTypes(ExplorerNode node)
		{

			if (node == null)
				throw new ArgumentNullException("node");

			
			try
			{ 

				ObjectDragTypes acceptedDragTypes = ObjectDragTypes.None;

				switch (node.nodeType)
				{

					// Person, plan and project folders accept nearly everything, including
					// OutlookContact, MetaDataWebsite and GoogleSearchItem, which the list-view
					// overload never returns.
					case MetaDataFolderType.MetaData_Person_Folder:
					case MetaDataFolderType.MetaData_Plan_Folder:
					case MetaDataFolderType.MetaData_Project_Folder:
						
						acceptedDragTypes = ObjectDragTypes.MetaDataCompany | 
									ObjectDragTypes.MetaDataPerson | 
									ObjectDragTypes.MetaDataFolder | 
									ObjectDragTypes.ACTCompany | 
									ObjectDragTypes.ACTPerson | 
									ObjectDragTypes.ACTActivity | 
									ObjectDragTypes.ACTNote | 
									ObjectDragTypes.OutlookFolder | 
									ObjectDragTypes.OutlookMail | 
									ObjectDragTypes.OutlookNote | 
									ObjectDragTypes.OutlookJournal |
									ObjectDragTypes.OutlookAppt | 
									ObjectDragTypes.OutlookContact | 
									ObjectDragTypes.OutlookTask | 
									ObjectDragTypes.FileFolder | 
									ObjectDragTypes.FileObject | 
									ObjectDragTypes.MetaDataDirectory | 
									ObjectDragTypes.MetaDataEmailAddress|ObjectDragTypes.MetaDataWebsite|ObjectDragTypes.GoogleSearchItem;
						
						break;
						
									

					// This is the same set as above minus MetaDataCompany, so companies are not
					// accepted on email-address, company or website folders.
					case MetaDataFolderType.MetaData_EmailAddress_Folder:
					case MetaDataFolderType.MetaData_Company_Folder:
					case MetaDataFolderType.MetaData_Website_Folder:
						
						acceptedDragTypes = ObjectDragTypes.MetaDataPerson | 
									ObjectDragTypes.MetaDataFolder | 
									ObjectDragTypes.ACTCompany | 
									ObjectDragTypes.ACTPerson | 
									ObjectDragTypes.ACTActivity | 
									ObjectDragTypes.ACTNote | 
									ObjectDragTypes.OutlookFolder | 
									ObjectDragTypes.OutlookMail | 
									ObjectDragTypes.OutlookNote | 
									ObjectDragTypes.OutlookJournal | 
									ObjectDragTypes.OutlookAppt | 
									ObjectDragTypes.OutlookContact | 
									ObjectDragTypes.OutlookTask | 
									ObjectDragTypes.FileFolder | 
									ObjectDragTypes.FileObject |
									ObjectDragTypes.MetaDataDirectory |
									ObjectDragTypes.MetaDataEmailAddress | 
									ObjectDragTypes.MetaDataWebsite | ObjectDragTypes.GoogleSearchItem;

						break;
						
						
					
					// Calendar-attribute nodes, grouping and project directories, the workspace
					// and the listed factory and Eighties types get the widest set. It is the only
					// set here that includes MetaDataDate, MetaDataYear, MetaDataMonth and
					// MetaDataDay.
					case MetaDataFolderType.Eighties:
					case MetaDataFolderType.MDAttr_Grouping_Directory:
					case MetaDataFolderType.MDSpecial_Workspace:
					case MetaDataFolderType.MDAttr_Project_Directory:
					
					case MetaDataFolderType.MetaData_OldestAttr_Factory:					
					
					case MetaDataFolderType.MetaData_Month_Attr:
					
					case MetaDataFolderType.MetaData_Year_Attr:
					
					case MetaDataFolderType.MetaData_Day_Attr:

					case MetaDataFolderType.MetaData_Week_Attr:

					case MetaDataFolderType.MetaData_Quarter_Attr:
						
						acceptedDragTypes = ObjectDragTypes.MetaDataCompany | 
									ObjectDragTypes.MetaDataPerson | 
									ObjectDragTypes.MetaDataFolder |
									ObjectDragTypes.MetaDataDate |
									ObjectDragTypes.ACTCompany | 
									ObjectDragTypes.ACTPerson | 
									ObjectDragTypes.ACTActivity | 
									ObjectDragTypes.ACTNote | 
									ObjectDragTypes.OutlookFolder | 
									ObjectDragTypes.OutlookMail | 
									ObjectDragTypes.OutlookNote | 
									ObjectDragTypes.OutlookJournal | 
									ObjectDragTypes.OutlookAppt | 
									ObjectDragTypes.OutlookContact | 
									ObjectDragTypes.OutlookTask | 
									ObjectDragTypes.FileFolder | 
									ObjectDragTypes.FileObject | 
									ObjectDragTypes.MetaDataAttr | 
									ObjectDragTypes.MetaDataDirectory | 
									ObjectDragTypes.MetaDataEmailAddress | 
									ObjectDragTypes.MetaDataYear | 
									ObjectDragTypes.MetaDataDay | 
									ObjectDragTypes.MetaDataMonth | 
									ObjectDragTypes.MetaDataGrouping | 
									ObjectDragTypes.MetaDataProject|ObjectDragTypes.MetaDataWebsite | ObjectDragTypes.GoogleSearchItem;

						break;
						
						
					// File-folder and working-folder attribute nodes accept single files only, not
					// folders.
					case MetaDataFolderType.MetaData_FileFolder_Attr:
						
						acceptedDragTypes = ObjectDragTypes.FileObject;
						
						break;
						
						
					case MetaDataFolderType.MetaData_WorkingFolder_Attr:
						
						acceptedDragTypes = ObjectDragTypes.FileObject;
						
						break;
						
						
					case MetaDataFolderType.MetaData_Folder:
					case MetaDataFolderType.MDFolder_SubDirectories:

						acceptedDragTypes = ObjectDragTypes.None;

						// Root-level folders are judged by their text. "Companies" and "Contacts"
						// take mail and search items, and "News Sites" takes files. Any other text
						// keeps None without looking at the parent.
						if(node.indexId != null &&
							node.indexId.Equals("ROOT") &&
							node.Text != null)
						{

							if(node.Text.Equals("Groupings"))
							{
								acceptedDragTypes = ObjectDragTypes.MetaDataGrouping;
							}
							else 
							if(node.Text.Equals("Projects"))
							{
								acceptedDragTypes = ObjectDragTypes.MetaDataProject;
							}
							else if(node.Text.Equals("Companies"))
							{

                                acceptedDragTypes = ObjectDragTypes.OutlookMail | ObjectDragTypes.GoogleSearchItem;

							}
							else if(node.Text.Equals("Contacts"))
							{

								acceptedDragTypes = ObjectDragTypes.OutlookMail | ObjectDragTypes.GoogleSearchItem;

							}
							else if(node.Text.Equals("News Sites"))
							{

                                acceptedDragTypes = ObjectDragTypes.FileObject;

							}

						}
						else 
						if(node.Parent != null)
						{
							
							// Below the root, the parent node's type decides, matching the
							// list-view overload's use of the current node. A parent that is not
							// an ExplorerNode makes this cast throw, and the catch logs and
							// rethrows the exception.
							ExplorerNode eNode = (ExplorerNode)node.Parent;
							
							if(eNode.nodeType == MetaDataFolderType.MetaData_Person_Folder ||
								eNode.nodeType == MetaDataFolderType.MetaData_Project_Folder ||
								eNode.nodeType == MetaDataFolderType.MetaData_Plan_Folder)
							{
								if(node.Text.Equals("Contacts"))
								{
									acceptedDragTypes = ObjectDragTypes.MetaDataPerson;
								}
								else 
								if(node.Text.Equals("Scanned Content"))
								{
									acceptedDragTypes = ObjectDragTypes.MetaDataDirectory;
								}
							}
							else
							if(eNode.nodeType == MetaDataFolderType.MetaData_Company_Folder ||
								eNode.nodeType == MetaDataFolderType.MetaData_Website_Folder ||
								eNode.nodeType == MetaDataFolderType.MetaData_EmailAddress_Folder)
							{
								if(node.Text.Equals("Scanned Content"))
								{
									acceptedDragTypes = ObjectDragTypes.MetaDataDirectory;
								}
							}
						}

						break;

					// Folder types with no case above keep the initial None.
					default:
						
						if (node.nodeType >= MetaDataFolderType.MDSpecial_Start)
							acceptedDragTypes = ObjectDragTypes.None;
						
						break;
				}

				return acceptedDragTypes;

			}
			catch (Exception ex)
			{
				
				ExceptionHandler.HandleMethodException("Errror getting accepted drag types", ex);
				throw ex;

			}
		}

		/// <summary>
		/// Copies under targetNode each sub folder that db.GetMissingSubFolders returns for
		/// sourceNodeId and the target's uniqueId. Each copy is a new MetaDataFolder with a new
		/// GUID, the source folder's name and type, and the target's indexId. A new
		/// MetaDataFolderHierarchy row links it to the target. The copy is then shown in the
		/// current list view when the target's subNodesView mask allows it.
		/// </summary>
		public void AddDraggedSubFolders(string sourceNodeId, ExplorerNode targetNode)
		{
			try
			{

				ArrayList newFolders = this.db.GetMissingSubFolders(sourceNodeId, targetNode.uniqueId);
				
				foreach(MetaDataFolder folder in newFolders)
				{

					MetaDataFolder newFolder = new MetaDataFolder(Guid.NewGuid().ToString(), folder.FolderName, folder.FolderType, targetNode.indexId);
					
					// Both database rows are written before any view check, so the copy is stored
					// even when there is no list view handler or the item is skipped below.
					db.InsertObject(newFolder);
					
					MetaDataFolderHierarchy newHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), targetNode.uniqueId, newFolder.FolderId);
					
					db.InsertObject(newHierarchy);
					
					if(this.lViewHandler != null)
					{
						
						// The folder type's enum member name becomes the list item's ItemType, the
						// same string that GetAcceptedDragTypes(ListViewDataItem) switches on.
						string itemType = Enum.GetName(typeof(MetaDataFolderType), newFolder.FolderType);
						
						MetaDataListViewItem lItem = new MetaDataListViewItem(newFolder.FolderName, newFolder.FolderId,  newFolder.IndexId, itemType);
						lItem.ImageIndex = iconImageHandler.GetImageIndex(newFolder.FolderType, newFolder.FolderName);

						// The mask holds bit flags for the virtual folder kinds the target shows.
						// Each case below adds the item only when its flag is set.
						VirtualFolders vMask = targetNode.subNodesView;
						
						// An item the view already shows is skipped, and currentState is left
						// unchanged for that folder.
						if(this.ItemExists(lItem))
							continue;
						
						// The target's state is reset to NONE for every folder that reaches the
						// view checks, even one that the mask then hides.
						targetNode.currentState = ExplorerNode.NodeState.NONE;
						// Folder types with no case here are stored in the database but never
						// added to the view.
						switch(newFolder.FolderType)
						{
							
							case MetaDataFolderType.MetaData_Company_Folder:
							case MetaDataFolderType.MetaData_Website_Folder:
							case MetaDataFolderType.MetaData_ContactsFolder_Attr:

								// Company, website and contacts-attribute folders depend on the
								// Email flag. They are also left out when the target itself is an
								// email-address folder.
								if ((vMask & VirtualFolders.Email) == 0 ||
									(targetNode.nodeType == MetaDataFolderType.MetaData_EmailAddress_Folder))
									break;
								
								lViewHandler.CurrentListView.Items.Add(lItem);
								
								break;
								
							case MetaDataFolderType.MetaData_Person_Folder:
							case MetaDataFolderType.MetaData_Plan_Folder:
							case MetaDataFolderType.MetaData_Project_Folder:
							case MetaDataFolderType.MetaData_PersonAttr:

								if ((vMask & VirtualFolders.Contacts) == 0)
									break;
								
								lViewHandler.CurrentListView.Items.Add(lItem);
								
								break;
								
							// File, application and working folders are shown only when the
							// Applications flag is set.
							case MetaDataFolderType.MetaData_FileFolder:
							case MetaDataFolderType.MetaData_Application_Folder:
							case MetaDataFolderType.MetaData_Application_Directory:
							case MetaDataFolderType.MetaData_WorkingFolder_Attr:
							
								if ((vMask & VirtualFolders.Applications) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);
								
								break;
								
							case MetaDataFolderType.MetaData_WebsiteAttr:
							case MetaDataFolderType.MetaData_Website_Directory:
							case MetaDataFolderType.MetaData_Website_Attributes:
							case MetaDataFolderType.MetaData_WebsitesFolder_Attr:

								if ((vMask & VirtualFolders.Websites) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);
								
								break;
								
							case MetaDataFolderType.MetaData_Companies_Folder:
							case MetaDataFolderType.MetaData_Company_Directory:
							case MetaDataFolderType.MetaData_Company_Attributes:
							case MetaDataFolderType.MetaData_CompaniesFolder_Attr:

								if ((vMask & VirtualFolders.Companies) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);

								break;

							case MetaDataFolderType.MetaData_Content_Folder:

								if ((vMask & VirtualFolders.Folders) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);

								break;

							case MetaDataFolderType.MetaData_Calendar_Folder:

								if ((vMask & VirtualFolders.Calendar) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);

								break;

							case MetaDataFolderType.MetaData_EmailAddress_Folder:

								if ((vMask & VirtualFolders.Email) == 0)
									break;

								lViewHandler.CurrentListView.Items.Add(lItem);

								break;

							// Generic and grouping folders are gated by name. The upper-cased
							// folder name picks which mask flag is checked, so the match ignores
							// case. A name other than the six listed is never shown.
							case MetaDataFolderType.MetaData_Grouping_Folder:
							case MetaDataFolderType.MetaData_Grouping_Directory:
							case MetaDataFolderType.MetaData_Grouping_Attributes:
							case MetaDataFolderType.MetaData_Folder:
							case MetaDataFolderType.MetaData_GroupingsFolder_Attr:

								if(newFolder.FolderName.ToUpper().Equals("COMPANIES") &&
									(vMask & VirtualFolders.Contacts) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}
								else if(newFolder.FolderName.ToUpper().Equals("CONTACTS") &&
									(vMask & VirtualFolders.Email) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}
								else if(newFolder.FolderName.ToUpper().Equals("SCANNED CONTENT") &&
									(vMask & VirtualFolders.Folders) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}
								else if(newFolder.FolderName.ToUpper().Equals("PROJECTS") &&
									(vMask & VirtualFolders.Project) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}
								else if(newFolder.FolderName.ToUpper().Equals("FAVORITES") &&
									(vMask & VirtualFolders.Workspace) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}
								else if(newFolder.FolderName.ToUpper().Equals("GROUPINGS") && 
									(vMask & VirtualFolders.Grouping) > 0)
								{

									lViewHandler.CurrentListView.Items.Add(lItem);

								}

								break;
						}
						
					}
				
				}

			}
			catch (Exception ex)
			{
				
				// The failure is logged and rethrown.
				ExceptionHandler.HandleMethodException("Error adding dragged sub folders to target node", ex);
				throw ex;

			}
		}
	}
}
