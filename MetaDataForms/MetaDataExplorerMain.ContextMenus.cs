/*
 * Handles the main form's context-menu, toolbar and filter-control events by handing each click on
 * to helpers and handlers on the form. Most handlers wrap their work in try/catch and pass any
 * exception to HandleEventException with a short message, so a failing action does not escape the
 * click. Tree-view entries act on the node under contextMenuPos, the point saved when the menu
 * opened. List-view entries act on whichever of listViewMain or listViewHold has focus, through
 * listViewHandler or listViewHandlerHold. Outlook entries open a connection, perform one action
 * and close it again, and the search button runs its query on a separate thread.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Text;
using System.Data;
using System.Windows.Forms;

using Microsoft.ApplicationBlocks.ExceptionManagement;

using Win32Library;
using MetaDataServices;
using MetaDataExceptionManagement;
using OutlookLibraries;
using SimpleMapiLibrary;

using System.Diagnostics;
using System.Threading;
using System.Net.NetworkInformation;

namespace MetaDataForms
{
	public partial class MetaDataExplorerMain : System.Windows.Forms.Form
	{
		#region Event Handlers

		//main program context menu items
		private void menuItemShowAll_Click(object sender, System.EventArgs e)
		{
			// ShowAll is run for the current folder, and any failure is routed to
			// HandleEventException, the same shape most handlers below use.
			try
			{
				this.ShowAll();
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error showing all items for folder",ex);
			}
		}

	
		private void menuItem5_Click(object sender, System.EventArgs e)
		{
			try
			{
				// ShowContact gets true here, while menuItemShowContact_Click passes false; that
				// flag is the only difference between the two entries.
				this.ShowContact(true);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error showing contact",ex);
			}
		}

		private void menuItemNewEmail_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Nothing happens when Outlook is not found, and no message is shown in that case.
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					// Each click opens its own connection, calls CreateAndDisplayItem with a kind
					// string, then closes it. The string picks the kind: "Mail" here, and
					// "Appointment", "Contact", "Task" and "Note" in the handlers that follow.
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					oConnection.CreateAndDisplayItem("Mail");
					oConnection.Close();
					oConnection = null;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new Outlook Mail Item",ex);
			}
		}

		private void menuItemNewAppt_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The same open, create and close sequence as the mail entry, with "Appointment"
				// as the item kind.
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					oConnection.CreateAndDisplayItem("Appointment");
					oConnection.Close();
					oConnection = null;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new Outlook Mail Item",ex);
			}
		}

		private void menuItemNewContact_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					oConnection.CreateAndDisplayItem("Contact");
					oConnection.Close();
					oConnection = null;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new Outlook Mail Item",ex);
			}
		}

		private void menuItemNewTask_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					oConnection.CreateAndDisplayItem("Task");
					oConnection.Close();
					oConnection = null;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new Outlook Mail Item",ex);
			}
		}

		private void menuItemNewNote_Click(object sender, System.EventArgs e)
		{
			try
			{
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					oConnection.CreateAndDisplayItem("Note");
					oConnection.Close();
					oConnection = null;
				}
			}
			catch(Exception ex)
			{
				this.HandleEventException("Error creating new Outlook Mail Item",ex);
			}
		}

		private void menuItemShowContact_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.ShowContact(false);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error showing contacts on click",ex);
			}
		}

		private void menuItemOpenItem_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Focus picks the target. A focused list view gets a simulated double-click
				// through its handler, so opening works the same as double-clicking. For the tree,
				// the node is selected and expanded instead.
				if(listViewMain.Focused == true)
				{
					listViewHandler.DoubleClick(this.listViewMain,System.EventArgs.Empty);	
				}
				else if(this.listViewHold.Focused == true)
				{
					listViewHandlerHold.DoubleClick(this.listViewHold,System.EventArgs.Empty);	
				}
				else if(treeViewMain.Focused == true)
				{
					// The saved menu position is used rather than the current selection, so a
					// right-click on an unselected node acts on that node. A click on empty space
					// yields null, and nothing happens.
					TreeNode selNode = treeViewMain.GetNodeAt(this.contextMenuPos);
					if(selNode != null)
					{
						treeViewMain.SelectedNode = selNode;
						treeViewMain.SelectedNode.Expand();
					}
				}

			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error opening item on listview",ex);
			}
		}
		
		private void menuItemListviewTips_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The check mark is flipped first and then copied into the tooltip's Active flag,
				// which keeps the menu state and the tips in step.
				this.menuItemListviewTips.Checked = !this.menuItemListviewTips.Checked;
				this.toolTipMain.Active = this.menuItemListviewTips.Checked;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error turning list view tips on and off",ex);
			}
		}

		private void menuItemContextDelete_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Only the focused list view is affected; when neither list view has focus, delete
				// does nothing.
				if(this.listViewMain.Focused == true)
				{
					this.listViewHandler.DeleteListViewItems();
				}
				else if(this.listViewHold.Focused == true)
				{
					this.listViewHandlerHold.DeleteListViewItems();
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error deleting from context menu",ex);
			}
		}

		private void menuItemContextCopy_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Copy follows the same focus rule as delete: the focused list view's handler does
				// the work.
				if(this.listViewMain.Focused == true)
				{
					this.listViewHandler.CopyListViewItemsToClipboard();
				}
				else if(this.listViewHold.Focused == true)
				{
					this.listViewHandlerHold.CopyListViewItemsToClipboard();
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error copying from context menu",ex);
			}
		}

		private void menuItemContextPaste_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The clipboard is read once, and its content type decides which paste routine
				// runs. A ListViewClipboardCollection comes from a list-view copy and a
				// TreeViewClipboardItem from a tree copy. Any other content is ignored.
				IDataObject idata = Clipboard.GetDataObject();
				if(this.listViewMain.Focused == true)
				{
					if(idata.GetDataPresent(typeof(ListViewClipboardCollection)) == true)
					{
						//this is from the listview
						listViewHandler.PasteListViewItemsFromClipboard();
					}
					else if(idata.GetDataPresent(typeof(TreeViewClipboardItem)) == true)
					{
						//this is a node from the treeview
						listViewHandler.PasteTreeNodeFromClipboard();
					}
				}
				else if(this.listViewHold.Focused == true)
				{
					if(idata.GetDataPresent(typeof(ListViewClipboardCollection)) == true)
					{
						//this is from the listview
						listViewHandlerHold.PasteListViewItemsFromClipboard();
					}
					else if(idata.GetDataPresent(typeof(TreeViewClipboardItem)) == true)
					{
						//this is a node from the treeview
						listViewHandlerHold.PasteTreeNodeFromClipboard();
					}
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error pasting from context menu",ex);
			}
		}

		private void menuItemHelpOnline_Click(object sender, System.EventArgs e)
		{
			try
			{
				// GetPref is given a key and a fallback address. Process.Start hands the result to
				// the shell, which opens it with the default handler.
				string url = this.mdPref.GetPref("JALROLIO ONLINE HELP URL","http://www.help-site.example/downloads/Documentation");
				System.Diagnostics.Process.Start(url);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error opening online help (this is probably not an internet connection problem)",ex);
			}		
		}

		private void menuItemNewsOnline_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Works the same way as the help entry, but with its own preference key and
				// fallback address.
				string url = this.mdPref.GetPref("JALROLIO NEWSLETTER URL","http://www.newsletter-site.example/news1");
				System.Diagnostics.Process.Start(url);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error opening online help (this is probably not an internet connection problem)",ex);
			}
		}

		private void menuItemContextTVDelete_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The node under the saved menu position is cast to ExplorerNode. A node of
				// another type makes the cast throw, which lands in the catch below.
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node != null)
				{
					ExplorerNode exNode = (ExplorerNode)node;
					this.treeViewHandler.DeleteTreeNode(exNode);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error deleting tree view item",ex);
			}
		}

		private void menuItemContextTVCopy_Click(object sender, System.EventArgs e)
		{
			try
			{
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node != null)
				{
					ExplorerNode exNode = (ExplorerNode)node;
					this.treeViewHandler.CopyTreeNodeToClipboard(exNode);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error copying tree view item",ex);
			}
		}

		private void menuItemContextTVPaste_Click(object sender, System.EventArgs e)
		{
			try
			{
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node != null)
				{
					ExplorerNode exNode = (ExplorerNode)node;
					this.treeViewHandler.PasteTreeNodeFromClipboard(exNode);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error pasting tree view item",ex);
			}
		}

		private void menuItemContextTVShowAll_Click(object sender, System.EventArgs e)
		{
			try
			{
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node != null)
				{
					// When the right-clicked node is already the selection, ShowAll runs directly.
					// Otherwise the node's allFilesAdded flag is toggled before the node is
					// selected, so the flag is already set when the selection changes.
					if(treeViewMain.SelectedNode.Equals(node))
					{
						this.ShowAll();
					}
					else
					{
						ExplorerNode exNode = (ExplorerNode)node;
						exNode.allFilesAdded = !exNode.allFilesAdded;
						treeViewMain.SelectedNode = exNode;
					}
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error showing all for node",ex);
			}
		}

		private void menuItemContextTVSendEmail_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The wait cursor is shown while the mail is prepared and is reset to the default
				// at the end of the try block.
				Cursor.Current = Cursors.WaitCursor;
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node == null)
				{
					return;
				}
				ExplorerNode exNode = (ExplorerNode)node;
				this.SendMailToContact(exNode);
				Cursor.Current = Cursors.Default;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error sending email from Jalrolio",ex);
			}
		}

		private void menuItemContextTVGoTo_Click(object sender, System.EventArgs e)
		{
			try
			{
				MenuItem goToMenuItem = (MenuItem)sender;
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node == null)
				{
					return;
				}

				if(goToMenuItem.Text.Equals("Go To Contact"))
				{
					// The node text is appended to a fixed path under the Contacts branch, and
					// GoToNode navigates the tree to it. "Go To Company" does the same under
					// Companies.
					string path = @"Jalrolio\Contacts\" + node.Text;
					this.treeViewHandler.GoToNode(path);
				}
				else if (goToMenuItem.Text.Equals("Go To Company"))
				{
					string path = @"Jalrolio\Companies\" + node.Text;
					this.treeViewHandler.GoToNode(path);							
				}
				else if (goToMenuItem.Text.Equals("Go To Website"))
				{
					//open web page
					string url = "http://www." + node.Text;
					Process.Start(url);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error navigation from the context menu",ex);
			}
		}

		private void menuItemExit_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.Close();
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error closing Jalrolio",ex);
			}
		}

		private void menuItemContextTVNewOutlookItem_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node == null)
				{
					return;
				}
				ExplorerNode exNode = (ExplorerNode)node;
				if(OutlookUtilityLibrary.IsOutlookInstalled())
				{
					// Finds the index items of type "Outlook Contact" for this node's indexId and
					// turns each into an EntryId/StoreId pair. When none are found, the handler
					// returns before any Outlook connection is opened.
					ArrayList al = this.db.GetAllIndexItemsByObjectType(exNode.indexId,"Outlook Contact",null);
					OutlookItemIds[] entries = null;
					if(al != null && al.Count > 0)
					{
						entries = new OutlookItemIds[al.Count];
						int index = 0;
						foreach(MetaDataItem mdi in al)
						{
							OutlookItemIds id = new OutlookItemIds();
							id.EntryId = mdi.ItemFirstApplicationId;
							id.StoreId = mdi.ItemSecondApplicationId;
							entries[index++] = id;
						}
					}
					else
					{
						return;
					}
				
					// The sender's caption picks the kind of the new item. Any caption other than
					// the three listed opens and closes the connection without creating an item.
					MenuItem menuItem = (MenuItem)sender;
					OutlookConnection oConnection = new OutlookConnection();
					oConnection.Open();
					switch (menuItem.Text)
					{
						case "Appointment Item" :
						{
							oConnection.AttachContactItemsToNewItem(entries,exNode.Text,"Appointment");
							break;
						}
						case "Note Item" :
						{
							oConnection.AttachContactItemsToNewItem(entries,exNode.Text,"Note");
							break;
						}
						case "Task Item" :
						{
							oConnection.AttachContactItemsToNewItem(entries,exNode.Text,"Task");
							break;
						}
						default :
						{
							break;
						}

					}
					oConnection.Close();
				}

				Cursor.Current = Cursors.Default;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error attaching item to new outlook item",ex);
			}
		}

		private void menuItemGettingStarted_Click(object sender, System.EventArgs e)
		{

			// Unlike most handlers here, this call has no try/catch, so an exception from
			// OpenGettingStarted is not passed to HandleEventException.
			this.OpenGettingStarted();
		}

		private void menuItemContextTVSearchWeb_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				
				TreeNode node = treeViewMain.GetNodeAt(contextMenuPos);
				if(node == null)
				{
					return;
				}

				ExplorerNode exNode = (ExplorerNode)node;
				this.WebSearch(exNode);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error searching the web for item",ex);
			}
		}

		private void menuItemContextSendEmail_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				ListViewItem node = null;
				if(this.listViewMain.Focused == true)
				{
					// The item under the handler's stored ContextMenuPosition is used. When that
					// point hit no item, CurrentNode is mailed inside this branch. When an item
					// was hit, the send after the branches handles it, so at most one send runs
					// per click.
					node = this.listViewMain.GetItemAt(listViewHandler.ContextMenuPosition.X,listViewHandler.ContextMenuPosition.Y);
					if(node == null && this.listViewHandler.CurrentNode != null)
					{
						this.SendMailToContact(this.listViewHandler.CurrentNode);
					}
				}
				else if(this.listViewHold.Focused == true)
				{
					node = this.listViewHold.GetItemAt(listViewHandlerHold.ContextMenuPosition.X,listViewHandlerHold.ContextMenuPosition.Y);
					if(node == null && this.listViewHandlerHold.CurrentNode != null)
					{
						this.SendMailToContact(this.listViewHandlerHold.CurrentNode);
					}
				}
				
				if(node != null)
				{
					this.SendMailToContact(node);
				}
				Cursor.Current = Cursors.Default;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error sending email from Jalrolio",ex);
			}
		}

		private void menuItemContextSearchWeb_Click(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				
				ListViewItem node = null;
				if(this.listViewMain.Focused == true)
				{
					// Uses the same item-or-CurrentNode choice as the send-email handler, but
					// feeds WebSearch instead.
					node = this.listViewMain.GetItemAt(listViewHandler.ContextMenuPosition.X,listViewHandler.ContextMenuPosition.Y);
					if(node == null && this.listViewHandler.CurrentNode != null)
					{
						this.WebSearch(this.listViewHandler.CurrentNode);
					}
				}
				else if(this.listViewHold.Focused == true)
				{
					node = this.listViewHold.GetItemAt(listViewHandlerHold.ContextMenuPosition.X,listViewHandlerHold.ContextMenuPosition.Y);
					if(node == null && this.listViewHandlerHold.CurrentNode != null)
					{
						this.WebSearch(this.listViewHandlerHold.CurrentNode);
					}
				}
				
				if(node != null)
				{
					this.WebSearch(node);
				}
				Cursor.Current = Cursors.Default;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error searching the web for item",ex);
			}
		}

		private void menuItemTBText_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The caption reflects the current state, as set by contextMenuToolBar_Popup.
				// "Hide Text Labels" therefore means labels are on, and this click turns them off.
				// The new value is stored in preferences before SetToolBarText applies it.
				bool newBool = false;
				if(this.menuItemTBText.Text.Equals("Hide Text Labels"))
				{
					newBool = false;
				}
				else
				{
					newBool = true;
				}
				
				this.mdPref.SetPref("TURN ON TOOLBAR TEXT",newBool);
				this.SetToolBarText(newBool);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error changing tool bar text options",ex);
			}
		}

		private void contextMenuToolBar_Popup(object sender, System.EventArgs e)
		{
			try
			{
				// Runs each time the toolbar menu opens, so the caption is rebuilt from the stored
				// preference, with true passed as the default.
				bool viewText = mdPref.GetPrefBool("TURN ON TOOLBAR TEXT",true);
				if(viewText)
				{
					this.menuItemTBText.Text = "Hide Text Labels";
				}
				else
				{
					this.menuItemTBText.Text = "Show Text Labels";
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error running code with context menu popup",ex);
			}
		}

		private void menuItemContextTVAddNew_Click(object sender, System.EventArgs e)
		{
			try
			{
				TreeNode tempNode = treeViewMain.GetNodeAt(contextMenuPos);
				// Only ExplorerNode instances go further. The folder kind and name then choose the
				// dialog: Companies and Contacts open the group dialog with a preset type,
				// Groupings and Projects open the folder wizard, and any other node gets the plain
				// group dialog.
				if(tempNode != null && tempNode.GetType().Equals(typeof(MetaDataForms.ExplorerNode)))
				{
					ExplorerNode node = (ExplorerNode)tempNode;
					if(node.nodeType == MetaDataFolderType.MDFolder_SubDirectories)
						{
							if(node.Text.Equals("Companies"))
							{
								this.OpenCreateGroup("COMPANY");
							}
							else if(node.Text.Equals("Contacts"))
							{
								this.OpenCreateGroup("CONTACT");
							}
							else if(node.Text.Equals("Groupings"))
							{
								this.OpenFolderWizard();
							}
							else if(node.Text.Equals("Projects"))
							{
								this.OpenFolderWizard();
							}
							else
							{
								this.OpenCreateGroup();
							}
						}
						else
						{
							this.OpenCreateGroup();
						}				
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error copying tree view item",ex);
			}
		}

		private void menuItemOpenHelp_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.OpenHelp();
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error opening help file",ex);
			}
		}

		private void menuItemContextLVGoTo_Click(object sender, System.EventArgs e)
		{
			try
			{
				MenuItem goToMenuItem = (MenuItem)sender;
				string tempPath = null;
				ListViewItem node = null;
				// The path text comes from the item under the menu position, or from CurrentNode
				// when the click hit no item. The handler returns when neither list view has
				// focus. The text then forms a tree path or web address, as in the tree-view go-to
				// handler.
				if(this.listViewMain.Focused == true)
				{
					node = this.listViewMain.GetItemAt(listViewHandler.ContextMenuPosition.X,listViewHandler.ContextMenuPosition.Y);
					if(node == null && this.listViewHandler.CurrentNode != null)
					{
						tempPath = this.listViewHandler.CurrentNode.Text;
					}
					else
					{
						tempPath = node.Text;
					}
				}
				else if(this.listViewHold.Focused == true)
				{
					node = this.listViewHold.GetItemAt(listViewHandlerHold.ContextMenuPosition.X,listViewHandlerHold.ContextMenuPosition.Y);
					if(node == null && this.listViewHandlerHold.CurrentNode != null)
					{
						tempPath = this.listViewHandlerHold.CurrentNode.Text;
					}
					else
					{
						tempPath = node.Text;
					}
				}
				else
				{
					return;
				}

				if(goToMenuItem.Text.Equals("Go To Contact"))
				{
					string path = @"Jalrolio\Contacts\" + tempPath;
					this.treeViewHandler.GoToNode(path);
				}
				else if (goToMenuItem.Text.Equals("Go To Company"))
				{
					string path = @"Jalrolio\Companies\" + tempPath;
					this.treeViewHandler.GoToNode(path);							
				}
				else if (goToMenuItem.Text.Equals("Go To Website"))
				{
					//open web page
					string url = "http://www." + tempPath;
					Process.Start(url);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error going to item",ex);
			}
		}
		#endregion
		#region Event Handlers
		
		private void comboBoxGoogleTypes_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				// The results filter is reapplied whenever the selected result type changes.
				this.FilterGoogleResults();
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error selecting google type from list",ex);
			}
		}

		private void comboBoxTypes_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				
				// The main list is filtered by the chosen type and its selection cleared, so the
				// status panel then reads, for example, "12 Items; 0 Selected".
				this.listViewHandler.Filter(comboBoxTypes.Text);
				this.listViewMain.SelectedItems.Clear();
				statusBar1.Panels[0].Text = this.listViewMain.Items.Count + " Items; " + this.listViewMain.SelectedItems.Count + " Selected";
				Cursor.Current = Cursors.Default;
				// The label is bold whenever a type other than "All Types" is chosen. Building a
				// Font from name and size alone gives back the regular style.
				if(!comboBoxTypes.Text.Equals("All Types"))
				{
					this.labelItemType.Font = new Font(this.labelItemType.Font,FontStyle.Bold);
				}
				else
				{
					this.labelItemType.Font = new Font(this.labelItemType.Font.Name,this.labelItemType.Font.Size);
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error filtering list view items",ex);
			}
		}

		private void comboBoxDate_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			
			// There is no try/catch in this handler. Each range ends at the midnight after the
			// last included day. The default case leaves both dates at the current moment.
			Cursor.Current = Cursors.WaitCursor;
			DateTime today = DateTime.Now;
			DateTime endDate = DateTime.Now;
			DateTime startDate = DateTime.Now;
			string selectedItem = ((ComboBox)sender).Text;
			switch(selectedItem)
			{
				case "Today":
				{
					// With today at 14:00 on the 17th, the range runs from the 17th at 00:00 to
					// the 18th at 00:00.
					endDate = today.Date.AddDays(1);
					startDate = today.Date;
					break;
				}
				case "Yesterday":
				{
					// With the same today, yesterday runs from the 16th at 00:00 to the 17th at
					// 00:00.
					startDate = today.AddDays(-1).Date;
					endDate = today.Date;					
					break;
				}
				case "This Week":
				{
					// The end is tomorrow at midnight, and the start steps back from today's
					// midnight by the DayOfWeek number, where Sunday counts as 0.
					endDate = today.Date.AddDays(1);
					// For Wednesday the 17th, DayOfWeek is 3, so the start is Sunday the 14th and
					// the end is the 18th.
					DayOfWeek dayStart = today.DayOfWeek;
					startDate = today.Date.AddDays(-(int)dayStart);
					
					break;
				}
				case "Last Week":
				{
					//end of last week
					DayOfWeek dayStart = today.DayOfWeek;
					// This uses today's midnight minus the DayOfWeek number, and
					// the start is the 7 days before that.
					endDate = today.Date.AddDays(-(int)dayStart);
					// For the same Wednesday, the end is Sunday the 14th and the start is Sunday
					// the 7th, which covers Sunday through Saturday.
					startDate = endDate.AddDays(-7);
					break;
				}
				case "This Month":
				{
					endDate = today.Date.AddDays(1);
					// This steps back from today's midnight to the first day of the month.
					double monthStart = today.Day;
					// With today.Day at 17, AddDays(1 - 17) steps back 16 days, to the 1st.
					startDate = today.Date.AddDays(1 - monthStart);
					break;
				}
				case "Custom":
				{
					DateFilter df = new DateFilter();
					df.ShowDialog();
					// The dates change only when the dialog's userCancel is not "Y". One day is
					// added to the chosen end date so that the whole end day falls inside the
					// range.
					if(!df.userCancel.Equals("Y"))
					{
						startDate = df.startDate;
						endDate = df.endDate.AddDays(1);
					}
					break;
				}
				default :
				{
					break;
				}
			}
			// The caption is passed along with the dates on every selection, including the default
			// and cancelled cases.
			this.listViewHandler.DateFilter(startDate,endDate,selectedItem);
			Cursor.Current = Cursors.Default;

		}

		private void buttonGoogleClear_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Setting SelectedIndex to 0 raises the type combo's change handler only if the
				// index was not already 0, and that handler refilters the results.
				this.textBoxGoogleFilter.Text = "";
				this.comboBoxGoogleTypes.SelectedIndex = 0;
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error clearing find text",ex);
			}
		}

		private void buttonClear_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Resetting comboBoxTypes to index 0 raises comboBoxTypes_SelectedIndexChanged
				// when the index actually changes, which refilters the main list.
				// FilterGoogleResults then runs as well.
				this.textBoxFilter.Text = null;
				this.comboBoxTypes.SelectedIndex = 0;
				this.FilterGoogleResults();
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error clearing filter box text",ex);
			}	
		}

		private void buttonGoogleSearch_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The button caption doubles as the state: "Search" starts a query, and any other
				// caption cancels one. The first search creates glv and subscribes to its finished
				// and page events; later searches reuse glv and clear the rows of the grid's
				// DataTable.
				if(this.buttonGoogleSearch.Text.Equals("Search"))
				{
					this.labelHold.Text = "Results from Google Desktop Search";
					Cursor.Current = Cursors.WaitCursor;
					if(this.glv == null)
					{
						this.glv = new GoogleListViewHandler(this.dataGridGoogle,this.imageHandler);
						this.glv.GoogleSearchFinished += new GoogleListViewHandler.GoogleSearchFinishedHandler(this.glv_GoogleSearchFinished);
						this.glv.GoogleSearchPageRetrieved += new GoogleListViewHandler.GoogleSearchPageRetrievedHandler(this.glv_GoogleSearchPageRetrieved);
					}
					else
					{
						System.Data.DataTable dt = (System.Data.DataTable)this.dataGridGoogle.DataSource;
						dt.Rows.Clear();
					}

					this.googleLinkLabel.Text = "Search the web for " + this.textBoxGoogle.Text;

					this.dataGridGoogle.UnSelectAllRows();
					this.glv.SearchText = this.textBoxGoogle.Text;
					// The search runs on its own thread, kept in googleThread, so the UI thread
					// stays free. The caption changes to "Stop", so the next click calls
					// CancelQuery.
					this.googleThread = new Thread(new ThreadStart(this.glv.Search));
					this.googleThread.Name = "Google Search Thread";
					this.googleThread.Start();
					this.buttonGoogleSearch.Text = "Stop";
					Cursor.Current = Cursors.Default;
				}
				else
				{
					this.glv.CancelQuery();
					this.buttonGoogleSearch.Text = "Search";
				}
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error triggering google search",ex);
			}
		}

		private void toolBarListViews_Resize(object sender, System.EventArgs e)
		{
			try
			{
				// The label sits 7 pixels and the input controls 3 pixels below the toolbar's top
				// edge, which lines them up within the toolbar row.
				this.labelItemType.SetBounds(this.labelItemType.Location.X,
					this.toolBarListViews.Location.Y + 7,
					this.labelItemType.Size.Width,
					this.labelItemType.Size.Height);

				// The type combo ends at about 1/2.75 of the toolbar width. For a width of 550,
				// the result is 200, so the combo is 200 minus its left edge wide, and the find
				// label starts at 209.
				int optimalSize = Convert.ToInt32(this.toolBarListViews.Size.Width / 2.75);
				this.comboBoxTypes.SetBounds(this.comboBoxTypes.Location.X, 
					this.toolBarListViews.Location.Y + 3,
					optimalSize - this.comboBoxTypes.Location.X,
					this.comboBoxTypes.Size.Height);

				this.labelFindbox.SetBounds(optimalSize + 9, this.toolBarListViews.Location.Y + 7,
					this.labelFindbox.Size.Width, this.labelFindbox.Size.Height);

				// With a 40-pixel label and a 550-pixel toolbar, the label ends at 249 and the
				// text box starts at 252. The box is 550 - 252 - 54 = 244 pixels wide, leaving
				// room for the clear button placed 2 pixels after it.
				int lfBoxEndLocation = optimalSize + 9 + this.labelFindbox.Size.Width;
				int tfBoxStartLocation = lfBoxEndLocation + 3;

				this.textBoxFilter.SetBounds(tfBoxStartLocation,this.toolBarListViews.Location.Y + 3,
					this.toolBarListViews.Size.Width - tfBoxStartLocation - 54,
					this.textBoxFilter.Size.Height);

				this.buttonClear.SetBounds(this.textBoxFilter.Location.X + this.textBoxFilter.Size.Width + 2,
					this.toolBarListViews.Location.Y + 3,
					this.buttonClear.Size.Width,this.buttonClear.Size.Height);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error repositioning toolbar",ex);
			}			
		}

		private void tbTreeView_ButtonDropDown(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			try
			{
				int index = this.tbTreeView.Buttons.IndexOf(e.Button);
			}
			catch(System.Exception ex)
			{
				this.HandleEventException("Error processing button drop down event",ex);
			}
		}
		#endregion
	}
}
