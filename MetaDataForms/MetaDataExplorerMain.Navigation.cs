/*
 * Handles navigation and pane switching for the main explorer form. It moves the tree to folders,
 * contacts and the startup node, toggles the all-files view, fills the second "hold" list used to
 * organize items, switches between that pane and the desktop search pane, and runs the timer
 * callbacks. The hold pane and the search pane never show together: opening either one first
 * closes the other, and each then sets the shared controls' visibility from one flag.
 * listViewHandler and listViewHandlerHold keep the node each list shows, and the refresh timer
 * reloads both from that state. Most methods log failures through ExceptionHandler and rethrow;
 * the timer callbacks, the search type list and the getting-started window only log.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.ServiceProcess;
using MetaDataServices;
using MetaDataExceptionManagement;
using MetaDataControls;
using GoogleSearchLibraries;
using OutlookLibraries;

namespace MetaDataForms
{
	public partial class MetaDataExplorerMain : System.Windows.Forms.Form
	{



		/// <summary>
		/// Builds listViewHandlerHold as a new handler of exactly the same class as
		/// listViewHandler, bound to listViewHold, and then fills it. If the focused main list has
		/// one selected item, the hold list shows the tree child whose text matches that item.
		/// Otherwise it mirrors the main list's current node, either by refreshing from that node
		/// or by cloning the main list's rows. It returns false for an unsupported handler class,
		/// an unsupported item type or a wrong selection count, and callers then keep the hold pane
		/// hidden.
		/// </summary>
		private bool CreateListViewHold()
		{
			try
			{

				Cursor.Current = Cursors.WaitCursor;

				//create hold list view
				Type holdType = listViewHandler.GetType();

				// Types are compared exactly, so a subclass of any of these handlers is not
				// recognised and the method returns false.
				if (holdType.Equals(typeof(MetaDataListViewDataHandler)))
					this.listViewHandlerHold = new MetaDataListViewDataHandler(this.listViewHold,db,ruleServer, imageHandler);
				else if (holdType.Equals(typeof(OutlookListViewDataHandler)))
					this.listViewHandlerHold = new OutlookListViewDataHandler(this.listViewHold,db,ruleServer, imageHandler);
				else if (holdType.Equals(typeof(SimpleMapiListViewHandler)))
					this.listViewHandlerHold = new SimpleMapiListViewHandler(this.listViewHold,db,ruleServer, imageHandler);
				else if (holdType.Equals(typeof(FileListViewDataHandler)))
					this.listViewHandlerHold = new FileListViewDataHandler(this.listViewHold,db, ruleServer,imageHandler);				
				else if (holdType.Equals(typeof(ActListViewDataHandler)))
					this.listViewHandlerHold = new ActListViewDataHandler(this.listViewHold,db, ruleServer,imageHandler);				
				else
					return false;

				// Hooks the new hold handler's UpdateCaller event to the form's
				// ListViewUpdateCaller.
				this.listViewHandlerHold.UpdateCaller -= new MetaDataForms.UpdateCallerHandler(this.ListViewUpdateCaller);
				this.listViewHandlerHold.UpdateCaller += new MetaDataForms.UpdateCallerHandler(this.ListViewUpdateCaller);

				// Clearing first means no rows from an earlier hold list survive when the branches
				// below add none.
				listViewHold.Items.Clear();

				if ((this.listViewMain.Focused) && (this.listViewMain.SelectedItems.Count > 0))
				{
					
					// Any count other than one, for example two selected items, shows the alert
					// and returns false.
					if (listViewHandler.CurrentListView.SelectedItems.Count != 1)
					{
						MessageBox.Show("Please select one Company, Contact, Grouping, or Project to Organize.","Alert!",MessageBoxButtons.OK,MessageBoxIcon.Information);
						return false;
					}

					ListViewItem selectedItem = listViewHandler.CurrentListView.SelectedItems[0];

					
					// The type name must match exactly. Rows of any other class skip the switch,
					// and the method still returns true with the hold list left empty.
					if (selectedItem.GetType().ToString() == "MetaDataForms.MetaDataListViewItem")
					{
						MetaDataListViewItem mdSelSelectedItem = (MetaDataListViewItem)selectedItem;

						switch (mdSelSelectedItem.ItemType)
						{
							case "MDAttr_Company" :
							case "MDAttr_Person" :
							case "MDAttr_Grouping" :
							case "MDAttr_Project":
							case "MDAttr_Company_Directory":
							case "MDAttr_Person_Directory":
							case "MDAttr_Grouping_Directory":
							case "MDAttr_Project_Directory":
								// Only the direct children of the main handler's current node are
								// searched, and the first child whose text equals the selected
								// item's text is used. If none matches, nothing is loaded but the
								// method still returns true.
								for (int i = 0; i < listViewHandler.CurrentNode.Nodes.Count; i++)
								{
									if (listViewHandler.CurrentNode.Nodes[i].Text == listViewHandler.CurrentListView.SelectedItems[0].Text)
									{
										ExplorerNode selectedNode = (ExplorerNode)listViewHandler.CurrentNode.Nodes[i];
										listViewHandlerHold.CurrentNode = selectedNode;
										listViewHandlerHold.UpdateCaller += new MetaDataForms.UpdateCallerHandler(this.ListViewUpdateCaller);
										listViewHold.View = this.listViewMain.View;
										listViewHandlerHold.Refresh(selectedNode,false);
										labelHold.Text = selectedNode.Text;
										this.pbHold.Image = this.smallImageList.Images[selectedNode.SelectedImageIndex];
										break;
									}
								}
								break;
							// Any other item type cannot be organized and yields false.
							default :
								return false;						
						}
					}

				}
				else
				{
					// Nothing usable is selected, so the hold list shows the same node as the main
					// list.
					listViewHandlerHold.CurrentNode = listViewHandler.CurrentNode;
					// For a digital images folder, the label and icon come from the parent node
					// instead of the folder itself.
					if (listViewHandler.CurrentNode.nodeType == MetaDataFolderType.DigitalImages)
					{
						labelHold.Text = listViewHandler.CurrentNode.Parent.Text;
						this.pbHold.Image = this.smallImageList.Images[listViewHandler.CurrentNode.Parent.SelectedImageIndex];
					}
				
					// If the node already lists all files, the hold handler loads them itself;
					// otherwise the rows now shown in the main list are copied.
					if (listViewHandler.CurrentNode.allFilesAdded == true)
						listViewHandlerHold.Refresh(listViewHandler.CurrentNode,false);
					else
					{
						// Each row is cloned because a ListViewItem that already belongs to
						// listViewMain cannot be added to a second ListView. The switch chooses
						// the clone by the row's exact runtime type name, and unknown types take
						// the default branch.
						foreach (ListViewDataItem mItem in listViewMain.Items)
						{
							switch (mItem.GetType().ToString())
							{
								case "MetaDataForms.ActListViewItem" :
									ActListViewItem actItem = (ActListViewItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)actItem.Clone());
									break;
								case "MetaDataForms.FileListViewItem":
									FileListViewItem flvItem = (FileListViewItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)flvItem.Clone());
									break;
								case "MetaDataForms.ListViewDataItem":
									ListViewDataItem ldvItem = (ListViewDataItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)ldvItem.Clone());
									break;
								case "MetaDataForms.MetaDataListViewItem":
									MetaDataListViewItem mdlvItem = (MetaDataListViewItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)mdlvItem.Clone());
									break;
								case "MetaDataForms.OutlookListViewItem":
									OutlookListViewItem olvItem = (OutlookListViewItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)olvItem.Clone());
									break;
								case "MetaDataForms.SimpleMapiListViewItem":
									SimpleMapiListViewItem smitem = (SimpleMapiListViewItem)mItem;
									this.listViewHold.Items.Add((ListViewItem)smitem.Clone());
									break;
								default:
									this.listViewHold.Items.Add((ListViewItem)mItem.Clone());
									break;

							}

						}
					}
				}

				

				// The wait cursor set at the top is restored here on the success path.
				Cursor.Current = Cursors.Default;

				return true;
			}
			catch (Exception Exc)
			{
				// The error is logged with a context message and then rethrown to the caller.
				ExceptionHandler.HandleMethodException("Error creating list view hold",Exc);
				throw Exc;
			}
		}

		/// <summary>
		/// Selects and expands the direct child of the first root node whose text equals foldername
		/// exactly, case included. Nothing happens if the tree is empty, the root is not exactly an
		/// ExplorerNode, or no child matches.
		/// </summary>
		private void ShowMetaDataFolder(string foldername)
		{
			try
			{

				if ((this.treeViewMain.Nodes.Count > 0) &&
					(this.treeViewMain.Nodes[0].GetType().Equals(typeof(ExplorerNode))))
				{

					ExplorerNode currentRootNode = (ExplorerNode)this.treeViewMain.Nodes[0];

					ExplorerNode thisFolder = null;

					foreach (TreeNode node in currentRootNode.Nodes)
					{
						if (node.GetType().Equals(typeof(ExplorerNode)))
						{
							ExplorerNode exNode = (ExplorerNode)node;
							
							if (exNode.Text.Equals(foldername))
							{
								thisFolder = exNode;
								break;
							}
						}
					}


					if (thisFolder != null)
					{
						thisFolder.Expand();
						treeViewMain.SelectedNode = thisFolder;

					}


				}						

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error processing set root function",Exc);
				throw Exc;
			}

		}

		/// <summary>
		/// Moves the tree to the node named by the "STARTUP NODE" preference. "LASTNODE" goes to
		/// the saved "LAST NODE" path and falls back to the calendar's Today path if that
		/// navigation throws. "HOME" and the root name each have their own target, and any other
		/// value, including null, goes to the Today path.
		/// </summary>
		private void SetStartupNode()
		{

			try
			{
				string nodeString = mdPref.GetPref("STARTUP NODE");

				switch (nodeString)
				{
					case "LASTNODE":
						string startupNode = mdPref.GetPref("LAST NODE");
						try
						{
							treeViewHandler.GoToNode(startupNode);
						}
						catch
						{
							this.treeViewHandler.GoToNode("Jalrolio\\Calendar\\Today");
						}
						break;
					case "HOME":
						this.treeViewHandler.GoHome();
						break;
					case "JALROLIO":
						this.treeViewHandler.GoToNode("Jalrolio");
						break;
					default:
						this.treeViewHandler.GoToNode("Jalrolio\\Calendar\\Today");
						break;
				}

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error setting startup node",Exc);
				throw Exc;
			}


		}

		/// <summary>
		/// The no-argument form passes null, which opens the dialog without a preset type and skips
		/// the navigation afterwards.
		/// </summary>
		private void OpenCreateGroup()
		{

			OpenCreateGroup(null);
			return;
			
		}

		/// <summary>
		/// Shows the create dialog modally and then rebuilds the root nodes, whatever the dialog
		/// result was. SetStartupNode runs first, and the createType switch then overrides it:
		/// "company" goes to Companies, "contact" or "person" to Contacts, and so on. Types are
		/// compared after ToUpper, so case does not matter, and an unlisted type stays at the
		/// startup node.
		/// </summary>
		private void OpenCreateGroup(string createType)
		{
			try
			{
				
				CreateGroup createGroupDialog = new CreateGroup(db, createType);
				createGroupDialog.ShowDialog();

				treeViewHandler.PopulateRootNodes();
				
				if (this.treeViewMain.Nodes.Count > 0)
				{
					SetStartupNode();
				}

				if (createType != null)
				{
					switch (createType.ToUpper())
					{
						case "COMPANY":
							this.treeViewHandler.GoToNode("Jalrolio\\Companies");
							break;
						
						case "CONTACT":
						case "PERSON":
							this.treeViewHandler.GoToNode("Jalrolio\\Contacts");
							break;
						
						case "GROUP":
							this.treeViewHandler.GoToNode("Jalrolio\\Groupings");
							break;
						
						case "PROJECT":
							this.treeViewHandler.GoToNode("Jalrolio\\Projects");
							break;
						
					}
				}

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error opening create group dialog",Exc);
				throw Exc;
			}

		}

		/// <summary>
		/// Passes the help provider's HelpNamespace to Process.Start, which hands it to the shell
		/// to open with its associated program.
		/// </summary>
		public void OpenHelp()
		{
			try
			{

				System.Diagnostics.Process.Start(this.helpProviderJalrolio.HelpNamespace);
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error opening help.",Exc);
				throw Exc;
			}

			return;
			

		}

		public void OpenFolderWizard()
		{
			try
			{
				FolderWizard wiz = new FolderWizard(db);
				// After Finish the root nodes are rebuilt and the tree goes to the folder of the
				// kind made, as after the group dialog.
				if (wiz.ShowDialog() == DialogResult.OK)
				{
					treeViewHandler.PopulateRootNodes();
					this.treeViewHandler.GoToNode(wiz.ProjectChosen ? "Jalrolio\\Projects" : "Jalrolio\\Groupings");
				}
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error opening folder wizard.",Exc);
				throw Exc;
			}
		}								  

		/// <summary>
		/// Looks up folders by the selected tree node's text and passes the first match's ID to the
		/// wizard, so with duplicate names the first folder returned is used. If no node is
		/// selected or no folder has that name, the lookup or the index throws, and the error is
		/// logged and rethrown.
		/// </summary>
		public void OpenRSSWizard()
		{
			try
			{
				MetaDataFolder[] foldersFound = this.db.GetFoldersByName(this.treeViewMain.SelectedNode.Text);

				string folderIdString = foldersFound[0].FolderId.ToString();

				RSSWizard wiz = new RSSWizard(db,folderIdString);
				wiz.ShowDialog();
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error opening folder wizard.",Exc);
				throw Exc;
			}
		}


		/// <summary>
		/// Opens the getting-started window without blocking the form. It gets a mode only while
		/// getStarted is set: "demo" if the "DEMO MODE" preference is true (default false),
		/// otherwise "firstscan". The flag is cleared after the first showing, so later openings
		/// pass an empty mode. Errors go to HandleEventException and are not rethrown.
		/// </summary>
		private void OpenGettingStarted()
		{
			try
			{

				string startupType = "";

                if (this.getStarted)
                {
                    if (this.mdPref.GetPrefBool("DEMO MODE",false))
                    {
                        startupType = "demo";
                    }
                    else
                    {
                        startupType = "firstscan";
                    }

                }

				GettingStarted gs = new GettingStarted(startupType,this);

				if (this.getStarted)
				{				
					
					gs.Show();
					this.getStarted = false;
				}
				else
				{
					gs.Show();
				}

				gs.BringToFront();

			}			
			catch (Exception Exc)
			{
				this.HandleEventException("Error displaying Getting Started window",Exc);
			}
		}


		/// <summary>
		/// Toggles the selected node between its normal view and the all-files view. The state is
		/// kept in the node's allFilesAdded flag and shown by the Show All toolbar button. The
		/// root, the calendar and the Workspace node are not changed. Unlike most methods here, a
		/// failure restores the cursor and is wrapped in an ApplicationException.
		/// </summary>
		private void ShowAll()
		{

			try
			{
				this.treeViewMain.SuspendLayout();

				if (treeViewMain.SelectedNode != null)
				{
					Cursor.Current = Cursors.WaitCursor;

					ExplorerNode theNode = (ExplorerNode)treeViewMain.SelectedNode;

					if ((!theNode.indexId.Equals("ROOT")) && (!theNode.indexId.Equals("CALENDAR")) && (!theNode.Text.Equals("Workspace")))
					{
						// A node already in the all-files view that has no child nodes is left as
						// it is, and the method returns.
						if ((theNode.allFilesAdded == true) && (theNode.Nodes.Count == 0))
						{
							return;						
						}
					
						if (theNode.allFilesAdded == false)
						{						
							// The true argument asks the handler for the full file listing, and
							// the filter list is rebuilt to match the new rows before the flag is
							// set.
							listViewHandler.Refresh(theNode, true);
							RefreshFilterList();
							theNode.allFilesAdded = true;
							this.tbShowAll.Pushed = true;
						}
						else
						{
							// Switching back first repopulates the child nodes and then refreshes
							// the normal listing.
							treeViewHandler.PopulateSubNodes(theNode);
							listViewHandler.Refresh(theNode);					
							theNode.allFilesAdded = false;
							this.tbShowAll.Pushed = false;
						}

					}

					Cursor.Current = Cursors.Default;
				}
			}
			catch (Exception Exc)
			{
				Cursor.Current = Cursors.Default;
				throw new System.ApplicationException("Error processing all file click",Exc);
			}
			
			
		}

		/// <summary>
		/// Returns the first direct child of the root whose text is "Workspace", or null if there
		/// is none. The loop casts every child to ExplorerNode, and an empty tree makes Nodes[0]
		/// throw.
		/// </summary>
		private ExplorerNode GetWorkspaceNode()
		{
			try
			{
				ExplorerNode currentRootNode = (ExplorerNode)this.treeViewMain.Nodes[0];

				ExplorerNode workspaceNode = null;

				foreach (ExplorerNode node in currentRootNode.Nodes)
				{
					if (node.Text.Equals("Workspace"))
					{
						workspaceNode = node;
						break;
					}
				}	
				
				
				return workspaceNode;

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error getting Workspace node",Exc);
				throw Exc;
			}

		}

		/// <summary>
		/// Adds to the Workspace whatever the focused control holds: the tree's current node, or
		/// the selected items of the main or hold list, checked in that order. Without a Workspace
		/// node nothing happens. If none of the three controls has focus, nothing is added, but the
		/// Workspace is still selected.
		/// </summary>
		private void AddToWorkspace()
		{
			try
			{

				ExplorerNode workspaceNode = GetWorkspaceNode();

				if (workspaceNode != null)
				{
					if (this.treeViewMain.Focused)
					{
						this.treeViewHandler.AddNodeToWorkspace(workspaceNode);
					}
					else if (this.listViewMain.Focused)
					{
						this.listViewHandler.AddSelectedItemsToWorkspace(workspaceNode);
					}
					else if (this.listViewHold.Focused)
					{
						this.listViewHandlerHold.AddSelectedItemsToWorkspace(workspaceNode);
					}

					treeViewMain.SelectedNode = workspaceNode;
					
				}

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error adding to Workspace",Exc);
				throw Exc;
			}
		}

		/// <summary>
		/// Clears the check marks of all twelve view menu items, then checks each item whose flag
		/// is set in activeFolders. It finally calls UpdateVirtualFoldersToDisplay so that the tree
		/// follows the menu. For example, Calendar | Email leaves only those two items checked.
		/// </summary>
		private void SetViewMenu(VirtualFolders activeFolders)
		{
			try
			{

				this.menuItemVApplications.Checked = false;
				this.menuItemVCalendar.Checked = false;
				this.menuItemVCompanies.Checked = false;
				this.menuItemVEmail.Checked = false;
				this.menuItemVContacts.Checked = false;
				this.menuItemVKeywords.Checked = false;
				this.menuItemVWebsites.Checked = false;
				this.menuItemVFolders.Checked = false;
				this.menuItemVGroupings.Checked = false;
				this.menuItemVProjects.Checked = false;
				this.menuItemVNews.Checked = false;
				this.menuItemVWorkspace.Checked = false;



				if ((activeFolders & VirtualFolders.Applications) > 0)
				{
					this.menuItemVApplications.Checked = true;
				}
				
				
				if ((activeFolders & VirtualFolders.Calendar) > 0)
				{
					this.menuItemVCalendar.Checked = true;
				}
			
				
				if ((activeFolders & VirtualFolders.Companies) > 0)
				{
					this.menuItemVCompanies.Checked = true;
				}
			
				
				if ((activeFolders & VirtualFolders.Email) > 0)
				{
					this.menuItemVEmail.Checked = true;

				}

				if ((activeFolders & VirtualFolders.Contacts) > 0)
				{
					this.menuItemVContacts.Checked = true;
				}
			
				
				if ((activeFolders & VirtualFolders.Keywords) > 0)
				{
					this.menuItemVKeywords.Checked = true;
				}
			
				
				if ((activeFolders & VirtualFolders.Websites) > 0)
				{
					this.menuItemVWebsites.Checked = true;
				}

			
				if ((activeFolders & VirtualFolders.Folders) > 0)
				{
					this.menuItemVFolders.Checked = true;
				}
			
				
				if ((activeFolders & VirtualFolders.Grouping) > 0)
				{
					this.menuItemVGroupings.Checked = true;
				}
				
				
				if ((activeFolders & VirtualFolders.Project) > 0)
				{
					this.menuItemVProjects.Checked = true;
				}


				if ((activeFolders & VirtualFolders.Workspace) > 0)
				{
					this.menuItemVWorkspace.Checked = true;
				}
				
				if ((activeFolders & VirtualFolders.News) > 0)
				{
					this.menuItemVNews.Checked = true;
				}
				
				this.UpdateVirtualFoldersToDisplay();

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error setting view menu",Exc);
				throw Exc;
			}
		}

		/// <summary>
		/// Shows or hides the desktop search pane. At the end, doOperation drives every panel,
		/// label and toolbar of the pane, so false hides them all and true shows them.
		/// </summary>
		private void SetGoogleListView(bool showListView)
		{
			try
			{

				Cursor.Current = Cursors.WaitCursor;

				bool doOperation = false;

				// The hold icon is hidden first in both cases.
				this.pbHold.Visible = doOperation;

				if (showListView == false)
				{
                    
					tbGoogle.Pushed = false;
					this.textBoxGoogle.Text = null;

					doOperation = false;


					// The label moves to x = 23 when the pane closes and to x = 3 while it is
					// open.
					this.labelHold.SetBounds(23,this.labelHold.Bounds.Y,this.labelHold.Bounds.Width,this.labelHold.Bounds.Height);

				}
				else
				{
					// Closes the organize pane first. SetTargetListView(false) does not call back
					// into this method, so the two calls cannot loop.
					this.SetTargetListView(false);

					tbOrganize.Pushed = false;
					doOperation = true;


					// If the desktop search is not running, the user may start it; Cancel returns
					// before any visibility change.
					if (!GoogleSearch.IsGoogleRunning())
					{
						DialogResult result = MessageBox.Show("Google Desktop does not appear to be running.  Jalrolio will try and start it before proceeding.","Google Desktop Not Running",MessageBoxButtons.OKCancel,MessageBoxIcon.Information);
						if (result == DialogResult.OK)
						{
							GoogleSearch.StartGoogleDesktop();
						}
						else
						{
							return;
						}
					}


					tbGoogle.Pushed = true;
					this.pbHold.Image = this.smallImageList.Images[72];
					this.pbHold.Visible = false;

					this.labelHold.SetBounds (3,this.labelHold.Bounds.Y,this.labelHold.Bounds.Width,this.labelHold.Bounds.Height);

					this.labelHold.Text = "Results from Google Desktop Search";

					// The handler is created and its events are attached only once. Later openings
					// reuse it, so the grid events are not subscribed twice.
					if (glv == null)
					{
						this.dataGridGoogle.GridImageList = smallImageList;
						glv = new GoogleListViewHandler(this.dataGridGoogle,this.imageHandler);

						this.glv.GoogleSearchFinished += new GoogleListViewHandler.GoogleSearchFinishedHandler(this.glv_GoogleSearchFinished);
						this.glv.GoogleSearchPageRetrieved += new GoogleListViewHandler.GoogleSearchPageRetrievedHandler(this.glv_GoogleSearchPageRetrieved);							


						this.dataGridGoogle.DoubleClick += new EventHandler(this.glv.DoubleClick);
					
						this.dataGridGoogle.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.glv.ItemDrag);
						this.dataGridGoogle.DragOver += new System.Windows.Forms.DragEventHandler(this.glv.DragOver);
					
					}

					// Refills the type filter combo each time the pane opens.
					this.SetGoogleTypesList();


					this.pbMain.Image = this.smallImageList.Images[listViewHandler.CurrentNode.SelectedImageIndex];
				
				}


				this.pictureBoxGoogle.Visible = doOperation;
				this.pbMain.Visible = doOperation;
				this.labelListViewMain.Visible = doOperation;
				this.toolBarListViewMain.Visible = doOperation;
				this.labelHold.Visible = doOperation;
				this.toolBarHold.Visible = doOperation;
				this.panelGoogle.Visible = doOperation;
				this.panelHold.Visible = doOperation;


				Cursor.Current = Cursors.Default;

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error setting target list view",Exc);
				throw Exc;
			}
		}

		/// <summary>
		/// Shows or hides the organize pane, the hold list next to the main list. Opening it closes
		/// the search pane first and then builds the hold list through CreateListViewHold, whose
		/// result decides whether the pane appears. Closing only releases the button and hides the
		/// controls; listViewHandlerHold is kept.
		/// </summary>
		private void SetTargetListView(bool showListView)
		{

			try
			{

				bool doOperation =false;
			
				if (showListView == false)
				{
					tbOrganize.Pushed = false;					
				}
				else
				{
	
					//do not want the google panel both
					tbGoogle.Pushed = false;
					this.SetGoogleListView(false);

					// If the tree has focus or nothing is selected in the main list, the current
					// node's type decides. These folder types get a label, a hold list and an
					// icon, and news folders get a hold list and an icon. A digital images folder
					// leaves doOperation false, so the pane stays hidden. Any other type shows a
					// hint and returns without changing visibility.
					if (((this.listViewMain.Focused) && (this.listViewMain.SelectedItems.Count==0)) || ((this.treeViewMain.Focused)))
					{
						switch (listViewHandler.CurrentNode.nodeType)
						{
							case MetaDataFolderType.MDFolder_SubDirectories :
							case MetaDataFolderType.Contacts :
							case MetaDataFolderType.Groupings :
							case MetaDataFolderType.Projects :
							case MetaDataFolderType.CompaniesDir :
							case MetaDataFolderType.ContactsDir :
							case MetaDataFolderType.GroupingsDir :
							case MetaDataFolderType.ProjectsDir :
							case MetaDataFolderType.MDAttr_Company_Directory :
							case MetaDataFolderType.MDAttr_Person_Directory :
							case MetaDataFolderType.MDAttr_Grouping_Directory :
							case MetaDataFolderType.MDAttr_Project_Directory :

								this.labelHold.Text = listViewHandler.CurrentNode.Text;
								doOperation = CreateListViewHold();
								this.pbHold.Image = this.smallImageList.Images[listViewHandler.CurrentNode.SelectedImageIndex];
								break;

							case MetaDataFolderType.DigitalImages:
								break;

							case MetaDataFolderType.News:
							case MetaDataFolderType.NewsSite:
								doOperation = CreateListViewHold();
								this.pbHold.Image = this.smallImageList.Images[listViewHandler.CurrentNode.SelectedImageIndex];
								break;

							default :
								MessageBox.Show("Select a Company, Contact, Grouping, or Project to Organize first.","No Folder Selected",MessageBoxButtons.OK,MessageBoxIcon.Information);
								return;
						}
					}
					else
					{
						// If the focused main list has a selection, or neither control has focus,
						// CreateListViewHold handles the choice and may replace this label with
						// the selected node's name.
						this.labelHold.Text = listViewHandler.CurrentNode.Text;
						doOperation = CreateListViewHold();
					}

					// The button is pushed only when the hold list was actually built.
					if (doOperation)
					{
						tbOrganize.Pushed = true;
						this.pbMain.Image = this.smallImageList.Images[listViewHandler.CurrentNode.SelectedImageIndex];
					}
				}

				this.pbMain.Visible=doOperation;
				this.labelListViewMain.Visible=doOperation;
				this.toolBarListViewMain.Visible=doOperation;
			
				this.panelHold.Visible=doOperation;
				this.toolBarHold.Visible=doOperation;

				this.pbHold.Visible = doOperation;
				this.labelHold.Visible = doOperation;

				this.listViewMain.Update();		
		
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error setting target list view",Exc);
				throw Exc;
			}
		}
		
		/// <summary>
		/// Menu handler: the text of the clicked MenuItem is used as the contact name.
		/// </summary>
		private void ShowContact(object sender, System.EventArgs e)
		{
			try
			{

				MenuItem menuItem = (MenuItem)sender;
				this.ShowContact(menuItem.Text);

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error showing contact",Exc);
				throw Exc;
			}

		}

		/// <summary>
		/// For a focused mail row, finds the contact it belongs to and shows it in the tree. If
		/// selectcontact is true, a match is picked automatically; if false, the user always
		/// chooses from a dialog. Rows of other item types are ignored, and the focused row must be
		/// a MetaDataListViewItem.
		/// </summary>
		private void ShowContact(bool selectcontact)
		{
			try
			{

				MetaDataListViewItem mdlvItem = (MetaDataListViewItem)this.listViewMain.FocusedItem;

				if (mdlvItem.ItemType == "Outlook Mail")
				{
					// The contacts linked to the mail item are looked up by its item ID. With none,
					// the one empty name stays and ends in the warning below.
					string[] contactsfound = new string[] {""};

					contactsfound = db.GetContactByOutlookItemID(mdlvItem.UniqueId) ?? contactsfound;

					string selectedcontact = "";

					if (selectcontact)
					{
						for (int i=0; i< contactsfound.Length; i++)
						{
							// A single contact is taken whatever its text, so ["X"] picks "X".
							// With several contacts, the first exact text match wins; failing
							// that, the first one whose normalized full name equals the row text.
							if ((mdlvItem.Text==contactsfound[i]) || (contactsfound.Length==1))
							{
								
								selectedcontact = contactsfound[i];
								break;
							}
							else
							{
								MetaDataServices.MetaUtilityLibrary.NormalName mdPerson = MetaDataServices.MetaUtilityLibrary.NormalizeName(contactsfound[i],false);
								if (mdlvItem.Text==mdPerson.FullName)
								{
									selectedcontact = contactsfound[i];
									break;
								}
							}
						}
					}


					// The dialog is shown when automatic picking was not requested, or when there
					// are several contacts and none matched; its ContactFolder becomes the choice.
					if ((!selectcontact) || ((selectedcontact == "") && (contactsfound.Length > 1)))
					{
						SelectContact sc = new SelectContact(contactsfound,true);
						sc.ShowDialog();

						selectedcontact = sc.ContactFolder;
					}

					if (selectedcontact=="")
					{
						MessageBox.Show("Unable to find a contact.","Warning!",MessageBoxButtons.OK,MessageBoxIcon.Error);
						return;
					}

					this.ShowContact(selectedcontact);
				}

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error processing set root function",Exc);
				throw Exc;
			}

		}

		/// <summary>
		/// Selects the Contacts folder and replaces listViewHandler with a new metadata handler on
		/// the main list. It then selects and expands the child named contactname and calls
		/// ShowAll. Because ShowAll toggles, a contact node already in the all-files view is
		/// switched back to its normal view.
		/// </summary>
		private void ShowContact(string contactname)
		{
			try
			{
				treeViewMain.SuspendLayout();

				ExplorerNode currentRootNode = (ExplorerNode)this.treeViewMain.Nodes[0];

				ExplorerNode thisFolder = null;

				foreach (ExplorerNode node in currentRootNode.Nodes)
				{
					if (node.Text.Equals("Contacts"))
					{
						thisFolder = node;
						break;
					}
				}	

			
				if (thisFolder != null)
				{
					thisFolder.Expand();
					treeViewMain.SelectedNode = thisFolder;

				}



				this.listViewHandler = new MetaDataListViewDataHandler(this.listViewMain, this.db,this.ruleServer, this.imageHandler);

				System.EventArgs e = new EventArgs();

				int i = 0;

				// The loop stops at the first child whose text equals the contact name, and that
				// node is then selected. A contact the tree doesn't show (Unassigned) is not found.
				for (i=0; i< thisFolder.Nodes.Count; i++)
				{
					if (thisFolder.Nodes[i].Text.Equals(contactname))
					{
						break;
					}
				}
				// i equals Count only when the loop ran to the end without a match. Layout is
				// resumed before the warning because the method returns here.
				if (i == thisFolder.Nodes.Count)
				{
					treeViewMain.ResumeLayout();
					MessageBox.Show("Unable to find a contact.","Warning!",MessageBoxButtons.OK,MessageBoxIcon.Error);
					return;
				}
				treeViewMain.SelectedNode = thisFolder.Nodes[i];
				thisFolder.Nodes[i].Expand();
				this.ShowAll();

				treeViewMain.ResumeLayout();
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error showing contact in treeview",Exc);
				throw Exc;
			}
		}

		/// <summary>
		/// Starts every installed Windows service whose name begins with the rules manager prefix
		/// and is currently stopped. A new controller is built by name for each match.
		/// ServiceController.Start asks for the start and does not wait for the service to be
		/// running.
		/// </summary>
		private bool startRules()
		{
			try
			{
				ServiceController[] services = ServiceController.GetServices();

				for (int i = 0; i < services.Length; i++)
				{

					if (services[i].ServiceName.StartsWith("Jalrolio Rules Manager"))
					{
						ServiceController service = new ServiceController(services[i].ServiceName);
						if (service.Status == ServiceControllerStatus.Stopped) 
						{
							service.Start();
						}
					}
				}

				return false;
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error checking service.",Exc);
				throw Exc;
			}

		}	

		/// <summary>
		/// Rebuilds the search type combo from scratch, so repeated calls do not add duplicate
		/// entries, and "All" comes first. Errors are logged but not rethrown.
		/// </summary>
		private void SetGoogleTypesList()
		{
			try
			{
		
				Hashtable htGoogleTypes = new Hashtable();

				this.comboBoxGoogleTypes.Items.Clear();

				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("All",-1));
				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("Chats",9));
				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("Emails With Attachments",8));
				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("Emails",7));
				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("Files",1));
				this.comboBoxGoogleTypes.Items.Add(new IconComboBoxItem("Webpages",10));

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error setting google types list",Exc);
			}

		}

		/// <summary>
		/// On each timer tick, reloads the node shown by the main handler and then by the hold
		/// handler when the preferences report that its index changed. The preference object is
		/// loaded on first use. Errors are logged and swallowed, so one failed tick does not stop
		/// later ones.
		/// </summary>
		private void refreshTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			try
			{

				if (this.mdPref == null)
				{
					this.mdPref = MetaDataServices.MetaDataPref.GetMetaDataPref();
				}


				if ((this.listViewHandler != null) && (this.listViewHandler.CurrentNode!=null))
				{
					if (this.mdPref.RefreshIndex(this.listViewHandler.CurrentNode.indexId))
					{
						// The filter text is read before ClearFilter because the refresh runs
						// unfiltered; afterwards the same filter is put back if it is not blank.
						string filterText = this.listViewHandler.ActiveFilterText;

						this.listViewHandler.ClearFilter();
						this.listViewHandler.Refresh(this.listViewHandler.CurrentNode);

						if ((filterText != null) && (filterText.Trim().Length > 0))
						{
							this.listViewHandler.ActiveFilter(filterText);
						}
					}
				}

				if ((this.listViewHandlerHold != null) && (this.listViewHandlerHold.CurrentNode!=null))
				{
					if (this.mdPref.RefreshIndex(this.listViewHandlerHold.CurrentNode.indexId))
					{
						string filterText = this.listViewHandlerHold.ActiveFilterText;

						this.listViewHandlerHold.ClearFilter();
						// The hold list refreshes with false, like the other hold refreshes in
						// this file.
						this.listViewHandlerHold.Refresh(this.listViewHandlerHold.CurrentNode,false);

						if ((filterText != null) && (filterText.Trim().Length > 0))
						{
							this.listViewHandlerHold.ActiveFilter(filterText);
						}
					}
				}

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error refreshing with timer event",Exc);
				
			}
		}

		/// <summary>
		/// Checks the news sites once and then stops the timer, so it does not fire again until it
		/// is restarted. If the check throws, Stop is skipped and the error is only logged.
		/// </summary>
		private void newsTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			try
			{
				this.rssWatcher.CheckNewsSites();

				this.newsTimer.Stop();
			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error processing news timer", Exc);
			}
		}

		/// <summary>
		/// Reads the Outlook listener status preference and treats a failed read as "NORMAL". If
		/// the status is "ERROR", the Outlook listener is stopped first. startListeners then runs
		/// on every tick either way.
		/// </summary>
		private void checkListenersTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			try
			{
	
				string outlookListenerStatus = "NORMAL";
				
				try
				{
					outlookListenerStatus = this.mdPref.GetPref("OUTLOOK LISTENER STATUS","NORMAL");
				}
				catch
				{
					outlookListenerStatus = "NORMAL";
				}

				if ((outlookListenerStatus != null) && (outlookListenerStatus.Equals("ERROR")))
				{					
					MetaDataServices.MetaUtilityLibrary.stopOutlookListener();							
				}


				MetaDataServices.MetaUtilityLibrary.startListeners();

			}
			catch (Exception Exc)
			{
				ExceptionHandler.HandleMethodException("Error processing news timer", Exc);
			}
		}


	}
}
