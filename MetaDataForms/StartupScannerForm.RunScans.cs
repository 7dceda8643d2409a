/*
 * Drives the startup scan wizard's run phase, in which a timer starts the Act, Outlook, file and
 * folder-creation phases one after another on worker threads. Each phase's check box holds its
 * state: Indeterminate means queued, Checked means running and Unchecked means finished or not
 * chosen. Helper methods turn checked tree nodes into the directory and Outlook folder lists that
 * the scanners consume and that are saved as preferences. Scanner events are marshalled back onto
 * the form's thread to drive the progress bars, labels and the Outlook time estimate. The
 * timerLocked flag and the index flags are shared between the timer tick and the error handler.
 */
using System;
using System.Collections;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Threading;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;
using MetaDataControls;
using MetaDataServices;
using OutlookLibraries;
using Win32Library;
using OutlookScannerLibraries;
using GoogleSearchLibraries;
using ActScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for StartupScannerForm.
	/// </summary>
	public partial class StartupScannerForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Walks dNode.EntryID one path segment at a time, starting at its drive root, and creates
		/// any missing MetaFileScannerNode along the way. Each node is keyed by its segment name
		/// and gets the full path from the drive up to itself. For example, C:\Docs\Work yields C:\
		/// with path C:\, then Docs with path C:\Docs, then Work with path C:\Docs\Work. Only the
		/// last node is flagged for scanning, and the directory is recorded in directoryList.
		/// </summary>
		private void AddSpecialNodeToTree(MetaFileScannerTree tree, DiskNode dNode, 
			ref Hashtable directoryList)
		{
			try
			{
				string directoryName = dNode.EntryID;
				MetaFileScannerNode currentNode = null;
				Hashtable treeNodes = tree.Nodes;
				
				//Declare name of drive that will serve as the root node
				string nextNodeName = Path.GetPathRoot(directoryName);
				string rootDirectoryPath = nextNodeName;
				
				//Remove drive name that is used as a root node
				if((directoryName != null) && (directoryName.Trim().Length > 1) &&
					(directoryName.IndexOf(@"\") > 0))
				{
					// Strips the drive root, so C:\Docs\Work becomes Docs\Work. A path with no
					// separator after the root leaves directoryName null, and the root node
					// becomes the leaf.
					directoryName = directoryName.Substring(directoryName.IndexOf(@"\") + 1);
					if(directoryName.StartsWith(@"\"))
						directoryName = directoryName.Substring(1);
				}
				else
					directoryName = null;

				// Each pass adds or reuses one node and then descends into its SubNodes.
				// nextNodeName becomes null only after the leaf has been handled.
				while((nextNodeName != null) && (nextNodeName.Trim().Length > 0))
				{
					
					//Add the node to the tree
					if(treeNodes.Contains(nextNodeName))
						currentNode = (MetaFileScannerNode) treeNodes[nextNodeName];
					else
					{
						
						currentNode = new MetaFileScannerNode(nextNodeName, rootDirectoryPath, false, false);
						treeNodes.Add(nextNodeName, currentNode);
					}

					//Move the tree to the next directory in the path
					treeNodes = currentNode.SubNodes;

					//If we are now at the end of the path then add in the node
					if((directoryName == null) || (directoryName.Trim().Length == 0))
					{
						// The leaf's flags are cleared first, so a directory already in
						// directoryList keeps an existing node but stays unflagged. Only its first
						// entry is marked for scanning.
						nextNodeName = null;
						bool includeSubdirectories = false;

						//Directory should be scanned and all subdirectories
						if((dNode.Nodes.Count > 0) && dNode.FirstNode.Text.Equals("$CHILD$"))
							includeSubdirectories = true;

						currentNode.IncludeSubDirectories = false;
						currentNode.IncludeFiles = false;

						//Add a directory with all subdirectories to the list of 
						//directories scanned by Jalrolio
						if(!directoryList.Contains(dNode.EntryID))
						{
							currentNode.IncludeFiles = true;
							currentNode.IncludeSubDirectories = includeSubdirectories;
							// The stored value is the flag as text, "True" or "False", keyed by
							// the full entry path.
							directoryList.Add(dNode.EntryID, includeSubdirectories.ToString());
						}
					}
					else
					{
						if(directoryName.IndexOf(@"\") > 1)
						{
							// Takes the next segment, appends it to rootDirectoryPath with a
							// single separator, and removes it from the remainder. A doubled
							// separator is skipped by the StartsWith check.
							nextNodeName = directoryName.Substring(0, directoryName.IndexOf(@"\"));
							if(!rootDirectoryPath.EndsWith(@"\"))
								rootDirectoryPath += @"\" + nextNodeName;
							else
								rootDirectoryPath += nextNodeName;
							directoryName = directoryName.Substring(
								directoryName.IndexOf(@"\") + 1);
							if(directoryName.StartsWith(@"\"))
								directoryName = directoryName.Substring(1);
						}
						else
						{
							// The remainder holds no further separator, so it is the final
							// segment, and clearing directoryName makes the next pass treat that
							// node as the leaf.
							nextNodeName = directoryName;

							//Store the directory starting from the drive letter
							if(!rootDirectoryPath.EndsWith(@"\"))
								rootDirectoryPath += @"\" + nextNodeName;
							else
								rootDirectoryPath += nextNodeName;
							
							directoryName = null;
						}
					}
				}//ENDWHILE

			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error adding sub nodes to tree", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Returns true when any checked Outlook node, after its placeholder children have been
		/// expanded, is not drawn in blue. The code treats blue as a folder that was already
		/// selected before.
		/// </summary>
		private bool IsNewOutlookFolderSelected()
		{		
			try
			{				
				// The expansion loop walks a clone because AddSubNodesToCheckedList is passed
				// nodes taken from checkedNodesOutlook, and the table it enumerates must not
				// change during the walk.
				Hashtable temp = (Hashtable) checkedNodesOutlook.Clone();
				
				//Check for no nodes
				if(checkedNodesOutlook.Count == 0)
					return false;

				IDictionaryEnumerator enm = temp.GetEnumerator();
				while(enm.MoveNext())
				{
					OutlookScannerFormNode node = (OutlookScannerFormNode) enm.Value;
					if((node.Nodes.Count > 0) && node.FirstNode.Text.Equals("$CHILD$"))
						AddSubNodesToCheckedList(node);
				}

				// This second pass enumerates the live table, so nodes added during the expansion
				// are checked too.
				enm = checkedNodesOutlook.GetEnumerator();

				while(enm.MoveNext())
				{
					OutlookScannerFormNode node = (OutlookScannerFormNode) enm.Value;
					
					//Check to see if node is newly added
					if(!node.ForeColor.Equals(Color.Blue))
						return true;
				}


				return false;
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting folder list", exc);
				throw exc;
			}
		}
		/// <summary>
		/// Builds the list of Outlook folders to scan now and records every checked folder in
		/// outlookFolderList for later syncing. Returns null when nothing is checked and an empty
		/// array when all folders are left to the listener. It uses the same clone-and-expand step
		/// as IsNewOutlookFolderSelected.
		/// </summary>
		private OutlookScanner.OutlookScannerFolder[] GetOutlookScanningList()
		{		
			try
			{				
				Hashtable temp = (Hashtable) checkedNodesOutlook.Clone();
				
				//Check for no nodes
				if(checkedNodesOutlook.Count == 0)
					return null;

				IDictionaryEnumerator enm = temp.GetEnumerator();
				while(enm.MoveNext())
				{
					OutlookScannerFormNode node = (OutlookScannerFormNode) enm.Value;
					if((node.Nodes.Count > 0) && node.FirstNode.Text.Equals("$CHILD$"))
						AddSubNodesToCheckedList(node);
				}

				ArrayList foldersList = new ArrayList(checkedNodesOutlook.Count);
				// The other folders are left to the Outlook listener service, where it is there
				// and starts by itself; where it isn't (no service manager, as under Mono), they
				// are scanned now.
				bool listenerSyncs;
				// The listener counts as syncing only when its service start mode is Automatic. A
				// controller that throws NotImplementedException is treated as having no listener.
				try
				{
					MetaDataServiceController listener = new MetaDataServiceController();
					listener.ServiceName = "Jalrolio Outlook Listener";
					listenerSyncs = listener.StartMode == ServiceStartMode.Automatic;
				}
				catch(NotImplementedException)
				{
					listenerSyncs = false;
				}
				enm = checkedNodesOutlook.GetEnumerator();
				while(enm.MoveNext())
				{
					OutlookScanner.OutlookScannerFolder scannerFolder = new OutlookScanner.OutlookScannerFolder();
					OutlookScannerFormNode node = (OutlookScannerFormNode) enm.Value;
					// Nodes that are not attached to a TreeView are skipped entirely, so they are
					// neither scanned nor recorded.
					if(node.TreeView != null)
					{
						scannerFolder.FolderPath = node.FullPath;
						scannerFolder.EntryId = node.EntryID;
						scannerFolder.StoreId = node.StoreID;
						scannerFolder.SynchronizationMode = node.SynchronizationMode;
						scannerFolder.ItemCount = node.ItemCount;

						// Only non-blue (newly chosen) folders are candidates for scanning. Of
						// these, OneWay folders are always scanned now, and the rest are scanned
						// now only when no automatic listener will pick them up.
						if(!node.ForeColor.Equals(Color.Blue))
						{
							if(node.SynchronizationMode == OutlookLibraries.OutlookSynchronizationMode.OneWay || !listenerSyncs)
								foldersList.Add(scannerFolder);
							else //Selected only for future syncing
								scannerFolder.ItemCount = 0;
						}

						//Keep a listing of all items scanned for a future syncing
						if(!outlookFolderList.Contains(node.EntryID))
						{
							MetaDataPrefListValue metaEntry = new MetaDataPrefListValue();
							metaEntry.PrefKey = node.EntryID;
							metaEntry.PrefValue1 = node.StoreID;
							metaEntry.PrefValue2 = Enum.GetName(typeof(OutlookLibraries.OutlookSynchronizationMode),
								node.SynchronizationMode);
							metaEntry.PrefValue3 = node.FullPath;
							metaEntry.PrefValue4 = node.ItemCount.ToString();
							metaEntry.PrefValue5 = DateTime.Now.ToString();
							
							//Add an entry to the list
							outlookFolderList.Add(node.EntryID, metaEntry);
						}

					}//ENDIF node is not root node
				}//ENDWHILE
	
				OutlookScanner.OutlookScannerFolder[] searchFolders = 
					(OutlookScanner.OutlookScannerFolder[]) foldersList.ToArray(typeof(OutlookScanner.OutlookScannerFolder));

				return searchFolders;
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting folder list", exc);
				throw exc;
			}
		}
		/// <summary>
		/// Returns tree of the folders that have been checked
		/// </summary>
		private Hashtable GetCheckedFolderTree(TreeNode node)
		{
			try
			{
				if(!node.Checked)
					return null;
				
				Hashtable subNodes = null;

				//Add in child nodes
				if(node.Nodes.Count > 0)
				{
					subNodes = new Hashtable();
					for(int i = 0; i < node.Nodes.Count; i++)
						subNodes.Add(node.Nodes[i].Text, GetCheckedFolderTree(node.Nodes[i]));
				}
				
				//Add in parent nodes
				Hashtable result = new Hashtable();
				result.Add(node.Text, subNodes);
				return result;
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting check folder tree", exc);
				throw exc;
			}
		}
		#region OutlookScannerForm
		/// <summary>
		/// Builds the tree node for one Outlook folder, picking its icon and default check state
		/// from DefaultItemType. Only contact folders get OneWay sync, and they start checked
		/// unless the user chose to add data. Any other item type keeps NoSync and a null icon key.
		/// </summary>
		private OutlookScannerFormNode CreateNode(OutlookLibraries.OutlookFolderInfo folder) 
		{
			try
			{
				string iconKey = null;
				bool folderChecked = false;
				OutlookSynchronizationMode mode = OutlookSynchronizationMode.NoSync;

				switch (folder.DefaultItemType)
				{
					case "AppointmentItem":
						iconKey = "Outlook Calendar";
						break;
					case "ContactItem":
						if(!radioButtonAddData.Checked)
							folderChecked = true;
						mode = OutlookSynchronizationMode.OneWay;
						iconKey = "Outlook Contacts";
						break;
					case "JournalItem":
						iconKey = "Outlook Journal";
						break;
					case "MailItem":
						if(folder.FolderName.Equals("Inbox"))
							iconKey = "Outlook Inbox";
						else
							iconKey = "Outlook MailItems";
						break;
					case "NoteItem":
						iconKey = "Outlook Notes";
						break;
					case "TaskItem":
						iconKey = "Outlook Tasks";
						break;
				}
				//Get image index based on the above icon key
				int iconIndex = iconHandler.GetImageIndex(iconKey, folder.FolderName);

				//Create new node
				OutlookScannerFormNode current = new OutlookScannerFormNode(folder.FolderName,
					folder.EntryId, folder.StoreId, folder.ItemCount, (folder.SubFolderCount > 0));
				current.Checked = folderChecked;
				current.ImageIndex = iconIndex;
				current.SelectedImageIndex = iconIndex;
				current.SynchronizationMode = mode;

				//Add in dummy node so that the plus for subfolders shows
				if(current.SubFolders)
					current.Nodes.Add(new TreeNode("$CHILD$"));
		
				// Folders with subfolders get a "$CHILD$" placeholder child, so the expand sign
				// shows and the other methods can detect unexpanded nodes.
				return current;

			}
			catch(Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error populating node ", exc);
				throw exc;
			}
		}

		#endregion
		#region StartupScanner
		/// <summary>
		/// Called repeatedly on each timer tick. It advances through the phases in a fixed order:
		/// Act, Outlook, files, then folder creation. A Checked box means its phase is still
		/// running, so the tick returns and waits. An Indeterminate box is marked Checked and its
		/// thread is started. An Unchecked box drops its thread and the tick falls through to the
		/// next phase. When no phase is left, it finishes the scan and stops the timer.
		/// </summary>
		private void timedStarter()
		{
			labelTimer.Text = DateTime.Now.ToString();
			try
			{
				// timerLocked keeps a later tick from running while index work is in progress.
				// HandleErrorExceptions clears it if that work throws.
				if(!timerLocked)
				{
					// Indexes are dropped once, before any scan inserts data, unless queryData is
					// set. indexesDropped keeps this from repeating on later ticks.
					if(!queryData && !indexesDropped)
					{
						timerLocked = true;
						db.DropAllIndexes();
						indexesDropped = true;
						timerLocked = false;
					}
						
					switch(checkBoxAct.CheckState)
					{
						case CheckState.Checked:
							return;
						case CheckState.Indeterminate:
							// The Act thread is started without a null check, unlike the Outlook
							// and file threads.
							checkBoxAct.CheckState = CheckState.Checked;
							System.GC.Collect();
							actThread.Start();
							return;
						case CheckState.Unchecked:
							actThread = null;
							break;
					}

					switch(checkBoxOutlook.CheckState)
					{
						case CheckState.Checked:
							return;
						case CheckState.Indeterminate:
							checkBoxOutlook.CheckState = CheckState.Checked;
							System.GC.Collect();
							if(outlookThread != null)
							{
								outlookThread.Start();
								return;
							}
							else
							{
								// A queued Outlook phase with no thread is shown as finished at
								// once, and the same tick goes on to the file phase. Image index 3
								// is the one paired with the "Finished" text.
								this.labelOutlookIndicator.ImageIndex = 3;
								this.labelOutlookIndicatorText.Text = "Finished";
								checkBoxOutlook.CheckState = CheckState.Unchecked;
							}
							break;
						case CheckState.Unchecked:
							outlookThread = null;
							break;
					}

					switch(checkBoxFiles.CheckState)
					{
						case CheckState.Checked:
							return;
						case CheckState.Indeterminate:
							checkBoxFiles.CheckState = CheckState.Checked;
							System.GC.Collect();
							if(fileThread != null)
							{
								fileThread.Start();
								return;
							}
							else
							{
								labelFilesIndicator.ImageIndex = 3;
								labelFilesIndicatorText.Text = "Finished";
								checkBoxFiles.CheckState = CheckState.Unchecked;
							}
							break;
						case CheckState.Unchecked:
							fileThread = null;
							break;
					}
					
					switch(checkBoxFolders.CheckState)
					{
						case CheckState.Checked:
							return;
						case CheckState.Indeterminate:
							checkBoxFolders.CheckState = CheckState.Checked;

							timerLocked = true;
							//Insert all of the data collected so far and rebuild the indexes
							dataMgr.InsertBatchSize = 0;
							if(!queryData && !indexesCreated)
							{
								db.CreateAllIndexes();
								indexesCreated = true;
							}
							timerLocked = false;
							System.GC.Collect();
							// Folder creation runs only in clear mode. When adding data, the new
							// folders are filed under Jalrolio as the folder creation files them,
							// and the phase is marked finished with full bars.
							if(!radioButtonAddData.Checked)
							{
								metaThread.Start();
								return;
							}
							else
							{
								// In add-data mode no folder thread runs, so the bars are filled,
								// the phase is marked finished directly, and the tick falls
								// through to completion.
								dataMgr.AttachRootFoldersToStart();
								labelViaFolderIndicator.ImageIndex = 3;
								labelViaFoldersIndicatorText.Text = "Finished";
								progressBarOverall.Value = progressBarOverall.Maximum;
								progressBarItems.Value = progressBarItems.Maximum;
								checkBoxFolders.CheckState = CheckState.Unchecked;
							}
							break;
						case CheckState.Unchecked:
							break;
					}

					// Everything from here runs once, after every phase box is Unchecked. The
					// boxes stop allowing the Indeterminate state so they can no longer show a
					// queued phase.
					metaThread = null;
					checkBoxClear.ThreeState = false;
					checkBoxAct.ThreeState = false;
					checkBoxOutlook.ThreeState = false;
					checkBoxFiles.ThreeState = false;
					checkBoxFolders.ThreeState = false;

					scantimer.Stop();
					label_Item.Text = "Subscribing to news feeds...";
					if(radioButtonClear.Checked || rerun) //Erase the old news feeds
						mdPref.SetPref("RSS NEWS SITES", (Hashtable)null);
					SubscribeToNewsFeeds();

					label_Item.Text = "Starting listeners...";
					if(outlookInstalled)
						mdPref.SetPref("SCANNED OUTLOOK FOLDERS", this.outlookFolderList);
					mdPref.SetPref("SCANNED FILE FOLDERS", this.directoryList);
					MetaUtilityLibrary.setFileListenerAuto();
					MetaUtilityLibrary.startListeners();

					label_Item.Text = "Scan Complete!";
					this.AcceptButton = this.buttonClose;
					labelPhase.Font = new Font(labelPhase.Font.FontFamily, labelPhase.Font.Size, FontStyle.Bold);
					Player.MessageBeep(0);
					labelTotalTime.Text = Convert.ToString(DateTime.Now - scanStart);
					labelEndTime.Text = DateTime.Now.ToString();
					// SetFinished is queued to run after this tick returns, instead of being
					// called inline.
					this.BeginInvoke(new System.Threading.ThreadStart(SetFinished));
				}
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error found scanning outlook items", exc);
			}
		}
		private void clearTables()
		{
			try
			{
				db.ClearTables();
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error clearing tables", exc);
				throw exc;
			}
		}
		/// <summary>
		/// Runs on the Act worker thread, and every label change goes through BeginInvoke onto the
		/// form's thread. The label first shows the start time and is then replaced with the
		/// elapsed time.
		/// </summary>
		private void runActScanner()
		{
			try
			{
				//Act scan
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhase.Text = "Scanning Act! Database..."; }));
				actStartTime = DateTime.Now;
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelActTime.Text = actStartTime.ToString(); }));
				ActScanner.ScanAct();
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelActTime.Text = Convert.ToString(DateTime.Now.Subtract(actStartTime)); }));
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error running Act scanner", exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Runs on the Outlook worker thread. Image index 2 pairs with the "In progress" text, and
		/// scanOutlook.Scan blocks until the scan ends, so the elapsed time is measured around it.
		/// </summary>
		private void runOutlookScan()
		{
			try
			{
				//Outlook scan
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhase.Text = "Scanning Outlook Email..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelOutlookIndicator.ImageIndex = 2; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelOutlookIndicatorText.Text = "In progress..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhaseProgress.Text = "Outlook Scan Progress:"; }));
				outlookStartTime = DateTime.Now;
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelOutlookTime.Text = outlookStartTime.ToString(); }));
				scanOutlook.Scan();
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelOutlookTime.Text = Convert.ToString(DateTime.Now.Subtract(outlookStartTime)); }));
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error running Outlook Scan", exc);
				throw exc;
			}
		}
		
		/// <summary>
		/// Clear mode or a rerun takes a full rescan. Add-data mode syncs, fully or quickly
		/// depending on the chosen mode. If none of these radio buttons is checked, only the timing
		/// labels change.
		/// </summary>
		private void runFileScan()
		{
			try
			{
				//Files scan
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhase.Text = "Scanning File System..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelFilesIndicator.ImageIndex = 2; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelFilesIndicatorText.Text = "In Progress..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhaseProgress.Text = "File Scan Progress:"; }));
				fileStartTime = DateTime.Now;
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelFileTime.Text = fileStartTime.ToString(); }));

				if(this.radioButtonClear.Checked || this.rerun) //Clean out all entries and do full scan
					ScanFile.Scan();
				else if(this.radioButtonAddData.Checked)
				{
					if(this.radioButtonFullMode.Checked) //Full sync will be performed
						SyncFile.FullSyncFolders();
					else if(this.radioButtonQuickMode.Checked) //Fast sync will be performed
						SyncFile.FastSyncFolders();
				}

				this.BeginInvoke(new MethodInvoker(delegate() { this.labelFileTime.Text = Convert.ToString(DateTime.Now.Subtract(fileStartTime)); }));
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error running File Scan", exc);
				throw exc;
			}
		}
		/// <summary>
		/// Runs on the folder-creation thread, after the timer has rebuilt the indexes.
		/// </summary>
		private void runFolderScan()
		{
			try
			{
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhase.Text = "Creating Jalrolio Folders..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelViaFolderIndicator.ImageIndex = 2; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelViaFoldersIndicatorText.Text = "In progress..."; }));
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelPhaseProgress.Text = "Jalrolio Folder Progress:"; }));
				
				//Close the database- Scanner has ScanAsThread flag set to true
				//so finished database will not close itself.  
				db.Close();
				metaStartTime = DateTime.Now;
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelMeta.Text = metaStartTime.ToString(); }));
				folderMaker.CreateMetaDataFolders();
				this.BeginInvoke(new MethodInvoker(delegate() { this.labelMeta.Text = Convert.ToString(DateTime.Now.Subtract(metaStartTime)); }));
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error creating Jalrolio Folders", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Resets timerLocked so later timer ticks can go on after a failure. An error whose chain
		/// holds a ThreadAbortException, directly or as the base exception, is dropped silently.
		/// Otherwise it is logged and shown, with errorText as the prefix when one is given.
		/// </summary>
		private void HandleErrorExceptions(string errorText, Exception e)
		{
			timerLocked = false;
			//don't show any error messages if aborted due to thread abortion
			Exception exception = e;
			while(exception != null) 
			{
				if(exception.GetType().Equals(typeof(ThreadAbortException))
					|| (exception.GetBaseException() != null && exception.GetBaseException().GetType().Equals(typeof(ThreadAbortException))))
				{
					return;
				}
				exception = exception.InnerException;
			}
			if(errorText != null)
			{
				ExceptionHandler.HandleMethodException(errorText, e);
				MessageBox.Show(errorText + ": " + e.Message, "Jalrolio Scan Error");
			}
			else
			{
				ExceptionManager.Publish(e);
				MessageBox.Show(e.Message);
			}
		}

		//Standard method to display errors received from threads
		private void ThreadError(object sender, ThreadErrorArgs e)
		{
			// The scanner threads raise this; the wizard's controls are changed on its own thread.
			if (InvokeRequired) { BeginInvoke(new ThreadErrorHandler(ThreadError), sender, e); return; }
			// While a cancel is in progress, errors raised by stopped threads are ignored.
			if(canceling)
				return;

			//don't show any exceptions if aborted due to thread abortion
			Exception exception = e.ErrorException;
			// Checks the whole chain of inner exceptions, the same way as HandleErrorExceptions,
			// so thread aborts are never reported.
			while(exception != null) 
			{
				if(exception.GetType().Equals(typeof(ThreadAbortException))
					|| (exception.GetBaseException() != null && exception.GetBaseException().GetType().Equals(typeof(ThreadAbortException))))
				{
					return;
				}
				exception = exception.InnerException;
			}
			if(e.ErrorMessage != null)
			{
				ExceptionHandler.HandleMethodException(e.ErrorMessage, e.ErrorException);
				MessageBox.Show(e.ErrorMessage + ".  Aborting thread because of the following error: " + 
					e.ErrorException.Message, "Jalrolio Scan Error");
			}
			else
			{
				MessageBox.Show("Aborting thread because of the following error: " + 
					e.ErrorException.Message, "Jalrolio Scan Error");
				ExceptionManager.Publish(e.ErrorException);
			}
			
		}

		/// <summary>
		/// Sizes the overall bar for the contact count. Counts below 100 are scaled by 100 so each
		/// contact moves the bar visibly: for 7 contacts the maximum is 700 and the step is 100.
		/// </summary>
		private void ActScanStart(object sender, MetaActScanner.ActScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaActScanner.ActScanStartHandler(ActScanStart), sender, e); return; }
			try
			{
				progressBarOverall.Minimum = 0;

				//Optimize smooth progress
				if(e.TotalItemCount < 100)
				{
					progressBarOverall.Maximum = e.TotalItemCount * 100;
					progressBarOverall.Step = 100;
				}
				else
				{
					progressBarOverall.Maximum = e.TotalItemCount;
					progressBarOverall.Step = 1;
				}
				label_OverallStatus.Text = "Starting Act Scan...";
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing ACT! database: ", exc);
			}
		}
		public void ActContactScanStart(object sender, MetaActScanner.ActContactScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaActScanner.ActContactScanStartHandler(ActContactScanStart), sender, e); return; }
			try
			{
				label_OverallStatus.Text = "Scanning " + e.ContactName;
				// Advances the overall bar by one contact, using the step chosen in ActScanStart.
				progressBarOverall.PerformStep();
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing ACT! database", exc);
			}
		}
		private void ActItemScanStart(object sender, MetaActScanner.ActItemScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaActScanner.ActItemScanStartHandler(ActItemScanStart), sender, e); return; }
			try
			{
				label_Item.Text = "Scanning " + e.ItemName;
				// Advances the item bar by the step that ActContactItemsScanStart set for the
				// current contact.
				progressBarItems.PerformStep();
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing ACT! database", exc);
			}
		}

		/// <summary>
		/// Resizes the item bar for each contact's items, with the same rule as the overall bar:
		/// under 100 items the maximum is the count times 100 and the step is 100.
		/// </summary>
		private void ActContactItemsScanStart(object sender, MetaActScanner.ActContactItemsScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaActScanner.ActContactItemsScanStartHandler(ActContactItemsScanStart), sender, e); return; }
			try
			{
				//Setup up smooth progress
				progressBarItems.Minimum = 0;

				//Optimize smooth progress (though items seem to go in large strides)
				if(e.ItemCount < 100)
				{
					progressBarItems.Maximum = e.ItemCount * 100;
					progressBarItems.Step = 100;
				}
				else
				{
					progressBarItems.Maximum = e.ItemCount;
					progressBarItems.Step = 1;
				}
				label_Item.Text = "Starting Scan of " + e.ContactName + "'s " + e.ItemType + " Items...";
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing ACT! database", exc);
			}
		}

		private void ActFinishedScan(object sender, MetaActScanner.ActFinishedScanArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaActScanner.ActFinishedScanHandler(ActFinishedScan), sender, e); return; }
			try
			{
				// Fills both bars, and unchecking the Act box tells the next timer tick that this
				// phase is done.
				progressBarOverall.Value = progressBarOverall.Maximum;
				progressBarItems.Value = progressBarItems.Maximum;
				label_Item.Text = "Finished scanning items";
				label_OverallStatus.Text = "Finished scanning contacts";
				checkBoxAct.CheckState = CheckState.Unchecked;
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing ACT! database", exc);
			}
		}

		public void outlookScanStart(object sender, OutlookScanner.OutlookScanStartArgs e)
		{
			// Sets up the overall bar for the Outlook scan. Between 1 and 99 items the count is
			// scaled by 10 with a step of 10, so 40 items give a maximum of 400. Zero items show a
			// full bar at once. Larger counts use a step of 1.
			if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookScanStartHandler(outlookScanStart), sender, e); return; }
			try
			{
				//Setup up smooth progress
				progressBarItems.Step = 0;
				progressBarOverall.Minimum = 0;
				labelMailitemcount.Text = "0";

				int totalEntryCount = e.TotalItemCount;

				//Optimize smooth progress (though items seem to go in large strides)
				if(totalEntryCount < 100 && totalEntryCount > 0)
				{
					progressBarOverall.Maximum = totalEntryCount * 10;
					progressBarOverall.Step = 10;
				}
				else if(totalEntryCount == 0)
				{
					progressBarOverall.Maximum = 100;
					progressBarOverall.Value = 100;
				}
					
				else
				{
					progressBarOverall.Maximum = totalEntryCount;
					progressBarOverall.Step = 1;
				}
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error processing start of scan", exc);
			}
		}

		/// <summary>
		/// Shows the current item, cut to 47 characters plus "...", which makes 50. Whenever the
		/// overall bar's value is a multiple of 10, it also refreshes lastTimeText with a
		/// remaining-time estimate, and then advances the bars.
		/// </summary>
		public void outlookItemScanStart(object sender, OutlookScanner.OutlookItemScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookItemScanStartHandler(outlookItemScanStart), sender, e); return; }
			try
			{
				string truncatedItemName = e.ItemName;
				if((truncatedItemName != null) && 
					(truncatedItemName.Length > 50))
					truncatedItemName = truncatedItemName.Substring(0, 47) + "...";
				
				//Display scanner progress
				this.label_Item.Text = "Processing " +
					truncatedItemName;
				
				//Calculate time remaining
				if(progressBarOverall.Value == 0)
					lastItemScanned = DateTime.Now;
				else if(progressBarOverall.Value % 10 == 0)
				{
					try
					{
						if(radioButtonQuickMode.Checked)
						{
							// Quick mode assumes a fixed ten-minute budget (600000 ms) and
							// subtracts the share already covered. For a maximum of 20000, each
							// 10000 units cost 300000 ms, so at a value of 10000 about 5 min
							// remain. The text uses whole minutes, adds seconds only when under 5
							// minutes, and shows minutes only when there are no hours.
							int perTenthMin = 600000;
							
							//Calculate estimated time in milliseconds
							int total = progressBarOverall.Maximum;
							double estimatedMSForTenthPerc = perTenthMin / (total / 10000.0);

							//Find indicator item loop percentage(in tenth of percents)
							double estimatedMSForIndicator = estimatedMSForTenthPerc / 
								progressBarItems.Maximum;

							//Find total time remaining in milliseconds
							double totalcountTimeMS = Math.Floor(progressBarOverall.Value /
								10000.0) * estimatedMSForTenthPerc +
								(estimatedMSForIndicator * progressBarItems.Value);

							//Find the total estimated time in ms
							TimeSpan msTenMinute = new TimeSpan(0, 0, 10, 0, 0);

							//Find the expected time remaining
							TimeSpan ts = new TimeSpan(0, 0, 0, 0, 
								Convert.ToInt32(totalcountTimeMS));
							ts = msTenMinute.Subtract(ts);

							//Find the time in text
							lastTimeText = "Time remaining in Outlook scan: ";
							if(ts.Days > 0)
								lastTimeText += ts.Days + " day ";
							if(ts.Hours > 0)
								lastTimeText += ts.Hours + " hr ";
							if(ts.Hours == 0 && ts.Minutes > 0)
							{
								lastTimeText += ts.Minutes + " min ";
							}
							if(ts.Hours == 0 && ts.Minutes < 5)
							{
								if(ts.Seconds > 0) //Show seconds if less than 5 minutes
								{
									lastTimeText += ts.Seconds + " sec ";
								}
							}
						
						}
						else
						{
							// The other mode averages the seconds measured between checks. The
							// remaining units divided by 10 give the number of checks left, so
							// with a maximum of 500, a value of 200 and an average of 2 seconds,
							// 30 checks take 60000 ms, which is about 1 min.
							totalChecks++;
							//Calculate estimated time in milliseconds
							TimeSpan timeInterval = DateTime.Now.Subtract(lastItemScanned);
							double itemsRemaining = 
								Math.Round((double)((progressBarOverall.Maximum - 
								progressBarOverall.Value) / 10), 0);

							int itemsRemainingInt = Convert.ToInt32(itemsRemaining);

							//Find the total time remaining in milliseconds
							double timeIntervalMilliseconds = 
								Math.Round(timeInterval.TotalMilliseconds, 0);

							totalSecs += (timeIntervalMilliseconds / 1000);

							double estimatedMSPerMessage = totalSecs / totalChecks;
							double estimatedMSRemaining = 
								Math.Round(estimatedMSPerMessage * 1000 * 
									itemsRemainingInt, 0);
							int estimatedMSRemainingInt = 
								Convert.ToInt32(estimatedMSRemaining);

							//Find the expected time remaining
							TimeSpan ts = new TimeSpan(0, 0, 0, 0, 
								estimatedMSRemainingInt);

							//Find the time in text
							lastTimeText = "Time remaining in Outlook scan: ";
							if(ts.Days > 0)
								lastTimeText += ts.Days + " day ";
							if(ts.Hours > 0)
								lastTimeText += ts.Hours + " hr ";
							if(ts.Hours == 0 && ts.Minutes > 0)
							{
								lastTimeText += ts.Minutes + " min ";
							}
							if(ts.Hours == 0 && ts.Minutes < 5)
							{
								if(ts.Seconds > 0) //Show seconds if less than 5 minutes
								{
									lastTimeText += ts.Seconds + " sec ";
								}
							}

							
							lastItemScanned = DateTime.Now;
						}
					}
					catch 
					{
						//Do nothing
					}

				}
				// The last estimate is appended on every item, even when it was not recomputed on
				// this one.
				this.label_Item.Text += "\r\n" + lastTimeText;

				//Move the overall and item status indicator
				this.progressBarOverall.PerformStep();
				this.progressBarItems.PerformStep();
			}
			catch (Exception exc)
			{
				HandleErrorExceptions("Error start of scan of item", exc);
			}
		}
		#endregion
	}
}
