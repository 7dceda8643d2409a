/*
 * Handles drag-and-drop for a list view or a tree view over the meta database. Each public
 * constructor runs the private constructor first to check and store the database, rule server and
 * image handler. It then stores either a list view handler or a tree view handler and sets the
 * other to null. The list view members read the selected items to work out which object kinds a
 * drag carries, or check whether an item is already shown. Dropping search results adds each row,
 * then refreshes whichever view this manager was built for.
 */
using System;
using System.Windows.Forms;
using System.Data.Common;
using System.Drawing.Imaging;
using MetaDataServices;
using MetaDataExceptionManagement;
using OutlookLibraries;
using MetaDataControls;
using Win32Library;
using ActDatabaseLibraries;
using RssScannerLibraries;
using System.Web;
using System.Net.Mail;
using System.IO.Compression;
using WebServiceLibraries;
using GoogleSearchLibraries;

namespace MetaDataForms
{
	public partial class DragDropManager
	{
		private MetaDatabase db;
		private MetaDataRuleServer ruleServer;
		private ListViewHandler lViewHandler;
		private TreeViewDataHandler tViewHandler; 
		private FileImageHandler iconImageHandler;
		/// <summary>
		/// Outlook connection kept across calls; it is closed and reset to null at the end of a
		/// search-result drop.
		/// </summary>
		OutlookConnection oc = null;



		/// <summary>
		/// Private so that it can only be reached through the two public constructors, which add
		/// the view handler.
		/// </summary>
		private DragDropManager (MetaDatabase database, MetaDataRuleServer metaRuleServer, FileImageHandler imageHandler)
		{
			// Each null check throws inside the try, so the error goes to
			// ExceptionHandler.HandleMethodException along with the context message.
			try
			{
				if (database == null) 
				{
					throw new System.ArgumentNullException("database");
				}
				if (metaRuleServer == null)
				{
					throw new System.ArgumentNullException("metaRuleServer");
				}
				if (imageHandler == null)
				{
					throw new System.ArgumentNullException("imageHandler");
				}
				// Fields are assigned only after all three arguments have passed their checks.
				db = database;
				ruleServer = metaRuleServer;
				iconImageHandler = imageHandler;
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error creating new drag drop manager", exp);
			}
		}


		/// <summary>
		/// Sets up list view mode: the tree view handler is null, and the view-based members read
		/// lViewHandler.CurrentListView.
		/// </summary>
		public DragDropManager (MetaDatabase database, MetaDataRuleServer metaRuleServer, FileImageHandler imageHandler, ListViewHandler listViewHandler)
			: this (database, metaRuleServer, imageHandler)
		{
			try
			{
				if (listViewHandler == null)
				{
					throw new System.ArgumentNullException("listViewHandler");
				}

				lViewHandler = listViewHandler;
				tViewHandler = null;
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error creating new drag drop manager", exp);
			}
		}



		/// <summary>
		/// Sets up tree view mode: lViewHandler is null, so the members that read the list view
		/// need a manager built with the other constructor.
		/// </summary>
		public DragDropManager (MetaDatabase database, MetaDataRuleServer metaRuleServer, FileImageHandler imageHandler, TreeViewDataHandler treeViewHandler)
			: this (database, metaRuleServer, imageHandler)
		{
			try
			{
				if (treeViewHandler == null)
				{
					throw new System.ArgumentNullException("treeViewHandler");
				}

				tViewHandler = treeViewHandler;
				lViewHandler = null;
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error creating new drag drop manager", exp);
			}
		}

		public bool ItemExists(ListViewItem lvItem)
		{
			try
			{
				// Only ListViewDataItem itself or a direct subclass counts here, because BaseType
				// looks up just one level.
				if (lvItem.GetType().Equals(typeof(ListViewDataItem)) || lvItem.GetType().BaseType.Equals(typeof(ListViewDataItem)))
				{
					ListViewDataItem srcItem = (ListViewDataItem)lvItem;
					// Two data items match by UniqueId, not by reference, so a copy of a shown
					// item is still found.
					foreach (ListViewItem currItem in lViewHandler.CurrentListView.Items)
					{
						if (currItem.GetType().Equals(typeof(ListViewDataItem)) || currItem.GetType().BaseType.Equals(typeof(ListViewDataItem)))
						{
							ListViewDataItem tItem = (ListViewDataItem)currItem;
							if (srcItem.UniqueId.Equals(tItem.UniqueId))
							{
								return (true);
							}
						}
					}
					// The dragged item is a data item, but no data item in the view shares its
					// UniqueId.
					return (false);
				}
				else
				{
					// Other item types fall back to the collection's own Contains check.
					return (lViewHandler.CurrentListView.Items.Contains(lvItem));
				}
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error checking if item exists", exp);
				throw exp;
			}
		}

