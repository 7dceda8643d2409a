namespace MetaDataForms
{
	using Microsoft.ApplicationBlocks.ExceptionManagement;
	using System;
	using System.Collections;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using MetaDataServices;
	using MetaDataExceptionManagement;
	using RssScannerLibraries;
	
	public partial class MetaDataExplorerMain : Form
	{
		// holds the id list for the list view update command switch
		private static Hashtable ListViewUpdateCaller_switchIdList;

		// holds the id list for the tree view update command switch
		private static Hashtable TreeViewUpdateCaller_switchIdList;

		/// <summary>
		/// Handles the click event for the main menu strip buttons (back, forward, goto, etc.).
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void tbTreeView_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			// Every toolbar action runs inside this try, so a failing action is reported through
			// HandleEventException and the exception never leaves the event handler.
			try
			{
				// Dispatch uses the button's position in tbTreeView.Buttons, not the button
				// object. Adding, removing or reordering buttons, separators included, shifts
				// every case below. The gaps at 4, 9, 12 and 15 to 18 are positions that have no
				// action here.
				switch (tbTreeView.Buttons.IndexOf(e.Button))
				{
					case 0:
						// Navigate first, then read CanGoBack, so the button image reflects the
						// history after the move.
						this.treeViewHandler.GoBack();
						// check if can go back to set the return button image
						if (this.treeViewHandler.CanGoBack())
							tbBack.ImageIndex = 24;
						else
							tbBack.ImageIndex = 26;
						// Back uses image 24 when more history exists and 26 when it does not.
						// AfterSelect uses the same pair, so both places must change together.
						break;

					case 1:
						this.treeViewHandler.GoForward();
						// check if can go forward to set the forward button image
						if (this.treeViewHandler.CanGoForward())
							tbForward.ImageIndex = 25;
						else
							tbForward.ImageIndex = 27;
						// Forward uses image 25 when more history exists and 27 when it does not,
						// matching AfterSelect.
						break;

					case 2:
						treeViewHandler.GoHome();
						break;

					// case for all the go to buttons
					case 3:
						// The target is chosen by the Go To button's current caption. Changing the
						// caption wording breaks the match, and a caption that matches none of
						// these prefixes does nothing.
						if (tbGoTo.Text.StartsWith("Go To Companies"))
						{
							this.ShowMetaDataFolder("Companies");
						}
						else if (tbGoTo.Text.StartsWith("Go To Contacts"))
						{
							this.ShowMetaDataFolder("Contacts");
						}
						else if (tbGoTo.Text.StartsWith("Go To News Sites"))
						{
							this.ShowMetaDataFolder("News Sites");
						}
						else if (tbGoTo.Text.StartsWith("Go To Groupings"))
						{
							this.ShowMetaDataFolder("Groupings");
						}
						else if (tbGoTo.Text.StartsWith("Go To Projects"))
						{
							this.ShowMetaDataFolder("Projects");
						}
						else if (tbGoTo.Text.StartsWith("Go To Scanned Content"))
						{
							this.ShowMetaDataFolder("Scanned Content");
						}
						else if (tbGoTo.Text.StartsWith("Go To Types"))
						{
							this.ShowMetaDataFolder("Types");
						}
						else if (tbGoTo.Text.StartsWith("Go To Web Sites"))
						{
							this.ShowMetaDataFolder("Web Sites");
						}
						else if (tbGoTo.Text.StartsWith("Go To Workspace"))
						{
							this.ShowMetaDataFolder("Workspace");
						}
						else if (tbGoTo.Text.StartsWith("Go To Today"))
						{
							// Today is reached through a tree path, not a metadata folder, so it
							// goes straight to GoToNode.
							this.treeViewHandler.GoToNode(@"Jalrolio\Calendar\Today");
						}
						break;

					// case for organize
					case 5:
						OpenCreateGroup();
						break;

					// case for show all
					case 6:
						ShowAll();
						break;

					// case for add to workspace
					case 7:
						AddToWorkspace();
						break;

					// case for web search
					case 8:
						// get the web search site from the preferences
						string webSearchSite = mdPref.GetPref("WEB SEARCH SITE", "www.google.com");
						// A null or blank preference opens nothing. Otherwise the stored text is
						// handed to the shell as it is.
						if (webSearchSite != null && webSearchSite.Trim().Length > 0)
						{
							// open the url
							System.Diagnostics.Process mySystemProcess = new System.Diagnostics.Process();
							
							// sets the process information
							System.Diagnostics.ProcessStartInfo mySystemProcessInfo = new System.Diagnostics.ProcessStartInfo();
							// With UseShellExecute and the "open" verb, the shell opens a bare
							// host name or URL in the default browser. Without the shell, Start
							// would try to run the text as an executable.
							mySystemProcessInfo.UseShellExecute = true;
							mySystemProcessInfo.Verb = "open";
							mySystemProcessInfo.FileName = webSearchSite;
							mySystemProcess.StartInfo = mySystemProcessInfo;
							mySystemProcess.Start();
						}
						break;

					// prepares for the users to organize the files
					case 10:
						// The button's Pushed state is negated before it is passed. This relies on
						// the state it has when the click arrives.
						SetTargetListView(! tbOrganize.Pushed);
						break;

					// toggles the google search list view
					case 11:
						SetGoogleListView(! tbGoogle.Pushed);
						break;

					// handles setting the screen to companies

					case 13:
						this.ShowMetaDataFolder("Companies");
						// Focus comes before Clear so that textBoxFilter_Enter can first remove
						// the placeholder text and set textBoxClear. Clear then leaves an empty
						// box.
						this.textBoxFilter.Focus();
						this.textBoxFilter.Clear();
						break;

					// handles setting the screen to contacts
					case 14:
						this.ShowMetaDataFolder("Contacts");
						this.textBoxFilter.Focus();
						this.textBoxFilter.Clear();
						break;

					// handles editing the selected search folder
					case 19:
						// The casts assume a node is selected and that it is an ExplorerNode. With
						// no selection, currentNode is null and the next line throws, which the
						// outer catch reports.
						ExplorerNode currentNode = (ExplorerNode)this.treeViewMain.SelectedNode;
						MetaDataFolder folder = new MetaDataFolder(currentNode.uniqueId, currentNode.Text, currentNode.nodeType, currentNode.indexId);

						MetaDataSearchFolderForm frmSearchFolder = new MetaDataSearchFolderForm(this.db, this.treeViewMain.ImageList, this.imageHandler, folder);
						// ShowDialog blocks until the edit form closes, so the refresh below sees
						// the edited folder. Dispose is needed because a form shown modally is not
						// disposed when it closes.
						frmSearchFolder.ShowDialog();
						frmSearchFolder.Dispose();
						// Resetting the state to NONE makes PopulateSubNodes rebuild the children
						// from the edited search definition.
						currentNode.currentState = ExplorerNode.NodeState.NONE;
						this.treeViewHandler.PopulateSubNodes(currentNode);
						break;

					// handles going to web service
					case 20:
						ExplorerNode currentWSNode = (ExplorerNode)this.treeViewMain.SelectedNode;
						this.ConsumeWebService(currentWSNode);
						break;

					// handles checking news sites
					case 21:
						System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
						if (this.rssWatcher != null)
						{
							// Only one check-news thread runs at a time. A click while the
							// previous check is still alive is ignored.
							if (this.holdingThread == null || ! this.holdingThread.IsAlive)
							{
								// CheckNewsSites runs on its own thread so the UI keeps
								// responding. Anything it does to controls has to come back
								// through the update callers.
								this.holdingThread = new System.Threading.Thread(new System.Threading.ThreadStart(rssWatcher.CheckNewsSites));
								this.holdingThread.Name = "Check News Thread";
								this.holdingThread.Start();
							}
						}
						// The wait cursor covers only the thread start, not the check itself,
						// because Start returns at once.
						System.Windows.Forms.Cursor.Current = Cursors.Default;
						break;
					// handles going to RSS feed search
					case 22:
						// A null or blank preference opens nothing. Otherwise the shell opens the
						// stored site in the default browser, as in case 8.
						string rssSearchSite = mdPref.GetPref("RSS FEEDS LOOKUP SITE", "www.completerss.com");
						if (rssSearchSite != null && rssSearchSite.Trim().Length > 0)
						{
							// open the url
							System.Diagnostics.Process mySystemProcess = new System.Diagnostics.Process();
							
							// sets the process information
							System.Diagnostics.ProcessStartInfo mySystemProcessInfo = new System.Diagnostics.ProcessStartInfo();
							mySystemProcessInfo.UseShellExecute = true;
							mySystemProcessInfo.Verb = "open";
							mySystemProcessInfo.FileName = rssSearchSite;
							mySystemProcess.StartInfo = mySystemProcessInfo;
							mySystemProcess.Start();
						}
						break;
					// handles going to Download Jalrolio page
					case 23:
						string downloadSite = "http://www.jalrolio.com/purchase.html";
						// Process.Start with a URL opens it through the shell in the default
						// browser.
						System.Diagnostics.Process.Start(downloadSite);
						break;
				}
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing menu button item", exc);
			}
		}

		/// <summary>
		/// Handles posting updates to the list view from the other classes (tree handler and list view handler
		/// classes).
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		public void ListViewUpdateCaller (object sender, UpdateCallerArgs e)
		{
			// create id list for string switch
			if (ListViewUpdateCaller_switchIdList == null)
			{
				// create the new switch id list
				Hashtable tempswitchIdList = new Hashtable(26, 0.5f);
				// Lazily built, shared across instances, and created on the first call. Unknown or
				// null commands are dropped further down, so a command string that is missing here
				// is silently ignored.
				tempswitchIdList.Add("SELECTNODE", 0);
				tempswitchIdList.Add("SELECTANDEXPANDNODE", 1);
				tempswitchIdList.Add("POPULATESUBNODES", 2);
				tempswitchIdList.Add("REFRESHNODE", 3);
				// MESSAGE has an id but no case in the switch below, so it currently has no effect
				// here.
				tempswitchIdList.Add("MESSAGE", 4);
				tempswitchIdList.Add("DISABLECHECKNEWS", 5);
				tempswitchIdList.Add("ENABLECHECKNEWS", 6);
				tempswitchIdList.Add("ENABLESENDMAIL", 7);
				tempswitchIdList.Add("DISABLESENDMAIL", 8);
				tempswitchIdList.Add("GETACTIVEVIRTUALFOLDERS", 9);
				tempswitchIdList.Add("GOTONODESHOWALL", 10);
				tempswitchIdList.Add("GETNODEFROMHANDLE", 11);
				// The reference is assigned only after the table is filled, so a reader never sees
				// a half-built table.
				ListViewUpdateCaller_switchIdList = tempswitchIdList;
			}

			try
			{
				if (e.UpdateCommand == null)
					return;

				// A Hashtable indexer returns null for a missing key, not an exception. That is
				// what lets the null test below skip unknown commands.
				object switchId = ListViewUpdateCaller_switchIdList[e.UpdateCommand];
				if (switchId == null)
					return;

				switch((int)switchId)
				{
					// case for selecting a specific node
					case 0:
						ExplorerNode selectedNode = (ExplorerNode)e.UpdateData;
						// loop through all parent nodes assuring they have at least one child connection and are expanded
						Stack s = new Stack();
						ExplorerNode en = selectedNode;
						while (en != null)
						{
							s.Push(en);
							if (en.Parent != null)
								en = (ExplorerNode)en.Parent;
							else
								en = null;
						}
						// Each pass takes two entries off the stack and expands only the second.
						// The test for more than one entry keeps the second pop from running on an
						// empty stack. For a chain Root > A > B > Node, the passes expand A and
						// then Node.
						while (s.Count > 1)
						{
							en = (ExplorerNode)s.Pop();
							en = (ExplorerNode)s.Pop();
							
							// A node is also expanded when it looks expanded but its first child
							// is not visible, so a stale expanded flag still gets refreshed.
							if (!en.IsExpanded || ((en.Nodes.Count > 0) && (!en.Nodes[0].IsVisible)))
								en.Expand();
						}
						// select the selected node
						treeViewHandler.SelectNode(selectedNode);
						break;
					
					// case for selecting and expanding a node
					case 1:
						ExplorerNode newNode = (ExplorerNode)e.UpdateData;
						// loop through all parent nodes assuring they have at least one child connection and are expanded
						Stack st = new Stack();
						ExplorerNode enew = newNode;
						while (enew != null)
						{
							st.Push(enew);
							if (enew.Parent != null)
								enew = (ExplorerNode)enew.Parent;
							else
								enew = null;
						}
						// Every entry, root included, is expanded in order from the root down.
						// Each parent is open before its child is expanded, so the target ends up
						// visible and expanded.
						while (st.Count > 0)
						{
							enew = (ExplorerNode)st.Pop();
							if (!enew.IsExpanded || ((enew.Nodes.Count > 0) && (!enew.Nodes[0].IsVisible)))
							{
								enew.Expand();
							}
						}
						// select the node
						treeViewHandler.SelectNode(newNode);
						break;
				
					// case for populating a tree node
					case 2:
						ExplorerNode nodeToPopulate = (ExplorerNode)e.UpdateData;
						treeViewHandler.PopulateSubNodes(nodeToPopulate);
						break;

					// case for refreshing a tree node
					case 3:
						ExplorerNode nodeToPopulateSelected = (ExplorerNode)e.UpdateData;
						// The tree is refreshed first. The list refreshes below may read the
						// node's updated children.
						this.treeViewHandler.Refresh(nodeToPopulateSelected);

						// check and see if node given is the same as target in the search hold window
						if (this.panelHold.Visible && sender != null)
						{
							ListViewHandler localListViewHandler = (ListViewHandler)sender;
							// The sender's list view handle tells which list raised the command.
							// The other list is refreshed only if it shows the same node.
							if (! localListViewHandler.CurrentListView.Handle.Equals(this.listViewHold.Handle) && this.listViewHandlerHold != null && this.listViewHandlerHold.CurrentNode != null)
							{
								// check and see if the current node that is set to the hold area is still alive
								if (this.listViewHandlerHold.CurrentNode.TreeView == null)
								{
									this.SetTargetListView(false);
									// This break leaves the switch, so no further refresh runs for
									// this command.
									break;
								}

								if (nodeToPopulateSelected.uniqueId.Equals((this.listViewHandlerHold.CurrentNode.uniqueId)))
								{
									this.listViewHandlerHold.Refresh(nodeToPopulateSelected, false);
								}
							}
							else if (localListViewHandler.CurrentListView.Handle.Equals(this.listViewHold.Handle) && this.listViewHandlerHold != null && this.listViewHandlerHold.CurrentNode != null && nodeToPopulateSelected.uniqueId.Equals((this.listViewHandler.CurrentNode.uniqueId)))
							{
								// When the hold list raised the command, the main list is
								// refreshed if it shows the same node.
								this.listViewHandler.Refresh(nodeToPopulateSelected, false);
							}
						}
						break;

					// case for stopping the news site checks
					case 5:
						// Assumes rssWatcher was created. A null watcher throws here and is
						// reported by the catch.
						this.rssWatcher.Stop();
						break;

					// case for starting the news site checks
					case 6:
						this.rssWatcher.Start();
						break;

					// case for enabling menu item email
					case 7:
						this.menuItemSendMail.Enabled = true;
						break;

					// case for disabling menu item email
					case 8:
						this.menuItemSendMail.Enabled = false;
						break;

					// case for getting the active virtual folders
					case 9:
						// Writing into e.UpdateData is how the result goes back to the caller. The
						// caller reads it after the event returns, so the handler must run
						// synchronously.
						e.UpdateData = this.treeViewHandler.ActiveVirtualFolders;
						break;

					// case for going to a node in the tree view and showing all
					case 10:
						String theNodeUniqueId = (string) e.UpdateData;
						// A null id ends the command without navigating.
						if (theNodeUniqueId == null)
							break;
						this.treeViewHandler.GoToNode(theNodeUniqueId);
						// ShowAll runs after GoToNode so it applies to the node that was just
						// selected.
						this.ShowAll();
						break;

					// case for getting a tree node from handle
					case 11:
						// This is an unboxing cast. UpdateData must hold a boxed IntPtr, or the
						// cast throws.
						IntPtr theIntPtr = (IntPtr)e.UpdateData;
						TreeNode tn = null;
						// A handle that does not belong to treeViewMain is treated as "no node".
						// The caller receives null, not an error.
						try
						{
							tn = TreeNode.FromHandle(this.treeViewMain, theIntPtr);
						}
						catch
						{
							tn = null;
						}
						// The found node, or null, goes back to the caller through the event args.
						e.UpdateData = tn;
						break;
				}
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error triggering ListViewUpdateCaller", exc);
			}
		}
	
		/// <summary>
		/// Handles the key down event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try
			{
				// Every list view event below is forwarded to its handler inside a try. Its
				// exception is reported through HandleEventException and does not propagate out of
				// the WinForms event.
				listViewHandler.KeyDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view key down event", exc);
			}
		}
		
		/// <summary>
		/// Handles the column click event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			try
			{
				listViewHandler.ColumnClick(sender, e); 
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view column click event", exc);			
			}
		}

		/// <summary>
		/// Handles the mouse down event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				listViewHandler.MouseDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse down event", exc);
			}
		}

		/// <summary>
		/// Handles the mouse up event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				listViewHandler.MouseUp(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse up event", exc);
			}
		}

		/// <summary>
		/// Handles the drag drop event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandler.DragDrop(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag drop event", exc);
			}
		}
			
		/// <summary>
		/// Handles the drag enter event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandler.DragEnter(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag enter event", exc);
			}
		}

		/// <summary>
		/// Handles the drag leave event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_DragLeave(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.DragLeave(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag leave event", exc);
			}
		}

		/// <summary>
		/// Handles the drag over event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandler.DragOver(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag over event", exc);
			}
		}

		/// <summary>
		/// Handles the double click event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.DoubleClick(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view mouse up event", exc);
			}
		}

		/// <summary>
		/// Handles the item drag event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			try
			{
				listViewHandler.ItemDrag(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view item drag event", exc);
			}
		}
		
		/// <summary>
		/// Handles the item activate event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_ItemActivate(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.ItemActivate(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view item activate event", exc);
			}
		}

		/// <summary>
		/// Handles the selected index changed for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.SelectedIndexChanged(sender, e);
				// The status text reads like "12 Items; 3 Selected". The count is taken after the
				// handler runs so it reflects the new selection.
				this.statusBar1.Panels[0].Text = this.listViewMain.Items.Count + " Items; " + this.listViewMain.SelectedItems.Count + " Selected";
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view selected index changed event", exc);
			}
		}

		/// <summary>
		/// Handles the click event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_Click(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.Click(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view click event", exc);
			}
		}

		/// <summary>
		/// Handles the mouse hover event for the list view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewMain_MouseHover(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandler.MouseHover(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse hover event", exc);
			}
		}

		/// <summary>
		/// Handles the key down event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try
			{
				// The hold list events mirror the main list events but go to listViewHandlerHold,
				// which may be null while the hold panel has never been set up. In that case the
				// call throws and is reported.
				listViewHandlerHold.KeyDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view key down event", exc);
			}
		}
		
		/// <summary>
		/// Handles the column click event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			try
			{
				listViewHandlerHold.ColumnClick(sender, e); 
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view column click event", exc);			
			}
		}

		/// <summary>
		/// Handles the mouse down event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
			{
			try
			{
				listViewHandlerHold.MouseDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse down event", exc);
			}
		}

		/// <summary>
		/// Handles the mouse up event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				listViewHandlerHold.MouseUp(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse up event", exc);
			}
		}

		/// <summary>
		/// Handles the drag drop event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandlerHold.DragDrop(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag drop event", exc);
			}
		}
			
		/// <summary>
		/// Handles the drag enter event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandlerHold.DragEnter(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag enter event", exc);
			}
		}

		/// <summary>
		/// Handles the drag leave event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_DragLeave(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.DragLeave(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag leave event", exc);
			}
		}

		/// <summary>
		/// Handles the drag over event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				listViewHandlerHold.DragOver(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view drag over event", exc);
			}
		}

		/// <summary>
		/// Handles the double click event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.DoubleClick(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view list view mouse up event", exc);
			}
		}

		/// <summary>
		/// Handles the item drag event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			try
			{
				listViewHandlerHold.ItemDrag(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view item drag event", exc);
			}
		}
		
		/// <summary>
		/// Handles the item activate event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_ItemActivate(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.ItemActivate(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view item activate event", exc);
			}
		}

		/// <summary>
		/// Handles the selected index changed for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.SelectedIndexChanged(sender, e);
				// The status bar shows the counts of whichever list raised the last selection
				// change, here the hold list.
				this.statusBar1.Panels[0].Text = this.listViewHold.Items.Count + " Items; " + this.listViewHold.SelectedItems.Count + " Selected";
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view selected index changed event", exc);
			}
		}

		/// <summary>
		/// Handles the click event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_Click(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.Click(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view click event", exc);
			}
		}

		/// <summary>
		/// Handles the mouse hover event for the list view hold.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void listViewHold_MouseHover(object sender, System.EventArgs e)
		{
			try
			{
				listViewHandlerHold.MouseHover(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing list view mouse hover event", exc);
			}
		}

		/// <summary>
		/// Handles posting updates to the tree view from the other classes (list handler class).
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		public void TreeViewUpdateCaller (object sender, TreeViewDataHandler.UpdateCallerArgs e)
		{
			// create id list for string switch
			if (TreeViewUpdateCaller_switchIdList == null)
			{
				// create the new switch id list
				System.Collections.Hashtable tempswitchIdList = new Hashtable(20, 0.5f);
				// This is a separate table from the list view caller's, and the same command name
				// can map to different ids. MESSAGE is 4 there and 9 here.
				tempswitchIdList.Add("UPDATEBEFOREPOPULATE", 0);
				tempswitchIdList.Add("UPDATEAFTERSELECT", 1);
				tempswitchIdList.Add("GETDRAGLISTVIEWITEMS", 2);
				tempswitchIdList.Add("GETCURRENTLISTVIEWNODE", 3);
				tempswitchIdList.Add("REMOVELISTVIEWITEM", 4);
				tempswitchIdList.Add("REMOVETREENODEITEM", 5);
				tempswitchIdList.Add("DRAGREFRESH", 6);
				tempswitchIdList.Add("ENABLESENDMAIL", 7);
				tempswitchIdList.Add("DISABLESENDMAIL", 8);
				// MESSAGE has an id but no case in the switch below, so it currently has no effect
				// here.
				tempswitchIdList.Add("MESSAGE", 9);
				TreeViewUpdateCaller_switchIdList = tempswitchIdList;
			}

			try
			{
				ExplorerNode theNode = null;

				if (e.UpdateCommand == null)
					return;

				object switchId = TreeViewUpdateCaller_switchIdList[e.UpdateCommand];
				if (switchId == null)
					return;

				switch((int)switchId)
				{
					// case for setting node information before being populated
					case 0:
						theNode = (ExplorerNode) e.UpdateData;
						// Back image 1 is used for nodes in the DIRECTORIES or NONE state, and
						// image 0 for every other state.
						if (theNode.currentState == ExplorerNode.NodeState.DIRECTORIES || theNode.currentState== ExplorerNode.NodeState.NONE)
							this.tbBack.ImageIndex = 1;
						else
							this.tbBack.ImageIndex = 0;
						break;

					// case for setting node information after being selected
					case 1:
						theNode = (ExplorerNode) e.UpdateData;
						// set the show all button to pushed if node is from a virtual folder and all nodes are not
						// currently populated
						if (theNode.allFilesAdded)
						{
							// GetName returns the enum member name for nodeType. Date and day
							// folder types are recognised by the "MDDate_" prefix or the "_Day"
							// suffix.
							string typeName = Enum.GetName(typeof(MetaDataServices.MetaDataFolderType), theNode.nodeType);
							if (typeName.EndsWith("_Day") || typeName.StartsWith("MDDate_"))
							{
								// Date and day folders never show Show All as pushed, even when
								// all their files are added.
								tbShowAll.Pushed = false;
							}
							else if (theNode.Nodes.Count > 0)
							{
								this.tbShowAll.Enabled = true;
								this.tbShowAll.Pushed = true;
							}
						}
						else
						{
							this.tbShowAll.Enabled = true;
							this.tbShowAll.Pushed = false;
						}
						
						// set the node image then add the node to the title bar
						try
						{
							// A bad image index must not stop the list from loading, so the
							// failure is only logged and the steps below continue.
							this.pbMain.Image = this.smallImageList.Images[theNode.ImageIndex];
						}
						catch (System.Exception imageExc)
						{
							MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error setting picture box image from image list", imageExc);
						}

						// set the text on the listview header title box
						this.labelListViewMain.Text = theNode.Text;
						// set the listviewhandler objects
						AssignListViewHandler(theNode);
						// The handler is assigned for the node before Refresh, so the refresh goes
						// through the handler suited to this node.
						this.listViewHandler.Refresh(theNode, theNode.allFilesAdded);

						// The hold list is refreshed only when it is visible and shows the same
						// indexId. The hold list always refreshes with false, never the node's
						// allFilesAdded.
						if (this.listViewHandlerHold != null && this.listViewHandlerHold.CurrentNode != null && this.listViewHandlerHold.CurrentNode.indexId.Equals(theNode.indexId) && this.panelHold.Visible)
						{
							this.listViewHandlerHold.Refresh(theNode, false);
						}

						this.statusBar1.Panels[0].Text = this.listViewMain.Items.Count + " Items; " + this.listViewMain.SelectedItems.Count + " Selected";
						
						// The filter list is rebuilt after the list refresh so it matches the new
						// contents.
						this.RefreshFilterList();

						break;

					// case for getting the selected items when the drag and drop starts
					case 2:
						// The result goes back through e.UpdateData for the tree handler to use as
						// drag data.
						e.UpdateData = this.listViewHandler.GetSelectedItems();
						break;

					// case for getting the current list view node (review, rename dupes, etc.)
					case 3:
						e.UpdateData = this.listViewHandler.CurrentNode;
						break;

					// case for removing the node in the list view after it has been deleted from the db
					case 4:
						ListViewItem theListViewItem = (ListViewItem)e.UpdateData;
						this.listViewHandler.RemoveListViewItem(theListViewItem);
						break;

					// case for removing the note in the tree view if no files are left over from the db
					case 5:
						ExplorerNode theTreeNode = (ExplorerNode) e.UpdateData;
						// After a tree node is removed, a hold panel that still targets it is
						// closed, so it never shows a deleted node.
						this.listViewHandler.RemoveTreeNodeItem(theTreeNode);

						// if search folder pane is visible then reset it
						if (this.panelHold.Visible && this.listViewHandlerHold != null && this.listViewHandlerHold.CurrentNode != null && theTreeNode.uniqueId.Equals(this.listViewHandlerHold.CurrentNode.uniqueId))
						{
							this.SetTargetListView(false);
						}
						break;

					// case for redrawing the list view node if drag and drop was completed
					case 6:
						ExplorerNode redrawNode = (ExplorerNode) e.UpdateData;
						// If the dropped-on node is the one in the main list, that list is
						// refreshed. Otherwise the main list is re-pointed at the tree selection
						// if it differs.
						if (this.listViewHandler.CurrentNode != null && redrawNode.uniqueId.Equals(this.listViewHandler.CurrentNode.uniqueId))
						{
							// update the list view held by this object
							this.listViewHandler.Refresh(this.listViewHandler.CurrentNode, this.listViewHandler.CurrentNode.allFilesAdded);
						}
						else
						{
							// Assumes a tree node is selected and that the main list has a current
							// node. Either null throws and is reported by the catch.
							ExplorerNode selectedNode = (ExplorerNode) this.treeViewMain.SelectedNode;
							if (! selectedNode.uniqueId.Equals((this.listViewHandler.CurrentNode.uniqueId)))
							{
								// update the current list view (the one not held in this object)
								this.listViewHandler.Refresh(selectedNode, selectedNode.allFilesAdded);
							}
						}

						// check and see if node given is the same as target in the search hold window
						if (this.panelHold.Visible && this.listViewHandlerHold != null)
						{
							// The hold list refreshes for its own node, closes if its node left
							// the tree, and otherwise follows the tree selection when that
							// differs.
							if (this.listViewHandlerHold.CurrentNode != null && redrawNode.uniqueId.Equals((this.listViewHandlerHold.CurrentNode.uniqueId)))
							{
								this.listViewHandlerHold.Refresh(this.listViewHandlerHold.CurrentNode, false);
							}
							else if (this.listViewHandlerHold.CurrentNode != null && this.listViewHandlerHold.CurrentNode.TreeView == null)
							{
								this.SetTargetListView(false);
							}
							else if (this.treeViewMain.SelectedNode != null && this.listViewHandlerHold != null && this.listViewHandlerHold.CurrentNode != null)
							{
								ExplorerNode selectedNode = (ExplorerNode) this.treeViewMain.SelectedNode;
								if (! selectedNode.uniqueId.Equals(listViewHandlerHold.CurrentNode.uniqueId))
								{
									this.listViewHandlerHold.Refresh(selectedNode, false);
								}
							}
						}
						break;

					// case for enabling menu item email
					case 7:
						this.menuItemSendMail.Enabled = true;
						break;

					// case for disabling menu item email
					case 8:
						this.menuItemSendMail.Enabled = false;
						break;
				}
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error triggering TreeViewUpdateCaller", exc);
			}
		}

		/// <summary>
		/// Handles the mouse down event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				this.contextMenuPos = new Point(e.X, e.Y);
				this.treeViewHandler.MouseDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view mouse down event", exc);
			}
		}
		
		/// <summary>
		/// Handles the drag over event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				this.treeViewHandler.DragOver(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view drag over event", exc);
			}
		}

		/// <summary>
		/// Handles the after select event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			try
			{
				// The handler updates the selection and history first. The CanGoBack and
				// CanGoForward checks below read that updated history.
				this.treeViewHandler.AfterSelect(sender, e);

				// check if can go back to set the return button image
				if (this.treeViewHandler.CanGoBack())
					tbBack.ImageIndex = 24;
				else
					tbBack.ImageIndex = 26;

				// check if can go forward to set the forward button image
				if (this.treeViewHandler.CanGoForward())
					tbForward.ImageIndex = 25;
				else
					tbForward.ImageIndex = 27;
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view after select event", exc);
			}
		}

		/// <summary>
		/// Handles the before select event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_BeforeSelect(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				this.treeViewHandler.BeforeSelect(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view before select event", exc);
			}
		}
		
		/// <summary>
		/// Handles the before expand event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				this.treeViewHandler.BeforeExpand(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view before expand event", exc);
			}
		}
		
		/// <summary>
		/// Handles the drag enter event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				// The modifier and mouse-button state is saved at drag entry. Code elsewhere in
				// the form reads dragKeyState.
				this.dragKeyState = e.KeyState;
				this.treeViewHandler.DragEnter(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view drag enter event", exc);
			}
		}
			
		/// <summary>
		/// Handles the item drag event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			try
			{
				this.treeViewHandler.ItemDrag(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view item drag event", exc);
			}
		}

		/// <summary>
		/// Handles the drag leave event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_DragLeave(object sender, System.EventArgs e)
		{
			try
			{
				this.treeViewHandler.DragLeave(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view drag leave event", exc);
			}
		}

		/// <summary>
		/// Handles the drag drop event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				// a right-button drag asks Copy Here / Move Here first
				if ((this.dragKeyState & 2) == 2)
				{
					// the drag ends here: the menu's command does the drop
					this.treeViewHandler.DragLeave(sender, e);
					this.dragDropArgs = e;
					this.rightButtonDragMenu.Show(this.treeViewMain, this.treeViewMain.PointToClient(new Point(e.X, e.Y)));
				}
				else
				this.treeViewHandler.DragDrop(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view drag drop event", exc);
			}
		}

		/// <summary>
		/// Handles the give feedback event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
		{
			try
			{
				this.treeViewHandler.GiveFeedback(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing tree view give feedback event", exc);
			}
		}
		
		/// <summary>
		/// Handles the after label text change event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			try
			{
				this.treeViewHandler.AfterLabelEdit(sender, e);
			}	
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing after label change event", exc);
			}
		}
			
		/// <summary>
		/// Handles the key down event for the tree view.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void treeViewMain_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try
			{
				this.treeViewHandler.KeyDown(sender, e);
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing key down event", exc);
			}
		}

		/// <summary>
		/// Handles the Text Changed event for the main google search box.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void textBoxGoogleFilter_TextChanged(object sender, System.EventArgs e)
		{
			// filter the results in the datagrid
			try
			{
				FilterGoogleResults();
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error filtering google desktop data grid", exc);
	}
		}

		/// <summary>
		/// Handles the Text Changed event for the main search box.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void textBoxFilter_TextChanged(object sender, System.EventArgs e)
		{
			// filter the results in the listview
			try
			{
				// The placeholder text never filters. The TextChanged raised by the Clear in
				// textBoxFilter_Enter is skipped through textBoxClear, and text that equals the
				// active filter does not re-filter.
				if (this.textBoxFilter.Text != "<Type search text here>" && ! textBoxClear && ! this.textBoxFilter.Text.Equals(this.listViewHandler.ActiveFilterText))
				{
					// check to see if a filter was set
					if ((this.textBoxFilter.Text != null && this.textBoxFilter.Text.Trim().Length > 0) || (this.listViewHandler.ActiveFilterText != null && this.listViewHandler.ActiveFilterText.Trim().Length > 0))
					{
						Cursor.Current = Cursors.WaitCursor;
						this.listViewHandler.ActiveFilter(this.textBoxFilter.Text);
						
						// clear the selected items
						this.listViewMain.SelectedItems.Clear();
						// The selection is cleared after filtering so the counts describe only
						// visible items.
						this.statusBar1.Panels[0].Text = this.listViewMain.Items.Count + " Items; " + this.listViewMain.SelectedItems.Count + " Selected";

						Cursor.Current = Cursors.Default;

						// check and see if there is any filter text
						if (this.textBoxFilter.Text.Trim().Length > 0)
						{
							// The label is bold while filter text is present.
							this.labelFindbox.Font = new Font(this.labelFindbox.Font, FontStyle.Bold);
						}
						else
						{
							// Building the font from name and size only gives the regular style,
							// which removes the bold.
							this.labelFindbox.Font = new Font(this.labelFindbox.Font.Name, this.labelFindbox.Font.Size);
						}
					}
				}
				else
				{
					// The flag is consumed by the one TextChanged it was set to suppress, so later
					// typing filters normally.
					if (this.textBoxClear)
						this.textBoxClear = false;

				}
	}
			catch (System.Exception exc)
	{
				// report the exception
				HandleEventException("Error filtering list view items", exc);
			}
		}
		
		/// <summary>
		/// When the box is entered while it shows the placeholder, the placeholder is removed
		/// without triggering a filter.
		/// </summary>
		private void textBoxFilter_Enter(object sender, System.EventArgs e)
		{
			try
			{
				if (this.textBoxFilter.Text == "<Type search text here>")
				{
					// The flag is set before Clear because Clear raises TextChanged synchronously,
					// and that handler must already see the flag.
					this.textBoxClear = true;
					this.textBoxFilter.Clear();
				}
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error entering text box filter", exc);
			}
			}

		/// <summary>
		/// Handles the Key Down event for the main google search box.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">The event data.</param>
		private void textBoxGoogle_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
			{
			try
			{
				// Enter in the search box runs the same code as clicking the search button.
				if (e.KeyCode == Keys.Enter)
				{
					this.buttonGoogleSearch_Click(this, System.EventArgs.Empty);
				}
			}
			catch (System.Exception exc)
			{
				// report the exception
				HandleEventException("Error processing textBoxGoogle keydown", exc);
			}
		}
	}
}
