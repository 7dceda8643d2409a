/*
 * Drives the main explorer form's startup and shutdown, the Google Desktop results filter and its
 * advanced panel, the toolbar labels, the choice of list view handler for a tree node, the type
 * filter combo, and web searches started from nodes or list items. On load it restores saved
 * geometry from the mdPref preference store, picks a startup node and starts a news watcher plus a
 * five-second timer; on closing it writes state back to that same store. AssignListViewHandler
 * swaps listViewHandler by node type, and RefreshFilterList then fills the type combo from
 * whichever handler is current. Private helpers log through ExceptionHandler and rethrow, while
 * event handlers report through HandleEventException so errors stop at the UI event.
 */
using System;
using System.IO;
using System.Drawing;
using System.Data;
using System.Collections;
using System.Data.OleDb;
using System.ComponentModel;
using System.Windows.Forms;
using RssScannerLibraries;
using ActScannerLibraries;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using Win32Library;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for MetaDataExplorerMain.
	/// </summary>
	public partial class MetaDataExplorerMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Keeps the worker thread from a create-folders request in holdingThread so the closing
		/// handler can abort it later; marking it background means it won't keep the process alive
		/// on exit, and its priority is lowered below normal.
		/// </summary>
		private void BackgroundThreadRequest(object sender, MetaDataCreateFolders.BackgroundThreadRequestArgs e)
		{
			try
			{
				holdingThread = e.RunningThread;
				holdingThread.IsBackground = true;
				holdingThread.Priority = System.Threading.ThreadPriority.BelowNormal;
			}
			catch(Exception ex)
			{
				HandleEventException("Error submitting thread to background request", ex);
			}
		}


		#region Event Handlers

		/// <summary>
		/// Closes and disposes the splash first so it does not stay over the main window, then
		/// applies saved geometry, picks a startup node, starts news checking and opens the
		/// getting-started wizard when both flags are set.
		/// </summary>
		private void MetaDataExplorerMain_Load(object sender, System.EventArgs e)
		{
			try
			{	//  close splash screen
				if(splash != null)
				{
					splash.Close();
					splash.Dispose();
					splash = null;
				}

				//  turn off visual styles if XP
				WinXpStyle.FormLoad(sender, e, this);
				//  size and position form properly
				Hashtable formPref = mdPref.GetPrefForm(this.Name);
				// formPref is null when no entry is saved for this form name; the designer
				// position and size then stay.
				if(formPref != null)
				{
					if(formPref.Contains("WindowState"))
						this.WindowState = (FormWindowState)Enum.Parse(typeof(FormWindowState), (string)formPref["WindowState"]);
					// A stored value of zero or less falls back to the current one, while a
					// missing key leaves it at 0. Example: X=0, Y=40, Width=800, Height=600 keeps
					// the current X and moves the form to Y=40 at 800x600.
					int newX = 0, newY = 0, newW = 0, newH = 0;
					if(formPref.Contains("X"))
					{
						newX = Convert.ToInt32(formPref["X"]);
						if(newX <= 0)
							newX = this.Location.X;
					}
					if(formPref.Contains("Y"))
					{
						newY = Convert.ToInt32(formPref["Y"]);
						if(newY <= 0)
							newY = this.Location.Y;
					}
					if(formPref.Contains("Width"))
					{
						newW = Convert.ToInt32(formPref["Width"]);
						if(newW <= 0)
							newW = this.Size.Width;
					}
					if(formPref.Contains("Height"))
					{
						newH = Convert.ToInt32(formPref["Height"]);
						if(newH <= 0)
							newH = this.Size.Height;
					}
					Rectangle formSize = new Rectangle(newX, newY, newW, newH);
					// Bounds are applied only if both width and height came out positive, so a
					// saved entry without Width or Height leaves the form untouched even when X
					// and Y were stored.
					if(formSize.Width > 0 && formSize.Height > 0)
						this.SetBounds(formSize.X, formSize.Y, formSize.Width, formSize.Height);
				}

				// SetStartupNode is called only once the tree holds nodes.
				if(treeViewMain.Nodes.Count > 0)
					SetStartupNode();

				//  start news watcher
				if(rssWatcher == null)
				{
					// The null check means at most one watcher is created, so its two event
					// handlers are never subscribed twice.
					rssWatcher = new RssWatcher(db.Server, db.Database, db.DbType);
					// A stored interval of 0 becomes 30 minutes; a negative value is kept, so the
					// watcher is configured with it but never started.
					int checkMins = mdPref.GetPrefInt("CHECK NEWS MINUTE INTERVAL");
					if(checkMins == 0)
						checkMins = 30;
					rssWatcher.CheckSiteEvent += new RssScannerLibraries.RssWatcherCheckSiteEventHandler(this.rssWatcher_CheckSiteEvent);
					rssWatcher.FinishedEvent += new RssScannerLibraries.RssWatcherFinishedCheckEventHandler(this.rssWatcher_FinishedEvent);
					rssWatcher.MinsBetweenChecks = checkMins;
					if(checkMins > 0)
						rssWatcher.Start();

					//  see if should do it at startup
					newsTimer = new System.Timers.Timer(5000);
					// The 5000 ms timer calls newsTimer_Elapsed; it is started only when CHECK
					// NEWS ON STARTUP is true, which is the default when the preference is
					// missing.
					newsTimer.Elapsed += new System.Timers.ElapsedEventHandler(newsTimer_Elapsed);
					bool checkOnStart = mdPref.GetPrefBool("CHECK NEWS ON STARTUP", true);
					if(checkOnStart)
						newsTimer.Start();
				}

				//  if demo take out buy now button
				this.tbBuyNow.Visible = mdPref.GetPrefBool("DEMO MODE", false);

				//  show wiz if they already synced or scanned
				if(this.getStarted && this.scanresult)
					OpenGettingStarted();
			}
			catch(Exception ex)
			{
				HandleEventException("Error loading preferences for form on load", ex);
			}
		}

		/// <summary>
		/// Saves session state as the form closes: stops the held thread, signals a running sync
		/// listener to close, then stores the selected node, window geometry and all preferences.
		/// </summary>
		private void MetaDataExplorerMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				//  stop the listener closing thread
				try
				{
					// Only a live thread is aborted; a finished thread, or any failure in the
					// check, just drops the reference so closing carries on.
					if(holdingThread != null && holdingThread.IsAlive)
						holdingThread.Abort();
					else
						holdingThread = null;
				}
				catch
				{
					holdingThread = null;
				}

				if(mdPref != null)
				{
					//  if sync is running close it
					string outlookMode = mdPref.GetPref("OUTLOOK LISTENER MODE", "NORMAL");
					// Either SYNCHRONIZATION or SYNC counts as sync mode; the CLOSE status goes
					// into the preference store and is saved by WritePref below.
					if(outlookMode.Equals("SYNCHRONIZATION") || outlookMode.Equals("SYNC"))
						mdPref.SetPref("OUTLOOK LISTENER STATUS", "CLOSE");

					//  remember the last node that was selected
					if(treeViewMain != null && treeViewMain.SelectedNode != null && treeViewMain.SelectedNode.FullPath != null)
						mdPref.SetPref("LAST NODE", treeViewMain.SelectedNode.FullPath);

					//  save the size and position of this form
					mdPref.SetPref(this.Name, this.Text, this.Location.X, this.Location.Y, this.Size.Height, this.Size.Width, this.WindowState);

					//  write the preferences to disk
					mdPref.WritePref();
					// Runs after WritePref, so preferences reach disk before the refresh indexes
					// are cleared.
					mdPref.ClearRefreshIndexes();
				}
			}
			catch(Exception ex)
			{
				HandleEventException("Error setting preferences for form on exit", ex);
			}
		}

		#region Google Advanced Search Controls

		/// <summary>
		/// Hover image depends on panel state: index 12 while closed, 14 while open. MouseLeave and
		/// ShowGoogleAdvanced use 11 and 13 for the same two states, so all three must stay in
		/// step.
		/// </summary>
		private void pbAdvGoogle_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				if(!googleAdvancedVisible)
					pbAdvGoogle.Image = googleImageList.Images[12];
				else
					pbAdvGoogle.Image = googleImageList.Images[14];
			}
			catch{}
		}

		private void pbAdvGoogle_MouseLeave(object sender, System.EventArgs e)
		{
			try
			{
				if(!googleAdvancedVisible)
					pbAdvGoogle.Image = googleImageList.Images[11];
				else
					pbAdvGoogle.Image = googleImageList.Images[13];
			}
			catch{}
		}

		/// <summary>
		/// Toggles the advanced panel; googleAdvancedVisible holds the current state.
		/// </summary>
		private void pbAdvGoogle_Click(object sender, System.EventArgs e)
		{
			try
			{
				ShowGoogleAdvanced(!googleAdvancedVisible);
			}
			catch(Exception ex)
			{
				HandleEventException("Error showing google advanced search", ex);
			}
		}

		/// <summary>
		/// Builds a DataView RowFilter from the find box and the type combo, applies it to the
		/// table bound to dataGridGoogle and shows the matching row count.
		/// </summary>
		private void FilterGoogleResults()
		{
			try
			{
				string filter = "";

				//  set up text string filter
				if(textBoxGoogleFilter.Text != null && textBoxGoogleFilter.Text.Length > 0)
				{
					// Single quotes are doubled to stay inside the quoted LIKE literal, and * on
					// both sides matches anywhere in title, source or description. Example: O'Neil
					// gives ResultTitle LIKE '*O''Neil*' OR ResultSource LIKE '*O''Neil*' OR ...
					string findText = textBoxGoogleFilter.Text.Replace("'", "''");
					filter = "(ResultTitle LIKE '*" + findText + "*' OR ResultSource LIKE '*" 
						+ findText + "*' OR ResultDescription LIKE '*" 
						+ findText + "*') ";
				}

				//  set up type filter
				if(comboBoxGoogleTypes.Text != null && comboBoxGoogleTypes.Text.Length > 0 && comboBoxGoogleTypes.Text.IndexOf("All") < 0)
				{
					// The type clause is joined with AND only when a text clause is already
					// present.
					if(filter.Trim().Length > 0)
						filter += " AND ";

					// Combo text is matched by substring in this order, so the first hit wins:
					// Attachment is tested before Email, giving attachments alone, and Email then
					// covers read mail with and without attachments. Any text containing All skips
					// type filtering entirely.
					if(comboBoxGoogleTypes.Text.IndexOf("File") >= 0)
						filter += "(ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.File + " OR ResultType = " 
							+ (int)GoogleSearchLibraries.GoogleSearchResultType.ExcelFile + " OR ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.PDFFile 
							+ " OR ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.PowerPointFile + " OR ResultType = " 
							+ (int)GoogleSearchLibraries.GoogleSearchResultType.TextFile + " OR ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.WordFile + ")";
					else if(comboBoxGoogleTypes.Text.IndexOf("Attachment") >= 0)
						filter += "(ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.EmailReadWithAttachment + ")";
					else if(comboBoxGoogleTypes.Text.IndexOf("Email") >= 0)
						filter += "(ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.EmailRead + " OR ResultType = " 
							+ (int)GoogleSearchLibraries.GoogleSearchResultType.EmailReadWithAttachment + ")";
					else if(comboBoxGoogleTypes.Text.IndexOf("Webpage") >= 0)
						filter += "(ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.Web + ")";
					else if(comboBoxGoogleTypes.Text.IndexOf("Chat") >= 0)
						filter += "(ResultType = " + (int)GoogleSearchLibraries.GoogleSearchResultType.Chat + ")";
				}

				// moveData is null until results are bound; the filter is then built but not
				// applied.
				DataTable moveData = (DataTable)dataGridGoogle.DataSource;
				if(moveData != null && moveData.DefaultView != null)
				{
					// An empty filter string removes all row filtering. The label count then
					// reflects the full result set. Mono's grid breaks its current cell when rows
					// come into its bound list while that is empty: it is unbound for such a filter
					// and put on the first row.
					bool empty = dataGridGoogle.BindingContext[moveData].Position < 0;
					if(empty)
						dataGridGoogle.DataSource = null;
					moveData.DefaultView.RowFilter = filter;
					if(empty)
					{
						dataGridGoogle.DataSource = moveData;
						// Position 0 is set only when the new filter leaves rows, since an empty
						// view has no first row.
						if(moveData.DefaultView.Count > 0)
							dataGridGoogle.BindingContext[moveData].Position = 0;
					}
					// The count comes from the filtered view, so it shows matching rows, not the
					// full table.
					labelHold.Text = "Results from Google Desktop Search - " + moveData.DefaultView.Count.ToString() + " items";
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error filter google results", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Stores the state in googleAdvancedVisible, which the mouse handlers read, then shows or
		/// hides the five filter controls, sets the resting toggle image and makes the top panel 75
		/// or 30 pixels high.
		/// </summary>
		private void ShowGoogleAdvanced(bool visible)
		{
			try
			{
				googleAdvancedVisible = visible;

				if(visible)
				{
					labelGoogleFind.Visible = true;
					labelGoogleType.Visible = true;
					comboBoxGoogleTypes.Visible = true;
					textBoxGoogleFilter.Visible = true;
					buttonGoogleClear.Visible = true;
					this.pbAdvGoogle.Image = googleImageList.Images[13];
					this.panelGoogleTop.SetBounds(panelGoogleTop.Location.X, panelGoogleTop.Location.Y, panelGoogleTop.Size.Width, 75);
				}
				else
				{
					labelGoogleFind.Visible = false;
					labelGoogleType.Visible = false;
					comboBoxGoogleTypes.Visible = false;
					textBoxGoogleFilter.Visible = false;
					buttonGoogleClear.Visible = false;
					this.pbAdvGoogle.Image = googleImageList.Images[11];
					this.panelGoogleTop.SetBounds(panelGoogleTop.Location.X, panelGoogleTop.Location.Y, panelGoogleTop.Size.Width, 30);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error showing google advanced", ex);
				throw ex;
			}
		}

		#endregion

		#endregion


		/***********  support methods **************/

		#region private methods

		private void SetToolBarButtonsOn()
		{
			// Only label text changes here; no visibility is touched, tbGoogle keeps its label,
			// unlike SetToolBarText(true), and errors are logged without a rethrow.
			try
			{
				tbCreateNew.Text = "New Folder";
				tbShowAll.Text = "Show All";
				tbWorkspace.Text = "Add To Workspace";
				tbOrganize.Text = "Organize";
				tbWebSearch.Text = "Web Search";
				tbCheckNews.Text = "Receive News";
				tbAddNews.Text = "Add News";
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error setting tool bar buttons visible", ex);
			}
		}

		/// <summary>
		/// Sets the eight toolbar labels to their names or to empty text, inside SuspendLayout and
		/// ResumeLayout so layout is redone once.
		/// </summary>
		private void SetToolBarText(bool turnOnText)
		{
			try
			{
				tbTreeView.SuspendLayout();
				if(turnOnText)
				{
					tbCreateNew.Text = "New Folder";
					tbShowAll.Text = "Show All";
					tbWorkspace.Text = "Add To Workspace";
					tbOrganize.Text = "Organize";
					tbWebSearch.Text = "Web Search";
					tbCheckNews.Text = "Receive News";
					tbAddNews.Text = "Add News";
					tbGoogle.Text = "Google Desktop";
				}
				else
				{
					tbCreateNew.Text = "";
					tbShowAll.Text = "";
					tbWorkspace.Text = "";
					tbOrganize.Text = "";
					tbWebSearch.Text = "";
					tbCheckNews.Text = "";
					tbAddNews.Text = "";
					tbGoogle.Text = "";
				}
				// Resetting ButtonSize to 0x0 and toggling Wrappable off and on again forces the
				// toolbar to lay its buttons out anew for the changed label lengths.
				tbTreeView.ButtonSize = new Size(0,0);
				tbTreeView.Wrappable = false;
				tbTreeView.Wrappable = true;
				tbTreeView.ResumeLayout();
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error setting menu text", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Picks the handler class for the node's folder type and builds a new one only when the
		/// current handler is of another class, so a handler is reused across nodes of the same
		/// family. Returns false, with the handler unchanged, for unlisted types below
		/// FolderContainer.
		/// </summary>
		private bool AssignListViewHandler(ExplorerNode node)
		{
			try
			{
				// listViewHandler must already be set, since GetType is called on it before any
				// branch.
				Type viewType = listViewHandler.GetType();
				switch (node.nodeType)
				{
					//  file types
					case MetaDataFolderType.FileFolder:
					case MetaDataFolderType.NoteFolder:
					case MetaDataFolderType.OS_Directory:
					case MetaDataFolderType.OS_Drive:
					{
						if(!viewType.Equals(typeof(FileListViewDataHandler)))
							listViewHandler = new FileListViewDataHandler(listViewMain, db, ruleServer, imageHandler);

						break;
					}
					//  outlook types
					case MetaDataFolderType.EmailFolder:
					case MetaDataFolderType.TaskFolder:
					case MetaDataFolderType.EmailDefaultFolder:
					case MetaDataFolderType.TaskDefaultFolder:
					case MetaDataFolderType.ContentFolder:
					case MetaDataFolderType.ContactFolder:
					case MetaDataFolderType.ContactFolderCompany:
					case MetaDataFolderType.ContactFolderDistributionList:
					case MetaDataFolderType.ContactDefaultFolder:
					case MetaDataFolderType.NoteDefaultFolder:
					case MetaDataFolderType.JournalFolder:
					case MetaDataFolderType.JournalDefaultFolder:
					// the folders that the Outlook scan (009) files its items under
					case MetaDataFolderType.Outlook: case MetaDataFolderType.MailInbox: case MetaDataFolderType.MailFolder: case MetaDataFolderType.Task: case MetaDataFolderType.Journal: case MetaDataFolderType.OutlookItem:
					case MetaDataFolderType.Calendar: case MetaDataFolderType.CalendarYear: case MetaDataFolderType.CalendarMonth: case MetaDataFolderType.CalendarDay:
					{
						// The Outlook, ACT and MAPI families force Details view; the file family
						// and container nodes keep the current view.
						listViewMain.View = System.Windows.Forms.View.Details;
						if(!viewType.Equals(typeof(OutlookListViewDataHandler)))
							listViewHandler = new OutlookListViewDataHandler(listViewMain, db, ruleServer, imageHandler);

						break;
					}
					//  act types
					case MetaDataFolderType.ActContactFolder:
					case MetaDataFolderType.ActGroupFolder:
					case MetaDataFolderType.ActCompanyFolder:
					case MetaDataFolderType.ActHistoryFolder:
					case MetaDataFolderType.ActTaskFolder:
					// the folders that the ACT! scan (001) files its records under
					case MetaDataFolderType.ACT_Directory: case MetaDataFolderType.ACT_Company: case MetaDataFolderType.ACT_Contact: case MetaDataFolderType.ACT_Notes:
					case MetaDataFolderType.ACT_Activities: case MetaDataFolderType.ACT_Year: case MetaDataFolderType.ACT_Month: case MetaDataFolderType.ACT_Day:
					{
						listViewMain.View = System.Windows.Forms.View.Details;
						if(!viewType.Equals(typeof(ActListViewDataHandler)))
							listViewHandler = new ActListViewDataHandler(listViewMain, db, ruleServer, imageHandler);

						break;
					}
					//  Simple MAPI
					case MetaDataFolderType.SimpleMapiMessageFolder:
					case MetaDataFolderType.SimpleMapiLogFolder:
					case MetaDataFolderType.SimpleMapiAddressbookFolder:
					// the folders that the MAPI scan (012) files its messages under
					case MetaDataFolderType.MetaDataNamedFolder: case MetaDataFolderType.MetaDataMapiInbox: case MetaDataFolderType.MetaDataMapiContact:
					case MetaDataFolderType.MetaDataMapiCalendar: case MetaDataFolderType.MetaDataMapiYear: case MetaDataFolderType.MetaDataMapiMonth: case MetaDataFolderType.MetaDataMapiDay:
					{
						listViewMain.View = System.Windows.Forms.View.Details;
						if(!viewType.Equals(typeof(SimpleMapiListViewHandler)))
							listViewHandler = new SimpleMapiListViewHandler(listViewMain, db, ruleServer, imageHandler);

						break;
					}
					//  end of real folders
					//  start of "container" type nodes
					default:
					{
						// Relies on enum order: only values at or above FolderContainer are
						// containers, so a new enum value below that mark with no case here makes
						// the method return false.
						if(node.nodeType < MetaDataFolderType.FolderContainer)
							return false;
						if(!viewType.Equals(typeof(MetaDataListViewDataHandler)))
							listViewHandler = new MetaDataListViewDataHandler(listViewMain, db, ruleServer, imageHandler);
						break;
					}
				}
				// Removing before adding leaves exactly one ListViewUpdateCaller subscription even
				// when the same handler is reused for many nodes.
				listViewHandler.UpdateCaller -= new UpdateCallerHandler(ListViewUpdateCaller);
				listViewHandler.UpdateCaller += new UpdateCallerHandler(ListViewUpdateCaller);
				// CurrentNode is set last, after the update handler is wired.
				listViewHandler.CurrentNode = node;
				return true;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error assigning new list view handler", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Rebuilds the type combo from the current handler: All Types first, then entries starting
		/// with All in sorted order, then other names sorted, then extensions in the handler's
		/// order. Example: .doc, Email, All Mail, Contact gives All Types, All Mail, Contact,
		/// Email, .doc. An empty find box then gets placeholder text, and a kept one is reapplied
		/// through textBoxFilter_TextChanged.
		/// </summary>
		private void RefreshFilterList()
		{
			try
			{
				// Captured before Clear so the old selection can be restored when filters are
				// kept.
				string currTypeSel = this.comboBoxTypes.Text;
				comboBoxTypes.Items.Clear();
				this.comboBoxTypes.Text = "All Types";
				string[] itemTypes = listViewHandler.ReturnItemTypes();

				// Sorted is on only while plain names are added; turning it off keeps the later
				// appends and inserts where they are placed.
				comboBoxTypes.Sorted = true;
				ArrayList fileExts = new ArrayList();
				ArrayList allTypes = new ArrayList();
				for(int i = 0; i < itemTypes.GetLength(0); i++)
				{
					if(itemTypes[i].StartsWith("."))
						fileExts.Add(itemTypes[i]);
					else if(itemTypes[i].StartsWith("All"))
						allTypes.Add(itemTypes[i]);
					else
						comboBoxTypes.Items.Add(itemTypes[i]);
				}
				comboBoxTypes.Sorted = false;
				foreach(string ext in fileExts)
					comboBoxTypes.Items.Add(ext);
				allTypes.Sort();
				// Inserting at index 0 in reverse order leaves the sorted All entries in ascending
				// order at the top.
				for(int i = allTypes.Count - 1; i >= 0; i--)
				{
					string typeSel = (string)allTypes[i];
					comboBoxTypes.Items.Insert(0, typeSel);
				}
				//  insert default "All Types" at beginning
				comboBoxTypes.Items.Insert(0, "All Types");
				comboBoxTypes.SelectedIndex = 0;

                // CLEAR FILTERS ON NEW defaults to true, which selects All Types and empties the
                // find box.
                bool leaveClear = mdPref.GetPrefBool("CLEAR FILTERS ON NEW", true);
                if(!leaveClear)
				{
					//  if WAS a new search, try to preselect the combo
					if(comboBoxTypes.Items.Count > 0)
					{
						// The old type is matched by exact text; if it is gone, index 0 is used.
						int selIdx = comboBoxTypes.FindStringExact(currTypeSel);
						if(selIdx >= 0)
							comboBoxTypes.SelectedIndex = selIdx;
						else
							comboBoxTypes.SelectedIndex = 0;
					}
					// Called directly with null event args to reapply the type filter, so that
					// handler must not read its EventArgs.
					comboBoxTypes_SelectedIndexChanged(comboBoxTypes, null);
				}
				else
					comboBoxTypes.SelectedIndex = 0;
				//  clear filter text
				if(leaveClear)
					this.textBoxFilter.Text = null;

				//  associate the placeholder text
				if(this.textBoxFilter.Text == null || this.textBoxFilter.Text.Trim().Length == 0)
					this.textBoxFilter.Text = "<Type search text here>";
				else
					textBoxFilter_TextChanged(textBoxFilter, EventArgs.Empty);
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error refreshing filter list", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Starts a search for the node's text by passing a URL without a scheme to Process.Start.
		/// The text is wrapped in %22, an encoded double quote, for an exact phrase, after ':' and
		/// '\' are percent-encoded.
		/// </summary>
		private void WebSearch(ExplorerNode node)
		{
			try
			{
			//  get node text
				string searchStr = node.Text;
				searchStr = searchStr.Replace(":", "%3A");
				searchStr = searchStr.Replace("\\", "%5C");
                searchStr = "%22" + searchStr + "%22";
				if(node.nodeType == MetaDataFolderType.CompanyDirectory)
				{
					searchStr = searchStr.Replace(" ", "");
					searchStr = searchStr.Replace("%22", "");
					System.Diagnostics.Process.Start("www."+searchStr+".com");
				}
				else if(node.nodeType == MetaDataFolderType.Contact)
				{
					// For contacts under a company, the path is turned into two quoted phrases,
					// company and person. "Jalrolio\Companies\Acme\Contacts\Smith, Jo" gives
					// %22Acme%22 %22Smith%22 %22 Jo%22.
					if(node.FullPath.StartsWith("Jalrolio\\Companies"))
					{
						searchStr = node.FullPath;
						searchStr = searchStr.Replace("Jalrolio\\Companies\\", "%22");
						searchStr = searchStr.Replace("\\Contacts\\", "%22 %22");
						searchStr = searchStr.Replace(",", "%22 %22") + "%22";
					}
					else
						searchStr = searchStr.Replace(", ", "%22 %22") + "%22";
					System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
				}
                else if(node.nodeType == MetaDataFolderType.ContactDirectory)
                {
					// A comma followed by a space splits the name into separate quoted phrases.
					searchStr = searchStr.Replace(", ", "%22 %22") + "%22";
                    System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
                }
				else
				{
					// Other nodes add the parent's text as a second quoted phrase joined by +,
					// except when indexId is ROOT. Example: Budget under Finance gives
					// %22Budget%22+%22Finance%22.
					if(node.Parent != null && !node.indexId.Equals("ROOT"))
						searchStr = searchStr + "+%22" + node.Parent.Text + "%22";
					System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error launching web search", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Does the same as the node overload for a list item, keyed on ItemType strings. Only
		/// items whose exact runtime type is MetaDataListViewItem are searched; subclasses return
		/// at once.
		/// </summary>
		private void WebSearch(ListViewItem lvItem)
		{
			try
			{
				if(lvItem == null || !lvItem.GetType().Equals(typeof(MetaDataListViewItem)))
					return;
				MetaDataListViewItem mdItem = (MetaDataListViewItem)lvItem;
			//  get node text
				string searchStr = mdItem.Text;
				searchStr = searchStr.Replace(":", "%3A");
				searchStr = searchStr.Replace("\\", "%5C");
                searchStr = "%22" + searchStr + "%22";
				if(mdItem.ItemType.Equals("MDAttr_Company_Directory"))
				{
					searchStr = searchStr.Replace(" ", "");
					searchStr = searchStr.Replace("%22", "");
					System.Diagnostics.Process.Start("www."+searchStr+".com");
				}
				else if(mdItem.ItemType.Equals("MDAttr_Person"))
				{
					// Folder context comes from whichever list view has focus, listViewMain or
					// listViewHold; with neither focused, no search starts.
					ExplorerNode currNode = null;
					if(listViewMain.Focused)
						currNode = listViewHandler.CurrentNode;
					else if(listViewHold.Focused)
						currNode = listViewHandlerHold.CurrentNode;
					else
						return;
					if(currNode != null && currNode.FullPath.StartsWith("Jalrolio\\Companies"))
					{
						// The item text is appended to the folder path so the same company and
						// person split used for tree nodes applies.
						searchStr = currNode.FullPath + "\\" + mdItem.Text;
						searchStr = searchStr.Replace("Jalrolio\\Companies\\", "%22");
						searchStr = searchStr.Replace("\\Contacts\\", "%22 %22");
						searchStr = searchStr.Replace(",", "%22 %22") + "%22";
					}
					else
						searchStr = searchStr.Replace(", ", "%22 %22") + "%22";
					System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
				}
				else if(mdItem.ItemType.Equals("MDAttr_Person_Directory"))
				{
					searchStr = searchStr.Replace(", ", "%22 %22") + "%22";
					System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
				}
				else
				{
					ExplorerNode currNode = null;
					if(listViewMain.Focused)
						currNode = listViewHandler.CurrentNode;
					else if(listViewHold.Focused)
						currNode = listViewHandlerHold.CurrentNode;
					else
						return;
					// The current folder's parent text is added as a second phrase, as for tree
					// nodes, unless the folder's indexId is ROOT.
					if(currNode != null && currNode.Parent != null && !currNode.indexId.Equals("ROOT"))
						searchStr = searchStr + "+%22" + currNode.Parent.Text + "%22";
					System.Diagnostics.Process.Start("www.google.com/search?hl=en&lr=&ie=UTF-8&oe=UTF-8&q=" + searchStr);
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error launching web search", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Opens a non-modal WebServiceResultsForm for the node's raw text, with no encoding
		/// applied.
		/// </summary>
		private void ConsumeWebService(ExplorerNode node)
		{
			try
			{
			//  get node text
				string searchStr = node.Text;

				WebServiceResultsForm wsForm = new WebServiceResultsForm(searchStr);
				wsForm.Show();
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error consuming web service", ex);
				throw ex;
			}
		}

		#endregion
	}
}
