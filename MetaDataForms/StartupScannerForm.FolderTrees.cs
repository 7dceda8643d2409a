/*
 * Runs a scanner wizard's two folder pickers and starts the scan. The mail tree (tvcOutlook,
 * filled from outlookConn) and the disk tree (tvcDisks: Desktop, My Documents, Favorites and fixed
 * drives) load lazily: a "$CHILD$" placeholder child marks a node whose children are not loaded
 * yet, and the expand handlers swap it for real nodes. The check handlers keep checkedNodesOutlook
 * and checkedNodesDisk, keyed by node FullPath, in step with the check marks. The saved
 * directoryList and outlookFolderList bring back folders from earlier runs, shown blue and kept
 * checked in add-data mode. getfolderlist_disk and GetFileScannerTree turn the checked disk nodes
 * into scanner input, and buttonScan_Click starts one thread per chosen source plus a timer that
 * tracks them.
 */
namespace MetaDataForms
{
	#region Using directives

	using System;
	using System.Drawing;
	using System.Collections;
	using System.Windows.Forms;
	using System.Resources;
	using System.IO;
	using Microsoft.Win32;
	using System.Timers;
	using System.Data;
	
	using MetaDataServices;
	using MetaDataExceptionManagement;
	using OutlookLibraries;
	using GoogleSearchLibraries;
	using MetaDataControls;
	using Win32Library;
	using RssScannerLibraries;
	using OutlookScannerLibraries;
	using ActDatabaseLibraries;
	#endregion

	#region StartupScannerForm class

	public partial class StartupScannerForm : System.Windows.Forms.Form
	{
		#region OnClick event handlers
		/// <summary>
		/// Snapshots the choices, locks the wizard's navigation, stops listeners, optionally clears
		/// old data, builds a new MetaDataManager, starts a thread for each checked source and then
		/// the timer. A failure partway goes to HandleErrorExceptions and leaves the steps already
		/// taken in place, such as the disabled buttons.
		/// </summary>
		private void buttonScan_Click(object sender, System.EventArgs e)
		{

			try
			{
				mdPref.SetPref("DEMO MODE", this.checkBoxDemo.Checked);
				// The pre* fields keep the user's choices as they were, because the boxes are
				// changed below: Clear is unticked and chosen sources turn Indeterminate.
				this.preClear = this.checkBoxClear.Checked;
				this.preAct = this.checkBoxAct.Checked;
				this.preOutlook = this.checkBoxOutlook.Checked;
				this.preFile = this.checkBoxFiles.Checked;
				this.preVia = this.checkBoxFolders.Checked;
				this.buttonNext.Enabled = false;
				this.buttonBack.Enabled = false;
				this.AcceptButton = this.buttonClose;
				
				MetaUtilityLibrary.stopListeners();
				
				this.buttonNext.Text = "Scan";
				// From here on a user click cycles each of these boxes through three states.
				this.checkBoxClear.ThreeState = true;
				this.checkBoxAct.ThreeState = true;
				this.checkBoxOutlook.ThreeState = true;
				this.checkBoxFiles.ThreeState = true;
				this.checkBoxFolders.ThreeState = true;
				// Clearing runs on this thread and finishes before any scan thread is created. The
				// box is then unticked, so a later click does not clear again unless it is ticked
				// again.
				if(this.checkBoxClear.Checked)
				{
					this.label_OverallStatus.Text = "Removing old data...";
					this.clearTables();
					this.checkBoxClear.Checked = false;
					this.label_OverallStatus.Text = "";
				}
				if(this.checkBoxSlowCPU.Checked)
				{
					db.QueryTimeout = 500;
				}
				// A new manager is made on each click, after the timeout above, so it gets db with
				// that setting already applied.
				dataMgr = new MetaDataManager(db, ruleServer);
				dataMgr.QueryDatabaseForData = this.queryData;
				if(this.queryData)
				{
					dataMgr.InsertBatchSize = 0;
				}
				// The saved folder lists are replaced by empty tables in clear mode or on a rerun,
				// before any scan thread is created.
				if(this.radioButtonClear.Checked || this.rerun)
				{
					this.directoryList = new Hashtable(100);
					this.outlookFolderList = new Hashtable(100);
				}
				// A thread starts only for a box in the Checked state. The mail source also needs
				// outlookInstalled.
				if(this.checkBoxAct.CheckState == System.Windows.Forms.CheckState.Checked)
					this.CreateACTScanningThread();
				if(this.outlookInstalled && this.checkBoxOutlook.CheckState == System.Windows.Forms.CheckState.Checked)
					this.CreateOutlookScanningThread();
				if(this.checkBoxFiles.CheckState == System.Windows.Forms.CheckState.Checked)
					this.CreateFileScanningThread();
				if(this.checkBoxFolders.CheckState == System.Windows.Forms.CheckState.Checked)
					this.CreateMetaDataScanningThread();
				// Each chosen phase waits for the timer, to which Indeterminate means pending.
				foreach(CheckBox phase in new CheckBox[] {this.checkBoxAct, this.checkBoxOutlook, this.checkBoxFiles, this.checkBoxFolders})
					if(phase.CheckState == System.Windows.Forms.CheckState.Checked)
						phase.CheckState = System.Windows.Forms.CheckState.Indeterminate;
				
				// The timer's ticks run on the wizard's own thread, as the state machine changes its
				// controls.
				this.scantimer = new System.Timers.Timer(500);
				this.scantimer.SynchronizingObject = this;
				this.scantimer.Elapsed += new ElapsedEventHandler(this.scantimer_Elapsed);
				this.scantimer.Start();
				// The start time is taken after the timer is running.
				this.scanStart = System.DateTime.Now;
				this.labelStartTime.Text = this.scanStart.ToString();
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error scanning objects", ex);
			}
		}