		/// <summary>
		/// ORs one flag per selected item, chosen by its ImageIndex, so a mixed selection carries
		/// several flags. For example, a folder at index 0 plus a file at index 4 gives FileFolder
		/// | FileObject. An empty selection returns None.
		/// </summary>
		public ObjectDragTypes GetSelectedDragTypes()
		{
			try
			{
				ObjectDragTypes currTypes = ObjectDragTypes.None;
				foreach (ListViewItem currItem in lViewHandler.CurrentListView.SelectedItems)
				{
					switch (currItem.ImageIndex)
					{
						case 0:
						case 1:
							currTypes = currTypes | ObjectDragTypes.FileFolder;
							break;
						case 2:
						case 3:
							// The cast assumes items with image 2 or 3 are MetaDataListViewItem;
							// any other type makes it throw into the catch.
							MetaDataListViewItem mdlvi = (MetaDataListViewItem) currItem;
							string myItemType = mdlvi.ItemType;

							switch (myItemType)
							{
								case "METADATA PERSONDIR":
								case "METADATA Person":
								case "MDAttr_Person":
								case "MDAttr_Person_Attributes":
								case "MDAttr_Person_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataPerson;
									break;
								case "METADATA COMPANYDIR":
								case "METADATA Company":
								case "MDAttr_Company":
								case "MDAttr_Company_Attributes":
								case "MDAttr_Company_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataCompany;
									break;
								case "METADATA CALENDAR":
								case "METADATA Year":
								case "METADATA Day":
								case "METADATA Month":
									currTypes = currTypes | ObjectDragTypes.MetaDataDate;
									break;
								case "MDAttr_Year":
								case "MDAttr_Year_Attributes":
								case "MDAttr_Year_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataYear;
									break;
								case "MDAttr_Month":
								case "MDAttr_Month_Attributes":
								case "MDAttr_Month_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataMonth;
									break;
								case "MDAttr_Day":
								case "MDAttr_Day_Attributes":
								case "MDAttr_Day_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataDay;
									break;
								case "MDAttr_Directory":
								case "MDAttr_Directory_Attributes":
								case "MDAttr_Directory_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataDirectory;
									break;
								case "MDAttr_EmailAddress":
								case "MDAttr_EmailAddress_Attributes":
								case "MDAttr_EmailAddress_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataEmailAddress;
									break;
								case "MDAttr_Website":
								case "MDAttr_Website_Attributes":
								case "MDAttr_Website_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataWebsite;
									break;
								case "MDAttr_Grouping":
								case "MDAttr_Grouping_Attributes":
								case "MDAttr_Grouping_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataGrouping;
									break;
								case "MDAttr_Project":
								case "MDAttr_Project_Attributes":
								case "MDAttr_Project_Directory":
									currTypes = currTypes | ObjectDragTypes.MetaDataProject;
									break;
								case "METADATA":
									currTypes = currTypes | ObjectDragTypes.MetaDataAttr;
									break;
								// Any ItemType not listed above counts as a plain meta data
								// folder.
								default:
									currTypes = currTypes | ObjectDragTypes.MetaDataFolder;
									break;
							}
							break;
						case 4:
							currTypes = currTypes | ObjectDragTypes.FileObject;
							break;
						case 5:
							currTypes = currTypes | ObjectDragTypes.ACTPerson;
							break;
						case 6:
						case 7:
						case 8:
						case 9:
							currTypes = currTypes | ObjectDragTypes.ACTActivity;
							break;
						case 10:
							currTypes = currTypes | ObjectDragTypes.ACTNote;
							break;
						case 11:
							currTypes = currTypes | ObjectDragTypes.OutlookAppt;
							break;
						case 12:
							currTypes = currTypes | ObjectDragTypes.OutlookContact;
							break;
						case 13:
						case 14:
						case 16:
						case 18:
						case 19:
						case 21:
							currTypes |=  ObjectDragTypes.OutlookFolder;
							break;
						case 15:
							currTypes = currTypes | ObjectDragTypes.OutlookJournal;
							break;
						case 17:
							currTypes = currTypes | ObjectDragTypes.OutlookNote;
							break;
						case 20:
							currTypes = currTypes | ObjectDragTypes.OutlookTask;
							break;
						case 22:
							currTypes = currTypes | ObjectDragTypes.OutlookMail;
							break;
						// Items with these images add no flag to the drag.
						case 23:
						case 24:
						case 25:
						case 26:
						case 27:
						case 28:
							currTypes = currTypes;
							break;
						// Unlisted image indexes count as plain files.
						default:
							currTypes = currTypes | ObjectDragTypes.FileObject;
							break;
					}
				}
				return (currTypes);
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error getting list view drag types", exp);
				throw exp;
			}
		}

		/// <summary>
		/// Adds each selected search row to targetNode, then refreshes the view only if a row was
		/// added or the node's allFilesAdded flag is set.
		/// </summary>
		public void DragDropGoogleSearchItems(ExplorerNode targetNode, GoogleResults.GoogleResultRow[] selectedItems)
		{
			try
			{
				bool itemsAdded = false;
				foreach (GoogleResults.GoogleResultRow row in selectedItems)
				{
					// Every row is processed, even after one fails, and the overall flag stays
					// true once any row succeeds.
					if (DragDropGoogleSearchItem(targetNode, row))
					{
						itemsAdded = true;
					}
				}
				// List view mode refreshes its current node, not targetNode, passing the node's
				// allFilesAdded flag along.
				if ((lViewHandler != null) && (itemsAdded || lViewHandler.CurrentNode.allFilesAdded))
				{
					lViewHandler.Refresh(lViewHandler.CurrentNode,lViewHandler.CurrentNode.allFilesAdded);
				}
				else if ((tViewHandler != null) && (itemsAdded || targetNode.allFilesAdded))
				{
					// In tree view mode the refresh is left to the UpdateCaller delegate, and
					// nothing happens if none is attached.
					if (tViewHandler.UpdateCaller != null)
					{
						tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("DRAGREFRESH",targetNode));
					}
				}
				// Resetting oc to null means the next drop starts without the old connection.
				if (oc != null)
				{
					oc.Close();
					oc = null;
				}
			}
			catch (System.Exception exp)
			{
				ExceptionHandler.HandleMethodException("Error drag and drop google list items", exp);
				throw exp;
			}
		}
	}
}
