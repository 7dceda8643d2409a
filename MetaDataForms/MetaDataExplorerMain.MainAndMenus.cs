/*
 * Starts the application and handles the main window's menu and context-menu commands. Main reads
 * connection and mail settings, may start the database server, shows a splash form and runs a
 * registration check that can open a registration dialog before it runs the explorer form. Almost
 * every handler delegates to the shared tree and list handlers, the db and ruleServer fields or a
 * scanner dialog, and routes any failure to HandleEventException. Most handlers that run a scan or
 * change folders end with treeViewHandler.PopulateRootNodes so the tree is rebuilt after the
 * dialog closes. The first-run scan and the refresh commands stop refreshTimer while they work,
 * and the first-run scan also stops checkListenersTimer and rssWatcher.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Drawing;
using System.Configuration;
using System.ComponentModel;
using System.Windows.Forms;
using System.Web.Mail;
using System.Data;
using System.Data.SqlClient;
using System.IO.Ports;
using System.ServiceProcess;
using System.Timers;
using System.Resources;

using Microsoft.Win32;
using ActDatabaseLibraries;
using ActScannerLibraries;
using OutlookLibraries;
using OutlookScannerLibraries;
using SimpleMapiLibrary;
using SimpleMapiScannerLibraries;
using GoogleSearchLibraries;
using RssScannerLibraries;
using MetaDataServices;
using MetaDataForms;
using MetaDataControls;
using MetaDataExceptionManagement;
using Win32Library;


namespace MetaDataForms
{
	public partial class MetaDataExplorerMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Entry point. Settings come from the app config, and the database start is called only
		/// for the one DBType value checked here. The SMTP server set here is the one the mail
		/// fallbacks in the referral and support handlers send through. Any exception during
		/// startup, or one escaping Application.Run, is logged and shown in a message box, and then
		/// Main returns and the process ends.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			try
			{
				string server = ConfigurationSettings.AppSettings["Server"];
				string database = ConfigurationSettings.AppSettings["Database"];
				string dbtype = ConfigurationSettings.AppSettings["DBType"];
				if(dbtype == "MSDE"){MetaUtilityLibrary.startDatabase(server);}
				SmtpMail.SmtpServer = ConfigurationSettings.AppSettings["SmtpServer"];

				Application.EnableVisualStyles();
				Application.DoEvents();

				// The splash form is created and painted before the license check and the main
				// form's construction, so it is visible during that work; Update forces the paint
				// at once. splash is a static field of the form class.
				splash = new SplashScreen();
				splash.Show();
				splash.Update();

				MetaDataPref mdPref = MetaDataPref.GetMetaDataPref();
				GetVol l = new GetVol();
				// CheckReg's result gates the whole check: only values below 1 enter the block, so
				// a positive period skips the license code and any dialog.
				int LicensePeriod = l.CheckReg();
				if(LicensePeriod < 1)
				{
					string license = l.GetLicense();
					bool ProgramLicense = false;
					bool displayTrial = true;
					bool unRegistered = false;
					
					// A license string shorter than 10 characters counts as unregistered, and the
					// length test also guarantees that Substring(8,2) below has indexes 8 and 9 to
					// read. Only licenses of 10 or more characters read the LICENSE PROMPT
					// preference, so NEVER cannot suppress the dialog for an unregistered copy.
					if(license.Length < 10)
					{
						unRegistered = true;
					}
					else
					{
						if(license.Substring(8,2) == "03")
						{
							ProgramLicense = true;
						}
						string prompt = mdPref.GetPref("LICENSE PROMPT");
						if(prompt == "NEVER")
						{
							displayTrial = false;
						}
					}
					if(displayTrial)
					{
						// The dialog opens unless a program license is held with a period of -21
						// or more. Example: with a program license and LicensePeriod -5 all three
						// tests are false and no dialog appears; with -22 the third test is true
						// and it opens. Without a program license, any period below 1 opens it. It
						// is modal, so the main form starts only after it closes.
						if(unRegistered || (ProgramLicense == false) || ((ProgramLicense == true) && (LicensePeriod < -21)))
						{
							MetaDataRegister reg = new MetaDataRegister();
							reg.ShowDialog();
						}
					}

				}


				Application.Run(new MetaDataExplorerMain());
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error starting application", e);
				MessageBox.Show("Error starting up application. See error log for details: " + e.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void MetaDataExplorerMain_Resize(object sender, System.EventArgs e)
		{
			try
			{
				// Keeps the list's left and top edges and its height, and stretches its width to
				// the form's width less 7 pixels; e.g. a form 900 wide with the list at X 250
				// gives a width of 643.
				listViewMain.SetBounds(listViewMain.Bounds.X,listViewMain.Bounds.Y,this.Width - listViewMain.Bounds.X - 7,listViewMain.Height);
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error resizing window", ex);
            }
		}


		private void menuItemContextGoTo_Click(object sender, System.EventArgs e)
		{
			try
			{
				// sender is cast to MenuItem, so this handler can only be wired to menu items; the
				// menu text picks both the toolbar button's label and the target folder.
				MenuItem currentMenu = (MenuItem) sender;
				// If opertaing system is XP or greater then put ...
				if((Environment.OSVersion.Version.Major > 4) && (Environment.OSVersion.Version.Minor > 0) )
				{
					// The version test needs a major above 4 and a minor above 0: version 5.1 gets
					// the four-dot suffix, while 5.0 and 6.0 do not.
					tbGoTo.Text = currentMenu.Text + "....";
				}
				else
				{
					tbGoTo.Text = currentMenu.Text;
				}

				// Matching is on the exact menu text, so a renamed menu item falls through this
				// switch: the label above still changes but the icon, tooltip and view do not.
				// Image indexes point into the toolbar's image list. Today is reached by a tree
				// path under the calendar node, not through ShowMetaDataFolder.
				switch (currentMenu.Text)
				{
					case "Go To Companies":
						tbGoTo.ImageIndex = 19;
						tbGoTo.ToolTipText = "Go To Companies Directory";
						this.ShowMetaDataFolder("Companies");
						break;
					case "Go To Contacts":
						tbGoTo.ImageIndex = 20;
						tbGoTo.ToolTipText = "Go To Contacts Directory";
						this.ShowMetaDataFolder("Contacts");
						break;
					case "Go To News Sites":
						tbGoTo.ImageIndex = 34;
						tbGoTo.ToolTipText = "Go To News Sites Directory";
						this.ShowMetaDataFolder("News Sites");
						break;
					case "Go To Groupings":
						tbGoTo.ImageIndex = 32;
						tbGoTo.ToolTipText = "Go To Groupings Directory";
						this.ShowMetaDataFolder("Groupings");
						break;
					case "Go To Projects":
						tbGoTo.ImageIndex = 33;
						tbGoTo.ToolTipText = "Go To Projects Directory";
						this.ShowMetaDataFolder("Projects");
						break;
					case "Go To Scanned Content":
						tbGoTo.ImageIndex = 35;
						tbGoTo.ToolTipText = "Go To Scanned Content Directory";
						this.ShowMetaDataFolder("Scanned Content");
						break;
					case "Go To Types":
						tbGoTo.ImageIndex = 36;
						tbGoTo.ToolTipText = "Go To Types Directory";
						this.ShowMetaDataFolder("Types");
						break;
					case "Go To Web Sites":
						tbGoTo.ImageIndex = 37;
						tbGoTo.ToolTipText = "Go To Web Sites Directory";
						this.ShowMetaDataFolder("Web Sites");
						break;
					case "Go To Workspace":
						tbGoTo.ImageIndex = 30;
						tbGoTo.ToolTipText = "Go To Workspace Directory";
						this.ShowMetaDataFolder("Workspace");
						break;
					case "Go To Today":
						tbGoTo.ImageIndex = 31;
						tbGoTo.ToolTipText = "Go To Today";
						treeViewHandler.GoToNode(@"Jalrolio\Calendar\Today");
						break;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error with Go To button", ex);
            }
		}

		private void menuItemAddToFavs_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.AddToWorkspace();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error adding item to Workspace", ex);
            }
		}

		private void menuItemGoToFavs_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Navigation here only sets SelectedNode; no list refresh is called, unlike
				// menuItemHome_Click, which refreshes the list itself.
				ExplorerNode workspaceNode = GetWorkspaceNode();
				this.treeViewMain.SelectedNode = workspaceNode;
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error going to Workspace", ex);
            }
		}

		private void menuItemFirstScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Background refresh, listener checks and the RSS watcher are stopped before the
				// startup scanner runs, and are restarted only when it succeeds; after a failed
				// scan they stay stopped. Status panel 1 is cleared first.
				refreshTimer.Stop();
				checkListenersTimer.Stop();
				rssWatcher.Stop();
				this.statusBar1.Panels[1].Text = "";
				bool foundAll = this.openStartupScanner();
				if(foundAll)
				{
					// On success the list target is reset and refresh indexes are cleared when
					// preferences are loaded, and the tree moves to today's calendar node before
					// the timers resume.
					SetTargetListView(false);
					if(mdPref != null)
						mdPref.ClearRefreshIndexes();	

					treeViewHandler.GoToNode(@"Jalrolio\Calendar\Today");

					refreshTimer.Start();
					checkListenersTimer.Start();
					rssWatcher.Start();
				}
				else
				{
					MessageBox.Show("Error in your scan. retry?", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening Startup Scanner Window", ex);
            }
		}
		private bool openStartupScanner()
		{
			try
			{
				string outlookRootNode = null;
				// Only top-level tree nodes are searched, for one whose text is exactly this
				// label, and its uniqueId is taken; if none matches, null is passed to the scanner
				// form.
				for(int i=0;i<this.treeViewMain.Nodes.Count; i++)
				{
					if(this.treeViewMain.Nodes[i].Text.Equals(@"Outlook Items"))
					{
						outlookRootNode = ((ExplorerNode)this.treeViewMain.Nodes[i]).uniqueId;
						break;
					}
				}
				StartupScannerForm sForm = new StartupScannerForm(db, ruleServer, smallImageList, largeImageList, outlookRootNode);
				// The dialog is modal, so everything below runs after the scan finishes; it is
				// disposed at once.
				sForm.ShowDialog();
				sForm.Dispose();
				sForm=null;

				//Check to make sure folders exist
				int fCount = treeViewHandler.PopulateRootNodes();
				// Setup counts as complete only when PopulateRootNodes reports exactly one root
				// folder; zero, or two and more, bring up the retry prompt. Yes calls this method
				// again, reopening the scanner, and returns that result; No returns false, so the
				// caller leaves the timers stopped.
				if ((fCount == 0)||(fCount > 1))
				{
					if (MessageBox.Show("Warning, your scan did not complete properly. Jalrolio is not properly set up. Do not continue. Do you want to retry your scan?", "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) == DialogResult.Yes)
					{
						return this.openStartupScanner();
					}
					else
					{
						return false;
					}
				}
				return true;
			}
			catch(Exception ex)
			{
				// Exceptions are logged and turned into false, so the caller shows its own retry
				// message as well.
				this.HandleEventException("Error opening startup form", ex);
				return false;
            }
		}
		
		private void menuItemViewItem_Click(object sender, System.EventArgs e)
		{
			try
			{
				MenuItem currentMenu = (MenuItem) sender;
			
				// Works like a radio group: every item in the View menu is unchecked, then the
				// clicked one is checked. Text matching none of the four names falls back to
				// LargeIcon.
				for(int i=0;i<menuItemView.MenuItems.Count;i++)
					menuItemView.MenuItems[i].Checked = false;
				currentMenu.Checked = true;
				if(currentMenu.Text.Equals("Large Icon"))
					this.listViewMain.View = View.LargeIcon;
				else if(currentMenu.Text.Equals("Small Icon"))
					this.listViewMain.View = View.SmallIcon;
				else if(currentMenu.Text.Equals("List"))
					this.listViewMain.View = View.List;
				else if(currentMenu.Text.Equals("Details"))
					this.listViewMain.View = View.Details;
				else
					this.listViewMain.View = View.LargeIcon;

				// The preference stores the menu text, not the View value; for unmatched text that
				// text is stored even though LargeIcon was applied.
				mdPref.SetPref(@"MDX:FileListView",currentMenu.Text);

			}
			catch(Exception ex)
			{
				this.HandleEventException("Error changing ListView default view", ex);
            }
		}
		private void menuItemScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Each scan gets a fresh MetaDataManager over the shared db and ruleServer, and
				// the tree is rebuilt after the modal dialog closes so new folders appear.
				MetaDataManager mdManager = new MetaDataManager(db, ruleServer);
				MetaScannerForm mdScanner = new MetaScannerForm(db, mdManager);
				mdScanner.ShowDialog();
				mdScanner.Dispose();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error running scan on file system", ex);
            }
		}

		private void menuItemRefreshAll_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The refresh timer is stopped while the roots are rebuilt and the refresh indexes
				// cleared, then restarted before the startup node is selected again.
				refreshTimer.Stop();
				treeViewHandler.PopulateRootNodes();
				if(mdPref != null)
					mdPref.ClearRefreshIndexes();
				refreshTimer.Start();
				SetStartupNode();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error refreshing treeview", ex);
            }
		}
		private void menuItemRefresh_Click(object sender, System.EventArgs e)
		{
			try
			{
				refreshTimer.Stop();
				// Refreshes up to three views: the selected tree node, the main list's current
				// node and the hold list's current node, the last with false as its extra
				// argument. Each is skipped when its handler or node is null.
				if(treeViewMain.SelectedNode != null)
					if(treeViewHandler != null)
						treeViewHandler.Refresh(treeViewMain.SelectedNode);
				if(listViewHandler != null)
					if(listViewHandler.CurrentNode != null)
						listViewHandler.Refresh(listViewHandler.CurrentNode);
				if(listViewHandlerHold != null)
					if(listViewHandlerHold.CurrentNode != null)
						listViewHandlerHold.Refresh(listViewHandlerHold.CurrentNode, false);
				// Status panel 0 is recomputed from the main list only, e.g. "12 Items; 3
				// Selected".
				this.statusBar1.Panels[0].Text = this.listViewMain.Items.Count + " Items; " + this.listViewMain.SelectedItems.Count + " Selected";
				refreshTimer.Start();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error refreshing treeview", ex);
            }
		}

		private void menuItemActScanner_Click(object sender, System.EventArgs e)
		{
			try
			{
				MetaDataManager mdManager = new MetaDataManager(db, ruleServer);

				bool continueScanning = false;
				string actRootNode = null;
				// Earlier data is found in one of two places: a top-level node with this scanner's
				// label, or, when none is found there, a folder at the nested path looked up in
				// the database. Either one gives a non-null actRootNode; actFolder is set only in
				// the nested case.
				for(int i=0;i<this.treeViewMain.Nodes.Count; i++)
				{
					if(this.treeViewMain.Nodes[i].Text.Equals("ACT! Data"))
					{
						actRootNode = ((ExplorerNode)this.treeViewMain.Nodes[i]).uniqueId;
						break;
					}
				}
				// Add Content's folder creation moves "ACT! Data" under Jalrolio.
				MetaDataFolder actFolder = null;
				if(actRootNode == null)
					actFolder = db.GetFolderByPath("ROOT", @"Jalrolio\ACT! Data");
				if(actFolder != null)
					actRootNode = actFolder.FolderId;
				// With no earlier data the scan starts without asking; otherwise the user must
				// confirm the deletion, and No is the default button, so Enter cancels.
				if(actRootNode == null)
					continueScanning = true;
				else
				{
					DialogResult result = MessageBox.Show("This will delete all your current ACT! Folders before rescanning.  Are you sure you want to continue?"	,"WARNING!" ,MessageBoxButtons.YesNo ,MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
					if(result == DialogResult.Yes)
						continueScanning = true;
				}
				if(continueScanning)
				{
					// A rescan files into the indexes of the last one, which hold its items: as Add
					// Content does over existing data, the manager looks them up.
					if(actRootNode != null)
					{
						mdManager.QueryDatabaseForData = true;
						mdManager.InsertBatchSize = 0;
					}
					// actRootNode, possibly null, tells the scanner form where the earlier data
					// lives.
					ActScannerForm actScanner = new ActScannerForm(db, mdManager, actRootNode);
					actScanner.ShowDialog();
					actScanner.Dispose();
					// The rescan of the folders under Jalrolio takes their place there.
					MetaDataFolder rescanned = db.GetFolderByPath("ROOT", "ACT! Data");
					if(actFolder != null && rescanned != null)
					{
						db.UpdateFolderRoot(rescanned.FolderId, false);
						mdManager.AttachSubFolderToFolder(db.GetFolderByPath("ROOT", "Jalrolio").FolderId, rescanned.FolderId);
						mdManager.FlushAll();
					}
					treeViewHandler.PopulateRootNodes();
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error processing act scanning", ex);
            }
		}

		private void menuItemOutlookScanner_Click(object sender, System.EventArgs e)
		{
			try
			{
				MetaDataManager mdManager = new MetaDataManager(db, ruleServer);
				string outlookRootNode = null;
				int i;
				// Same top-level search as the startup scanner; the MAPI scanner below looks for
				// the same label, so both scanners receive the same root id, or null when it is
				// absent.
				for(i=0;i<this.treeViewMain.Nodes.Count; i++)
				{
					if(this.treeViewMain.Nodes[i].Text.Equals("Outlook Items"))
					{
						outlookRootNode = ((ExplorerNode)this.treeViewMain.Nodes[i]).uniqueId;
						break;
					}
				}
				OutlookScannerForm osForm = new OutlookScannerForm(db, mdManager, smallImageList, largeImageList, outlookRootNode);
				osForm.ShowDialog();
				osForm.Dispose();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening outlook scanner", ex);
            }
		}

		private void menuItemMapiScanner_Click(object sender, System.EventArgs e)
		{
			try
			{
				MetaDataManager mdManager = new MetaDataManager(db, ruleServer);
				string mapiRootNode = null;
				int i;
				for(i=0;i<this.treeViewMain.Nodes.Count; i++)
				{
					if(this.treeViewMain.Nodes[i].Text.Equals("Outlook Items"))
					{
						mapiRootNode = ((ExplorerNode)this.treeViewMain.Nodes[i]).uniqueId;
						break;
					}
				}
			
				MapiScannerForm msForm = new MapiScannerForm(db, mdManager, mapiRootNode);
				msForm.ShowDialog();
				msForm.Dispose();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening outlook scanner", ex);
            }
		}

		private void menuItemWebServiceSetup_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Shown modeless with Show, so the main window stays usable while it is open.
				WebServiceSetup setUpWebService = new WebServiceSetup();
				setUpWebService.Show();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening preferences", ex);
            }
		}

		private void menuItemCreateMetaData_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Opens a separate MetaDatabase from the config settings instead of using the db
				// field. Its BackgroundThreadRequest event is wired to this form's handler before
				// the modal dialog opens.
				string server = ConfigurationSettings.AppSettings["Server"];
				string database = ConfigurationSettings.AppSettings["Database"];
				MetaDatabase db = new MetaDatabase(server, database );
				MetaDataCreateFolders mdCreateFolders = new MetaDataCreateFolders(db);
				mdCreateFolders.BackgroundThreadRequest += new MetaDataCreateFolders.BackgroundThreadRequestHandler(BackgroundThreadRequest);
				mdCreateFolders.ShowDialog();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new metadata folders", ex);
            }
		}

		private void menuItemClearDatabase_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Clears the tables at once, with no confirmation prompt, then rebuilds the tree
				// from the emptied data.
				db.ClearTables();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening Startup Scanner Window", ex);
            }
		}

		private void menuItemVFolders_Click(object sender, System.EventArgs e)
		{
			try
			{
				MenuItem currentMenu = (MenuItem) sender;
				// The check mark toggles first, so UpdateVirtualFoldersToDisplay and the rebuild
				// both run after the change.
				currentMenu.Checked = !currentMenu.Checked;
				this.UpdateVirtualFoldersToDisplay();
				treeViewHandler.PopulateRootNodes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error setting vitual folders to display", ex);
            }
		}

		private void menuItemReIndex_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Drop runs before create; if dropping throws, creation is skipped and the error
				// is logged.
				db.DropAllIndexes();
				db.CreateAllIndexes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error reindexing database", ex);
            }
		}

		private void menuItemDropIndexes_Click(object sender, System.EventArgs e)
		{
			try
			{
				db.DropAllIndexes();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error dropping database indexes", ex);
            }
		}

		private void menuItemCopyHere_Click(object sender, System.EventArgs e)
		{
			try
			{
				// dragDropArgs holds a pending drop's arguments; null makes the click do nothing.
				// It is cleared after use, so a second click also does nothing.
				if(dragDropArgs != null)
				{
					Cursor.Current = Cursors.WaitCursor;

					// Drag coordinates are in screen space, so PointToClient converts them before
					// GetNodeAt finds the target node. The copy goes through the clipboard: the
					// selected list items are copied, replacing its contents, then pasted onto
					// that node.
					ExplorerNode destinationNode = (ExplorerNode) this.treeViewMain.GetNodeAt(this.treeViewMain.PointToClient(new Point(dragDropArgs.X, dragDropArgs.Y)));
					this.listViewHandler.CopyListViewItemsToClipboard();
					this.listViewHandler.PasteListViewItemsFromClipboard(destinationNode);
					
					this.dragDropArgs = null;
					Cursor.Current = Cursors.Default;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error processing drag copy", ex);
            }

		}

		private void menuItemMoveHere_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(dragDropArgs != null)
				{
					Cursor.Current = Cursors.WaitCursor;

					// A move is handed whole to treeViewHandler.DragDrop, with the tree as the
					// control and the saved arguments.
					this.treeViewHandler.DragDrop(this.treeViewMain, dragDropArgs);
					
					this.dragDropArgs = null;
					Cursor.Current = Cursors.Default;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error processing drag move", ex);
            }
		}

		private void menuItemNodeLabelEdit_Click(object sender, System.EventArgs e)
		{
		}

		private void menuItemCleanUpIndexes_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				// The wait cursor covers the cleanup, and the returned count picks the message: 0
				// gives the no-duplicates notice, while e.g. 4 gives "Successfully cleaned up 4
				// indexes."
				int numIndexesRemoved = this.db.CleanUpDuplicateIndexes();
				Cursor.Current = Cursors.Default;
				if(numIndexesRemoved == 0)
				{
					MessageBox.Show("No duplicate indexes found.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				else
				{
					MessageBox.Show("Successfully cleaned up " + numIndexesRemoved + " indexes.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error cleaning up duplicate indexes", ex);
            }
		}

		private void menuItemNewGroup_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.OpenCreateGroup();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new metadata folders", ex);
            }
		}

		private void menuItemClearRules_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Fetches the rule server again into the shared ruleServer field before clearing,
				// so later managers built from that field get this instance; Write runs after the
				// clear.
				ruleServer = MetaDataRuleServer.GetRuleServer();
				ruleServer.ClearRules();
				ruleServer.Write();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error clearing rules", ex);
            }
		}

		private void menuItemUnassigned_Click(object sender, System.EventArgs e)
		{
			try
			{
				MenuItem currentMenu = (MenuItem) sender;
				// The clicked item is toggled, but the value passed on is read from
				// menuItemUnassigned, so the handler expects the sender to be that item. With no
				// tree handler yet, only the check mark changes.
				currentMenu.Checked = !currentMenu.Checked;
				if(treeViewHandler != null)
					treeViewHandler.ShowUnassigned = menuItemUnassigned.Checked;
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error showing unassinged", ex);
            }
		}

		private void menuItemSendMail_Click_1(object sender, System.EventArgs e)
		{
			try
			{
				// The selected node is cast to ExplorerNode; with nothing selected, null is passed
				// on to SendMailToContact.
				ExplorerNode currentNode = (ExplorerNode) this.treeViewMain.SelectedNode;
				SendMailToContact(currentNode);
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error processing edit treeview text event", ex);
            }
		}

		private void menuItemAbout_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The about screen receives this form's window handle and is shown modeless.
				AboutScreen aboutScreen = new AboutScreen(this.Handle);
				aboutScreen.Show();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error displaying about window", ex);
            }
		}

		private void menuItemRefer_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The recipient is empty and cc, bcc and attachment are null; on the MAPI path the
				// ShowDialog flag opens the compose window, where the user can enter an address.
				string toAddress = "";
				string cc = null;
				string bcc = null;
				string subject = @"Check out JalroLio";
				string messageToSend = "Referral message";
				string attachmentItem = @"";
				string attachment = null;

				ExplorerNode currentNode = (ExplorerNode) this.treeViewMain.SelectedNode;
			
				if( (currentNode.nodeType == MetaDataFolderType.MetaData_Folder) || 
					(currentNode.nodeType == MetaDataFolderType.MetaData_CompanyFolder) || 
					(currentNode.nodeType == MetaDataFolderType.MetaData_ContactFolder) || 
					(currentNode.nodeType == MetaDataFolderType.MetaData_NewsSourceFolder) || 
					(currentNode.nodeType == MetaDataFolderType.MetaData_ProjectFolder) )
				{
				}

				//Check to see if outlook exists
				bool isOutlookInstalled = OutlookUtilityLibrary.IsOutlookInstalled();
				// Delivery tries the Outlook connection when IsOutlookInstalled reports it;
				// otherwise it opens a new simple MAPI session with the compose dialog, and if
				// that throws, the error is logged and the message goes by SMTP with the sender
				// and port taken from config.
				if(isOutlookInstalled) 
				{
					OutlookConnection oc = new OutlookConnection();
					oc.Open();
					oc.SendMail(toAddress, subject, messageToSend, attachmentItem, attachment, cc, bcc);
					oc.Close();
					oc = null;
				}
				else
				{
					try 
					{
						SimpleMapiConnection smc = new SimpleMapiConnection(this.Handle, (int)LogonFlags.OpenNewSession);
						smc.Open();
						smc.SendMail(toAddress, subject, messageToSend, attachment, cc, bcc, (int)SendMailFlags.ShowDialog);
						smc.Close();
						smc = null;
					}
					catch(Exception ex)
					{
						//Send Mail directly through mail server
						// mapi is not standard on all platforms. (Terminal Server)
						ExceptionHandler.HandleMethodException("Error opening simple mapi mail message", ex);
						// SMTP is the last fallback, to the server that Main set from the settings.
						System.Web.Mail.MailMessage msg = new System.Web.Mail.MailMessage();
						msg.From = ConfigurationSettings.AppSettings["MailFrom"];
						msg.Fields["http://schemas.microsoft.com/cdo/configuration/smtpserverport"] = ConfigurationSettings.AppSettings["SmtpServerPort"];
						msg.Subject = subject;
						msg.To = toAddress;
						msg.Body = messageToSend;
						// attachment is null in this handler, so the SMTP message carries no
						// attachment.
						if(attachment != null)
						{
							MailAttachment attach = new MailAttachment(attachment); 
							msg.Attachments.Add(attach);
						}
						SmtpMail.Send(msg);
					}

				}

			}
			catch(Exception ex)
			{
				this.HandleEventException("Error sending email to contact", ex);
            }
		}

		private void menuItemGotoWeb_Click(object sender, System.EventArgs e)
		{
			try
			{
				ExplorerNode currentNode = (ExplorerNode) this.treeViewMain.SelectedNode;
				
				// The support page address is built and passed to Process.Start, which opens it
				// with the system's default handler.
				string url = "";
				url = @"http://";
				url += @"www.organizer.example/support/supportform.html";

				System.Diagnostics.Process.Start(url);

			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening website", ex);
            }
		}

		private void menuItemServices_Click(object sender, System.EventArgs e)
		{
			try
			{
				JalrolioServices serviceSetup = new JalrolioServices();
				serviceSetup.Show();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening up services", ex);
            }
		}

		private void menuItemTechSupport_Click(object sender, System.EventArgs e)
		{
			try
			{
				
				Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				string toAddress = "support@organizer.example";
				string cc = null;
				string bcc = null;
				string subject = "Jalrolio Organizer Support Request";
				string attachment = "";

				// The log file path is attached only when the file exists; a missing file sets it
				// to null, so no attachment is added on any delivery path.
				string attachmentItem = MetaUtilityLibrary.GetLogFile();
				if(attachmentItem != null)
				{
					System.IO.FileInfo fi = new System.IO.FileInfo(attachmentItem);
					if(!fi.Exists)
					{
						attachmentItem = null;
					}
				}
				//Check to see if outlook exists
				bool isOutlookInstalled = OutlookUtilityLibrary.IsOutlookInstalled();
				if(isOutlookInstalled) 
				{
					// The Outlook body uses HTML <br> breaks, while the MAPI and SMTP body below
					// uses CRLF line breaks.
					string messageToSend = "Jalrolio Technical Support Request<br><br>Description:<br><br>Can you reproduce the problem(Yes/No)?<br><br>Does the application crash(Yes/No)?";
					OutlookConnection oc = new OutlookConnection();
					oc.Open();
					oc.SendMail(toAddress, subject, messageToSend, attachment, attachmentItem, cc, bcc);
					oc.Close();
					oc = null;
				}
				else
				{
					string messageToSend = "Jalrolio Technical Support Request\r\n\r\nDescription:\r\n\r\nCan you reproduce the problem(Yes/No)?\r\n\r\nDoes the application crash(Yes/No)?";
					try 
					{
						SimpleMapiConnection smc = new SimpleMapiConnection(this.Handle, (int)LogonFlags.OpenNewSession);
						smc.Open();
						smc.SendMail(toAddress, subject, messageToSend, attachmentItem, cc, bcc, (int)SendMailFlags.ShowDialog);
						smc.Close();
						smc = null;
					}
					catch(Exception ex)
					{
						//Send Mail directly through mail server
						// mapi is not standard on all platforms. (Terminal Server)
						ExceptionHandler.HandleMethodException("Error opening simple mapi mail message", ex);
						System.Web.Mail.MailMessage msg = new System.Web.Mail.MailMessage();
						msg.From = ConfigurationSettings.AppSettings["MailFrom"];
						msg.Fields["http://schemas.microsoft.com/cdo/configuration/smtpserverport"] = ConfigurationSettings.AppSettings["SmtpServerPort"];
						msg.Subject = subject;
						msg.To = toAddress;
						msg.Body = messageToSend;
						if(attachmentItem != null)
						{
							MailAttachment attach = new MailAttachment(attachmentItem); 
							msg.Attachments.Add(attach);
						}
						SmtpMail.Send(msg);
					}

				}
				// The wait cursor set at the start is reset here only when every step completes
				// without an exception.
				Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error sending email to Jalrolio Technical Support", ex);
            }
		}

		private void menuItemOptions_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The dialog is modal, so the toolbar text preference is read again (default true)
				// only after the options window closes, and the tree is rebuilt only when the
				// dialog sets DoRefresh.
				MetaDataOptions mopt = new MetaDataOptions(db);
				mopt.ShowDialog();
				//Refresh use of text
				useToolBarText = mdPref.GetPrefBool("TURN ON TOOLBAR TEXT", true);
				SetToolBarText(useToolBarText);

				if(mopt.DoRefresh)
					this.treeViewHandler.PopulateRootNodes();
				
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening up Viapoing Options", ex);
            }
		}

		private void menuItemRegister_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Modeless here, unlike the modal registration dialog shown during startup.
				MetaDataRegister reg = new MetaDataRegister();
				reg.Show();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening up services", ex);
            }
		}

		private void menuItemCut_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Edit commands act on focus in a fixed order: main list, hold list, tree, then
				// the filter box; when none of them has focus nothing happens. Cut is a copy
				// followed by a delete on the same target.
				if(this.listViewMain.Focused)
				{
					this.listViewHandler.CopyListViewItemsToClipboard();
					this.listViewHandler.DeleteListViewItems();
				}
				else if(this.listViewHold.Focused)
				{
					this.listViewHandlerHold.CopyListViewItemsToClipboard();
					this.listViewHandlerHold.DeleteListViewItems();
				}
				else if(this.treeViewMain.Focused)
				{
					treeViewHandler.CopyTreeNodeToClipboard();
					treeViewHandler.DeleteTreeNode();
				}
				else if(this.textBoxFilter.Focused)
				{
					// For the filter box the text goes to the clipboard and the box is then
					// emptied.
					if(this.textBoxFilter.Text != null)
					{
						Clipboard.SetDataObject(this.textBoxFilter.Text);
						this.textBoxFilter.Text = null;
					}
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error cutting items from window", ex);
            }
		}

		private void menuItemCopy_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(this.listViewMain.Focused)
					this.listViewHandler.CopyListViewItemsToClipboard();
				else if(this.listViewHold.Focused)
					this.listViewHandlerHold.CopyListViewItemsToClipboard();
				else if(this.treeViewMain.Focused)
					treeViewHandler.CopyTreeNodeToClipboard();
				else if(this.textBoxFilter.Focused)
					Clipboard.SetDataObject(this.textBoxFilter.Text);
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error copying items from window", ex);
            }
		}

		private void menuItemPaste_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(this.listViewMain.Focused)
					this.listViewHandler.PasteListViewItemsFromClipboard();
				else if(this.listViewHold.Focused)
					this.listViewHandlerHold.PasteListViewItemsFromClipboard();
				else if(this.treeViewMain.Focused)
					treeViewHandler.PasteTreeNodeFromClipboard();
				else if(this.textBoxFilter.Focused)
				{
					try 
					{
						// Only string clipboard data is pasted into the filter; the inner catch
						// drops any clipboard error so it never reaches the outer handler.
						if(Clipboard.GetDataObject().GetDataPresent(typeof(System.String)))
						{
							this.textBoxFilter.Text = (string) Clipboard.GetDataObject().GetData(typeof(System.String));
						}
					}
					catch {}
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error pasting items into window", ex);
            }
		}

		private void menuItemDelete_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Delete uses the same focus order as cut but leaves the clipboard untouched; for
				// the filter box it only empties the text.
				if(this.listViewMain.Focused)
					this.listViewHandler.DeleteListViewItems();
				else if(this.listViewHold.Focused)
					this.listViewHandlerHold.DeleteListViewItems();
				else if(this.treeViewMain.Focused)
					treeViewHandler.DeleteTreeNode();
				else if(this.textBoxFilter.Focused)
					this.textBoxFilter.Text = "";
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error deleting items from window", ex);
            }
		}

		private void menuItemHome_Click(object sender, System.EventArgs e)
		{
			try
			{
				// GoHome moves the tree selection, then the list is refreshed for the newly
				// selected node.
				treeViewHandler.GoHome();						
				listViewHandler.Refresh((ExplorerNode) treeViewMain.SelectedNode);
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error going to home node", ex);
            }
		}

		private void menuItemSetHome_Click(object sender, System.EventArgs e)
		{
			try
			{
				// SetHome returns the node name shown in the confirmation.
				string nodeName = treeViewHandler.SetHome();
				MessageBox.Show("Home successfully set to " + nodeName, "Set Home", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error setting home node", ex);
            }
		}

		private void menuItemNewMetaFolder_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Same action as the New Group item: both call OpenCreateGroup and differ only in
				// the logged message.
				this.OpenCreateGroup();
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error opening Create Group functionality", ex);
            }
		}

		private void menuItemSelectAll_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(this.listViewMain.Focused)
				{
					this.listViewHandler.SelectAllItems();
				}
				else if(this.treeViewMain.Focused)
				{
					// With the tree focused, focus moves to the main list and all of its items are
					// selected; a focused filter box gets nothing.
					this.listViewMain.Focus();
					this.listViewHandler.SelectAllItems();
				}
				else if(this.listViewHold.Focused)
				{
					this.listViewHandlerHold.SelectAllItems();
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error selecting all", ex);
            }
		}
	}
}