		private void buttonActfile_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.openFileActDB.ShowDialog();
				// The dialog's result is not read here. The check uses whatever tb_FileName holds,
				// so checkBoxAct follows that text even when the dialog is cancelled.
				this.checkActFile(tb_FileName.Text);
			}
			catch (Exception ex)
			{
				this.HandleErrorExceptions("Error opening dialog to browse for ACT! database: " + ex.Message, ex);
			}
		}
		#endregion
		#region Methods
		//checks the filename to see if it exists
		private void checkActFile(string actFile)
		{
			// FileInfo throws for a null, empty or malformed path. The catch logs it and throws it
			// back to the caller's handler. An existing file ticks checkBoxAct, and any other path
			// unticks it.
			FileInfo fi = null;
			try
			{
				fi = new FileInfo(actFile);
				//test to see if the file exists
				if (fi.Exists)
				{
					this.checkBoxAct.CheckState = CheckState.Checked;
				}
				else
				{
					this.checkBoxAct.CheckState = CheckState.Unchecked;
				}
				
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Selected Act! file does not exist", ex);
				throw ex;
			}
			
			return;
		}
		//Gets the name of the current Act! file based on the last Act! file 
		//that was opened
		private void getCurrentActFile()
		{
			// Reads the current user's registry value "Last DB Name". If the key or the value is
			// missing, tb_FileName and checkBoxAct are left unchanged.
			RegistryKey rk1 = null;
			RegistryKey rk2 = null;
			string fn = null;
			try
			{
				//Get registry value for the last Act! database opened
				rk1 = Registry.CurrentUser;
				rk2 = rk1.OpenSubKey(@"Software\Symantec\ACT!\Database");
				fn = null;
				if(rk2 != null)
				{
					if(rk2.GetValue("Last DB Name") != null)
					{
						object val = rk2.GetValue("Last DB Name");
						if(val != null)
						{
							fn = val.ToString();
						}
					}
				}
				//If there is a name that was returned beyond null,
				//set the Act! file field
				if(fn != null)
				{
					this.tb_FileName.Text = fn;
					//checks to see if the file exists
					if((tb_FileName.Text != null) && tb_FileName.Text != "")
					{
						// The box is ticked only if the saved name still points to an existing
						// file.
						checkActFile(tb_FileName.Text);
					}
				}
			}
			catch(Exception ex1)
			{
				ExceptionHandler.HandleMethodException("Error getting current Act! file name",ex1);
				throw ex1;
			}
		}
		
		#endregion
		#region tree view methods

		/// <summary>
		/// Loads the children of the node being expanded. PopulateSubNodes_outlook does nothing
		/// when they are already loaded.
		/// </summary>
		private void tvcOutlook_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				OutlookScannerFormNode nodeExpanding = (OutlookScannerFormNode)e.Node;
				PopulateSubNodes_outlook(nodeExpanding);
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error issuing before expand", ex);
			}
		}

		private void tvcOutlook_BeforeCheck(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				// In add-data mode a blue checked node, a folder restored from the saved list,
				// cannot be unchecked, so the change is cancelled. Any other node changes
				// normally.
				TreeNode node = (TreeNode)e.Node;

				if (this.radioButtonAddData.Checked)
				{
					if(node.ForeColor.Equals(Color.Blue) && node.Checked)
						e.Cancel = true;
				}
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error processing outlook treeview before check", ex);
			}
			return;
		}

		private void tvcOutlook_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			try
			{
				// Keeps checkedNodesOutlook in step with one node's new check state.
				this.checkBoxOutlook.Refresh();
				//this if statement exists to prevent search errors from an artifact generated in
				// the population of the treeview
				if(!e.Node.Text.Equals("$CHILD$"))
				{
					// Placeholders are plain TreeNode objects, and the text test above keeps this
					// cast away from them.
					OutlookScannerFormNode outlookNode = (OutlookScannerFormNode)e.Node;

					if(!this.checkedNodesOutlook.Contains(outlookNode.FullPath) && outlookNode.Checked)
					{
						this.checkedNodesOutlook.Add(outlookNode.FullPath, outlookNode);
					}
					else if(this.checkedNodesOutlook.Contains(outlookNode.FullPath) && !outlookNode.Checked)
					{
						this.checkedNodesOutlook.Remove(outlookNode.FullPath);
					}
					// Only checking cascades, so unchecking a folder leaves its loaded children as
					// they are. Each child set in CheckSubNodes raises this handler again, so the
					// cascade walks every loaded level.
					if(outlookNode.Checked)
						this.CheckSubNodes(outlookNode);
				}
				// The hint label shows whenever no mail folder is checked, including after the
				// user unchecks the last one.
				if(this.checkedNodesOutlook.Count == 0)
					this.labelOutlookAutoSelectFailed.Show();
				else
					this.labelOutlookAutoSelectFailed.Hide();
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error adding checked item to array", ex);
			}
			return;
		}

		private void tvcDisks_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				// Loads the disk node's children from the file system on first expansion.
				DiskNode nodeExpanding = (DiskNode)e.Node;
				PopulateSubNodes_disk(nodeExpanding);
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error issuing before expand", ex);
			}
		}

		private void tvcDisks_BeforeCheck(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			try
			{
				// Same rule as the mail tree: in add-data mode a blue, checked saved folder cannot
				// be unchecked.
				TreeNode node = (TreeNode)e.Node;
				if (this.radioButtonAddData.Checked)
				{
					if(node.ForeColor.Equals(Color.Blue) && node.Checked)
						e.Cancel = true;
				}
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error before check on disk tree view", ex);
			}
			return;
		}

		private void tvcDisks_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			try
			{
				this.checkBoxFiles.Refresh();
				//this if statement exists to prevent search errors from an artifact generated in
				// the population of the treeview
				if(!e.Node.Text.Equals("$CHILD$"))
				{
					DiskNode diskNode = (DiskNode)e.Node;
					// Keys are the tree FullPath, so a drive node labelled "C:" gives keys like
					// "C:\Data". trimSpecialFolders relies on this form.
					if(!this.checkedNodesDisk.Contains(diskNode.FullPath) && diskNode.Checked)
					{
						this.checkedNodesDisk.Add(diskNode.FullPath, diskNode);
					}
					else if(this.checkedNodesDisk.Contains(diskNode.FullPath) && !diskNode.Checked)
					{
						this.checkedNodesDisk.Remove(diskNode.FullPath);
					}
					// Checking cascades to the loaded children through CheckSubNodes_Disks, and
					// each child raises this handler in turn. Unchecking does not cascade.
					if(diskNode.Checked)
						this.CheckSubNodes_Disks(diskNode);
				}
				if(this.checkedNodesDisk.Count == 0)
					this.labelFileAutoSelectFailed.Show();
				else
					this.labelFileAutoSelectFailed.Hide();
			}
			catch(Exception ex)
			{
				this.HandleErrorExceptions("Error adding checked item to array", ex);
			}
			return;
		}
		#endregion
		#region PopulateTreeView
		//This method fills the TreeView named tvcOutlook with Outlook folder information.
		private void PopulateTreeView()
		{
			try
			{
				
				// The connection is opened only when it is not open yet.
				if(!outlookConn.IsOpen())
				{
					outlookConn.Open();
				}

				// The tree is cleared first, so filling it again does not duplicate the top-level
				// folders.
				tvcOutlook.Nodes.Clear();

				OutlookFolderInfo[] folderlist = outlookConn.GetFolderNameList();

				foreach(OutlookFolderInfo aFolder in folderlist)
				{
					OutlookScannerFormNode node = CreateNode(aFolder);
					// The node joins the tree before any Checked is set, so the AfterCheck handler
					// fires and records it in checkedNodesOutlook.
					tvcOutlook.Nodes.Add(node);

					if(this.rerun || this.radioButtonAddData.Checked)
					{
						//in rerun mode or in add data mode, folders from the old list are checked again;
						// in add data mode they are shown in blue.
						if(this.outlookFolderList != null && this.outlookFolderList.Contains(node.EntryID))
						{
							if(!rerun)
								node.ForeColor = Color.Blue;
							node.Checked = true;
							// A restored folder skips the auto-select test below.
							continue;
						}
					}
					//checks the folder node in outlook if it is a single container
					//and the mode is clear and simple scan
					if(this.radioButtonSimplescan.Checked && this.radioButtonClear.Checked && folderlist.Length == 1)
					{
						// Auto-select needs simple scan, clear mode and exactly one top-level
						// folder. Example: a profile with two top-level folders gets nothing
						// checked here.
						node.Checked = true;
						this.checkBoxOutlook.CheckState = CheckState.Checked;
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error populating the Outlook list view with the list of OutlookFolder", ex);
				throw ex;
			}
		}
		//This method fills the TreeView named tvcDisks with the special folders and the fixed drives
		//on the User's machine
		private void PopulateTreeView_Disks(bool autoselect)
		{
			try
			{
				string desktopPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop);
				// The node is built even when the path is missing, because the drive loop below
				// compares drive paths with its EntryID.
				DiskNode desktopNode = new DiskNode("Desktop", desktopPath, desktopPath, true, false);
				DirectoryInfo dir = null;
				// A special folder that this machine lacks (on Linux Favorites has no path) is left out.
				if (Directory.Exists(desktopPath)) {
				this.tvcDisks.Nodes.Add(desktopNode);
				desktopNode.ImageIndex = this.sysImageList.IconIndex(desktopPath, true);
				desktopNode.SelectedImageIndex = desktopNode.ImageIndex;
				dir = new DirectoryInfo(desktopPath);
				if (dir.GetDirectories().GetLength(0) > 0)
				{
					// The "$CHILD$" child only marks the node as expandable. PopulateSubNodes_disk
					// replaces it on expansion.
					desktopNode.Nodes.Add(new TreeNode("$CHILD$"));
				}
				}
				if (Directory.Exists(desktopPath)) {
				if (autoselect)
				{
					// Checking a node already in the tree raises tvcDisks_AfterCheck, which adds
					// it to checkedNodesDisk.
					desktopNode.Checked = true;
					this.checkBoxFiles.CheckState = CheckState.Checked;
				}
				if (this.rerun || this.radioButtonAddData.Checked)
				{
					if (this.directoryList.Contains(desktopNode.EntryID))
					{
						if (!rerun)
							desktopNode.ForeColor = Color.Blue;
						desktopNode.Checked = true;
						// Boolean.Parse accepts the "True"/"False" text that AddNodeToTree stores
						// with bool.ToString(). Any other text throws, and the catch below logs
						// it.
						desktopNode.IncludeSubFoldersInScan = Boolean.Parse((string)(this.directoryList[desktopNode.EntryID]));
					}
				}
				}

				string myDocumentsPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
				DiskNode myDocumentsNode = new DiskNode("My Documents", myDocumentsPath, myDocumentsPath, true, false);
				if (Directory.Exists(myDocumentsPath)) {
				this.tvcDisks.Nodes.Add(myDocumentsNode);
				myDocumentsNode.ImageIndex = this.sysImageList.IconIndex(myDocumentsPath, true);
				myDocumentsNode.SelectedImageIndex = myDocumentsNode.ImageIndex;
				dir = new DirectoryInfo(myDocumentsPath);
				if (dir.GetDirectories().GetLength(0) > 0)
				{
					myDocumentsNode.Nodes.Add(new TreeNode("$CHILD$"));
				}
				if (autoselect)
				{
					myDocumentsNode.Checked = true;
					this.checkBoxFiles.CheckState = CheckState.Checked;
				}
				if (this.rerun || this.radioButtonAddData.Checked)
				{
					if (this.directoryList.Contains(myDocumentsNode.EntryID))
					{
						if (!rerun)
							myDocumentsNode.ForeColor = Color.Blue;
						myDocumentsNode.Checked = true;
						myDocumentsNode.IncludeSubFoldersInScan = Boolean.Parse((string)(this.directoryList[myDocumentsNode.EntryID]));
					}
				}
				}

                string favoritesPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
                DiskNode favoritesNode = new DiskNode("Favorites", favoritesPath, favoritesPath, true, false);
                if (Directory.Exists(favoritesPath)) {
                this.tvcDisks.Nodes.Add(favoritesNode);
                favoritesNode.ImageIndex = this.sysImageList.IconIndex(favoritesPath, true);
                favoritesNode.SelectedImageIndex = favoritesNode.ImageIndex;
                dir = new DirectoryInfo(favoritesPath);
                if (dir.GetDirectories().GetLength(0) > 0)
                {
                    favoritesNode.Nodes.Add(new TreeNode("$CHILD$"));
                }
                if (autoselect)
                {
                    favoritesNode.Checked = true;
                    this.checkBoxFiles.CheckState = CheckState.Checked;
                }
                
                if (this.rerun || this.radioButtonAddData.Checked)
                {
                    if (this.directoryList.Contains(favoritesNode.EntryID))
                    {
                        if (!rerun)
                            favoritesNode.ForeColor = Color.Blue;
                        favoritesNode.Checked = true;
                        favoritesNode.IncludeSubFoldersInScan = Boolean.Parse((string)(this.directoryList[favoritesNode.EntryID]));
                    }
                }
                }

				// Only drives of type DRIVE_FIXED become nodes. Autoselect never checks a drive.
				string[] drives = Directory.GetLogicalDrives();
				foreach(string item in drives)
				{
					Win32Functions.DriveTypes type = Win32Functions.GetTypeOfDrive(item);
					if(type == Win32Functions.DriveTypes.DRIVE_FIXED)
					{
						string itemname = item;
						// Example: "C:\" becomes the label "C:", while EntryID keeps "C:\". The
						// tree FullPath of a subfolder is then "C:\Data", the form
						// trimSpecialFolders looks for.
						if(itemname.EndsWith("\\"))
						{
							itemname = itemname.Substring(0, itemname.Length - 1);
						}
						DiskNode node = new DiskNode(itemname, item, item, true, false);
						this.tvcDisks.Nodes.Add(node);
						node.ImageIndex = this.sysImageList.IconIndex(item);
						node.SelectedImageIndex = node.ImageIndex;
						
						// A drive whose path equals a special folder's path gets no saved-state
						// restore and no placeholder.
						if(node.EntryID != favoritesNode.EntryID && node.EntryID != desktopNode.EntryID && node.EntryID != myDocumentsNode.EntryID)
						{
							if(this.rerun || this.radioButtonAddData.Checked)
							{
								if(this.directoryList.Contains(node.EntryID))
								{
									if(!rerun)
										node.ForeColor = Color.Blue;
									node.Checked = true;
									node.IncludeSubFoldersInScan = Boolean.Parse((string)(this.directoryList[node.EntryID]));
								}
							}
							// Drives get a placeholder without testing whether they hold
							// subfolders.
							node.Nodes.Add(new TreeNode("$CHILD$"));
						}
					}
				}
				// On a rerun the saved folders below the top nodes are checked again as well.
				if (this.rerun)
					for(int i = 0; i < this.tvcDisks.Nodes.Count; i++)
						this.CheckSavedSubNodes_disk(this.tvcDisks.Nodes[i]);
			}
			catch(Exception ex)
			{
				// Unlike the other helpers, errors here are logged and not rethrown, so the caller
				// keeps a partly filled tree.
				ExceptionHandler.HandleMethodException("Error populating the list view with the list of OutlookFolder", ex);
			}
			return;
		}
		/// <summary>
		/// Fills in each node on the path of a saved folder, after the node itself was checked or
		/// left as saved, so that the saved sub folders come back checked and the others not.
		/// </summary>
		private void CheckSavedSubNodes_disk(TreeNode treeNode)
		{
			// Placeholder children are plain TreeNode objects and end the recursion here.
			DiskNode node = treeNode as DiskNode;
			if(node == null)
				return;
			// Example: "C:\" trims to "C:" and becomes "C:\", and "C:\Data" becomes "C:\Data\".
			// The added separator keeps a saved "C:\Database" from matching "C:\Data".
			string below = node.EntryID.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
			foreach(string saved in this.directoryList.Keys)
			{
				if(saved.StartsWith(below))
				{
					// Loading the children restores each saved child's check and flag. Example:
					// saved "C:\Data\Reports" loads C:\, then C:\Data, then stops at Reports,
					// because nothing lies below it.
					this.PopulateSubNodes_disk(node);
					foreach(TreeNode child in node.Nodes)
						this.CheckSavedSubNodes_disk(child);
					// One matching saved path is enough to load this level.
					break;
				}
			}
		}
		//This should be to close to private void PopulateTreeView()
		//except that we issue many GetSubFolderInfo calls rather than just one
		//causing lengthy delays in populating the treeview, this method summons
		//the additional folders only one level deeper
		private void PopulateSubNodes_outlook(OutlookScannerFormNode nodeExpanding)
		{
			
			try
			{

				// Children are fetched only while the node is empty or holds just the placeholder,
				// so expanding again does not query a second time.
				if((nodeExpanding.Nodes.Count == 0) || 
					((nodeExpanding.Nodes.Count == 1)
					&& nodeExpanding.FirstNode.Text.Equals("$CHILD$")))
				{
					Cursor.Current = Cursors.WaitCursor;
					this.tvcOutlook.BeginUpdate();
					nodeExpanding.Nodes.Clear();
					// Only one level is fetched per expansion.
					OutlookFolderInfo[] folderlist = this.outlookConn.GetSubFolderInfo(nodeExpanding.EntryID, nodeExpanding.StoreID);
					for (int i = 0; i < folderlist.Length; i++)
					{
						OutlookScannerFormNode node = CreateNode(folderlist[i]);

						// These folders are left out by their display text.
						if(!node.Text.Equals("Outbox") && !node.Text.Equals("Deleted Items") && !node.Text.Equals("Journal"))
						{
							nodeExpanding.Nodes.Add(node);
							// Outside add-data mode a new child takes its parent's check state.
							// The node is already in the tree, so the AfterCheck handler records
							// it.
							if(!this.radioButtonAddData.Checked && !node.Checked)
								node.Checked = nodeExpanding.Checked;

							if(this.rerun || this.radioButtonAddData.Checked)
							{
								if(this.outlookFolderList.Contains(folderlist[i].EntryId))
								{
									if(!rerun)
										node.ForeColor = Color.Blue;
									node.Checked = true;
								}
							}

							// Recorded under the folder's FolderPath, not the tree FullPath that
							// the AfterCheck handler uses.
							if(!this.checkedNodesOutlook.Contains(folderlist[i].FolderPath) && node.Checked)
							{
								this.checkedNodesOutlook.Add(folderlist[i].FolderPath, node);
							}
						}
					}
					this.tvcOutlook.EndUpdate();
					Cursor.Current = Cursors.Default;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error populating subnodes", ex);
				throw ex;
			}
		}

		private void PopulateSubNodes_disk(DiskNode nodeExpanding)
		{
			try
			{
				// Same guard as the mail tree: only an empty node or one holding just the
				// placeholder is filled.
				if((nodeExpanding.Nodes.Count == 0) || 
					((nodeExpanding.Nodes.Count == 1)
					&& nodeExpanding.FirstNode.Text.Equals("$CHILD$")))
				{
					Cursor.Current = Cursors.WaitCursor;
					this.tvcDisks.BeginUpdate();
					nodeExpanding.Nodes.Clear();
					DirectoryInfo targetdir = new DirectoryInfo(nodeExpanding.EntryID);
					DirectoryInfo[] folderlist = targetdir.GetDirectories();
					for (int i = 0; i < folderlist.Length; i++)
					{
						// Folders marked System, Hidden or Temporary are never shown, so they can
						// only be scanned through a parent that includes subfolders.
						if((folderlist[i].Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System ||
							(folderlist[i].Attributes & System.IO.FileAttributes.Hidden) == System.IO.FileAttributes.Hidden ||
							(folderlist[i].Attributes & System.IO.FileAttributes.Temporary) == System.IO.FileAttributes.Temporary
							)
							continue;
						DiskNode node = new DiskNode(folderlist[i].Name, folderlist[i].FullName, folderlist[i].FullName, true, false);
						nodeExpanding.Nodes.Add(node);
						// In add-data mode or on a rerun a child does not inherit the parent's
						// check, and only the saved state below sets it.
						if(!this.radioButtonAddData.Checked && !this.rerun)
							node.Checked = nodeExpanding.Checked;
						// In add-data mode or on a rerun a folder saved by name is restored
						// directly. Otherwise it inherits the stored subfolder flag of its parent.
						if((this.rerun || this.radioButtonAddData.Checked) && this.directoryList.Contains(node.EntryID))
						{
							if(!rerun)
								node.ForeColor = Color.Blue;
							node.Checked = true;
							node.IncludeSubFoldersInScan = Boolean.Parse(((string)(this.directoryList[node.EntryID])));
						}
						else if(this.directoryList.Contains(nodeExpanding.EntryID))
						{
							String checkeddir = (string)(this.directoryList[nodeExpanding.EntryID]);
							Boolean boolstring = Boolean.Parse(checkeddir);
							node.IncludeSubFoldersInScan = boolstring;
							if(radioButtonAddData.Checked)
							{
								if(boolstring)
								{
									if(!rerun)
										node.ForeColor = Color.Blue;
									node.Checked = true;
								}
							}
						}
							
						// A parent that includes its subfolders forces every child to be blue,
						// checked and including, in any mode. GetFileScannerTree skips blue nodes,
						// so these children are not added again as separate targets.
						if(nodeExpanding.IncludeSubFoldersInScan)
						{
							node.ForeColor = Color.Blue;
							node.Checked = true;
							node.IncludeSubFoldersInScan = true;
						}
						node.ImageIndex = this.sysImageList.IconIndex(folderlist[i].FullName, true);
						node.SelectedImageIndex = node.ImageIndex;
						// This only tests for grandchildren to decide whether a placeholder is
						// needed. They are not loaded here. A folder the user may not read (on
						// Linux, /root for a user) shows without any.
						DirectoryInfo[] tempfolderlist = new DirectoryInfo[0];
						try { tempfolderlist = folderlist[i].GetDirectories(); }
						catch (UnauthorizedAccessException) { }
						if(tempfolderlist.GetLength(0) > 0)
						{
							node.Nodes.Add(new TreeNode("$CHILD$"));
						}
					}
					this.tvcDisks.EndUpdate();
					Cursor.Current = Cursors.Default;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error populating subnodes", ex);
				throw ex;
			}
		}

		private void CheckSubNodes(OutlookScannerFormNode node)
		{
			try
			{
				for(int i = 0; i < node.Nodes.Count; i++)
				{
					
					// When the children are still only the placeholder, nothing is changed.
					// Unloaded levels get their state from PopulateSubNodes_disk or
					// PopulateSubNodes_outlook when they load.
					if(!node.FirstNode.Text.Equals("$CHILD$"))
					{
						OutlookScannerFormNode CheckNode = (OutlookScannerFormNode)node.Nodes[i];
						
						// Setting Checked raises tvcOutlook_AfterCheck for the child, which
						// cascades further down.
						CheckNode.Checked = node.Checked;
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing check subnodes", ex);
				throw ex;
			}
		}
		
		private void CheckSubNodes_Disks(DiskNode node)
		{
			try
			{
				for(int i = 0; i < node.Nodes.Count; i++)
				{
					if(!node.FirstNode.Text.Equals("$CHILD$"))
					{
						DiskNode CheckNode = (DiskNode)node.Nodes[i];

						CheckNode.Checked = node.Checked;
						// In add-data mode a blue parent passes its blue color to the children,
						// which GetFileScannerTree then skips.
						if(this.radioButtonAddData.Checked && node.ForeColor == Color.Blue)
							CheckNode.ForeColor = Color.Blue;
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing check disk subnodes", ex);
				throw ex;
			}
		}

		private void AddSubNodesToCheckedListDisk(DiskNode node)
		{
			try
			{
				// Loads the children first if they are not loaded yet.
				if(node.Nodes.Count > 0 && node.FirstNode.Text.Equals("$CHILD$"))
				{
					this.PopulateSubNodes_disk(node);
				}

				// Every descendant is added whatever its check state. The recursion loads each
				// level in turn, so it lists the whole folder tree below the node.
				for(int i = 0; i < node.Nodes.Count; i++)
				{
					DiskNode CheckNode = (DiskNode)node.Nodes[i];
					if(!this.checkedNodesDisk.Contains(CheckNode.FullPath))
					{
						this.checkedNodesDisk.Add(CheckNode.FullPath, CheckNode);
					}
					AddSubNodesToCheckedListDisk(CheckNode);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing check subnodes", ex);
				throw ex;
			}
		}

		private void AddSubNodesToCheckedList(OutlookScannerFormNode node)
		{
			try
			{
				if(node.Nodes.Count > 0 && node.FirstNode.Text.Equals("$CHILD$"))
				{
					this.PopulateSubNodes_outlook(node);
				}

				for(int i = 0; i < node.Nodes.Count; i++)
				{
					OutlookScannerFormNode CheckNode = (OutlookScannerFormNode)node.Nodes[i];
					// Children with no TreeView are no longer in the tree and are skipped along
					// with their subtrees.
					if(CheckNode.TreeView != null)
					{
						if(!this.checkedNodesOutlook.Contains(CheckNode.FullPath))
						{
							this.checkedNodesOutlook.Add(CheckNode.FullPath, CheckNode);
						}
						AddSubNodesToCheckedList(CheckNode);
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error processing check subnodes", ex);
				throw ex;
			}
		}

		private MetaDataFolder[] getfolderlist_disk()
		{
			try
			{
				// The loop adds entries to checkedNodesDisk. Enumerating a copy avoids changing
				// the Hashtable while it is being enumerated, which would throw.
				Hashtable temphash = (Hashtable)this.checkedNodesDisk.Clone();
				if(checkedNodesDisk.Count == 0)
				{
					// With nothing checked, the user is told and null is returned.
					MessageBox.Show("You must check at least one Disk or Folder.");
					return null;
				}
				else
				{
					//first make sure that any subnode is also included
					IDictionaryEnumerator myEnumerator = temphash.GetEnumerator();
					while(myEnumerator.MoveNext())
					{
						DiskNode node = (DiskNode)myEnumerator.Value;
						// Only nodes that were never expanded get their whole subtree added.
						if((node.Nodes.Count > 0 && node.FirstNode.Text.Equals("$CHILD$")))
						{
							this.AddSubNodesToCheckedListDisk(node);
						}
					}
					// The array is sized after the expansion above. Its order follows the
					// Hashtable and is unspecified.
					this.folderlistDisk = new MetaDataFolder[this.checkedNodesDisk.Count];
					int i = 0;
					myEnumerator = this.checkedNodesDisk.GetEnumerator();
					while(myEnumerator.MoveNext())
					{
						DiskNode diskNode = (DiskNode)myEnumerator.Value;
						MetaDataFolder folder = new MetaDataFolder(diskNode.FullPath, diskNode.FullPath, MetaDataFolderType.FILE_SYSTEM_FOLDER_TYPE, diskNode.EntryID);
						this.folderlistDisk[i] = folder;
						i++;
					}
					return this.folderlistDisk;
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting disk folder list", ex);
				throw ex;
			}
		}
		
		private void trimSpecialFolders(DiskNode specialnode)
		{
			try
			{
				string firstlevelpath = "";
				int cindex = 0;
				int pindex = 0;
				cindex = pindex = specialnode.EntryID.IndexOf(Path.DirectorySeparatorChar);
				while(pindex >= 0)
				{
					firstlevelpath = specialnode.EntryID.Substring(0,cindex);

					// Keys are tree FullPaths, so a prefix matches a checked drive or folder node.
					if(this.checkedNodesDisk.Contains(firstlevelpath))
					{
						foreach(DictionaryEntry de in this.checkedNodesDisk)
						{
							DiskNode tempnode = (DiskNode)de.Value;
							// The entry is found by EntryID, such as the top-level Desktop node.
							// If its SubFolders flag is set, it is dropped because a checked
							// ancestor already stands in the table.
							if(specialnode.EntryID.Equals(tempnode.EntryID))
							{
								if(tempnode.SubFolders)
								{
									this.checkedNodesDisk.Remove(de.Key);
								}
								// The loop stops right after Remove, so the foreach never
								// continues over a changed Hashtable.
								break;
							}
						}
					}
					cindex = cindex + 1;
					if(cindex <= specialnode.EntryID.Length)
					{
						pindex = specialnode.EntryID.Substring(cindex).IndexOf(Path.DirectorySeparatorChar);
					}
					// When no separator follows, pindex is -1 and the loop ends.
					cindex = cindex + pindex;

				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error trimming a special folder from the checked directory table", ex);
				throw ex;
			}
		}
        MetaFileScannerTree GetFileScannerTree(ref Hashtable directorylist, ref Hashtable newdirectorylist)
		{
			try
            {
                
                string desktopPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop);
                DiskNode desktopSpecial = new DiskNode("Desktop", desktopPath, desktopPath, true, false);
				// The three special folders are trimmed before the tree is built, so a special
				// folder under a checked ancestor is not added a second time.
				this.trimSpecialFolders(desktopSpecial);
                
                string myDocumentsPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments);
                DiskNode mySpecial = new DiskNode("My Documents", myDocumentsPath, myDocumentsPath, true, false);
                this.trimSpecialFolders(mySpecial);

                string favoritesPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
                DiskNode favoritesSpecial = new DiskNode("Favorites", favoritesPath, favoritesPath, true, false);
                this.trimSpecialFolders(favoritesSpecial);

                MetaFileScannerTree tree = new MetaFileScannerTree();
                if (checkedNodesDisk.Count > 0)
                {
                    foreach (DictionaryEntry de in checkedNodesDisk)
                    {
                        // Get the main folder
                        DiskNode dNode = (DiskNode)de.Value;
                        // If it is blue do not use it
                        if (dNode.ForeColor != Color.Blue)
                            AddNodeToTree(tree, dNode, ref directorylist, ref newdirectorylist);
                    }
                }

                return tree;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting file scanner tree", ex);
				throw ex;
			}
		}
		
        /// <summary>
        /// Builds a chain of nodes from the path root down to dNode's folder, creating or reusing
        /// one MetaFileScannerNode per level. It sets the flags on the last node and records new
        /// paths in both lists.
        /// </summary>
        void AddNodeToTree(MetaFileScannerTree tree, DiskNode dNode, ref Hashtable directorylist, ref Hashtable newdirectorylist)
		{
			try
            {
				string searchPath = dNode.EntryID;
				// The path's own separator: "\\" on Windows, "/" on Linux, where the root "/" comes first.
				string sep = Path.DirectorySeparatorChar.ToString();

				MetaFileScannerNode metaNode = null;

				Hashtable tempNodes = tree.Nodes;
				// The root is the first level. Example: "C:\Data\Reports" has root "C:\", and
				// "/home/u" has root "/".
				string directory = System.IO.Path.GetPathRoot(dNode.EntryID);
				string tempDirectory = directory;
				// A path without a separator, or of length one, has no segments below the root, so
				// the root node is the target itself.
				if (searchPath != null && searchPath.Trim().Length > 1 && searchPath.IndexOf(sep) >= 0)
				{
					// Example: "C:\Data\Reports" leaves "Data\Reports". For a drive, "C:\" leaves
					// "", so the root node itself is the target.
					searchPath = searchPath.Substring(searchPath.IndexOf(sep) + 1);
					if (searchPath.StartsWith(sep))
					{
						searchPath = searchPath.Substring(1);
					}
				}
				else
				{
					searchPath = null;
				}

				while (directory != null && directory.Trim().Length > 0)
				{
                    // A level already built for another checked folder is reused, so folders that
                    // share a parent also share its node.
                    if (tempNodes.Contains(directory))
						metaNode = (MetaFileScannerNode)tempNodes[directory];
					else
					{
						// Nodes on the way down are created with false, false. Only the last node
						// gets the flags set below.
						metaNode = new MetaFileScannerNode(directory,tempDirectory,false,false);
						tempNodes.Add(directory, metaNode);
					}
					tempNodes = metaNode.SubNodes;

					// The last segment is reached.
					if (searchPath == null || searchPath.Trim().Length == 0)
					{
						directory = null;
						bool subDirectories = false;
						// Subdirectories are included only when dNode was never expanded, which
						// means none of its children were picked one by one.
						if(dNode.Nodes.Count > 0 && dNode.FirstNode.Text.Equals("$CHILD$"))
						{
							subDirectories = true;
						}
						metaNode.IncludeSubDirectories = subDirectories;
						// IncludeFiles stays false when the path is already in both lists. A path
						// new to either list switches it on and is recorded with its flag as
						// "True"/"False".
						metaNode.IncludeFiles = false;
						if (!directorylist.Contains(dNode.EntryID))
						{
							metaNode.IncludeFiles=true;
							metaNode.IncludeSubDirectories=subDirectories;
							directorylist.Add(dNode.EntryID, subDirectories.ToString());
						}
						
						if (!newdirectorylist.Contains(dNode.EntryID))
						{
							metaNode.IncludeFiles=true;
							metaNode.IncludeSubDirectories=subDirectories;
							newdirectorylist.Add(dNode.EntryID, subDirectories.ToString());
						}
					}
					else if (searchPath.IndexOf(sep) > 1)
					{
						// Example: "Data\Reports" gives the level "Data", the path "C:\Data" and
						// the rest "Reports".
						directory = searchPath.Substring(0, searchPath.IndexOf(sep));

						tempDirectory += (tempDirectory.EndsWith(sep) ? "" : sep) + directory;
						searchPath = searchPath.Substring(searchPath.IndexOf(sep) + 1);
						if (searchPath.StartsWith(sep))
						{
							searchPath = searchPath.Substring(1);
						}
					}
					else
					{
						// The last segment is taken as it stands. The next pass creates its node
						// and then takes the final branch.
						directory = searchPath;
						if(tempDirectory.EndsWith(sep))
						{
							tempDirectory = tempDirectory + directory;
						}
						else
						{
							tempDirectory = tempDirectory + sep + directory;
						}
						searchPath = null;
					}
				}
            }
            catch (Exception ex)
            {
				ExceptionHandler.HandleMethodException("Error adding sub nodes to tree", ex);
				throw ex;
            }
		}
		#endregion
	}

	#endregion // End of StartupScannerForm class
}
