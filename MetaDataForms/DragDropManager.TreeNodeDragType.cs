/*
 * Classifies a tree node for drag and drop by mapping its image index, and for metadata nodes its
 * folder type, onto an ObjectDragTypes flag. Each branch ORs at most one flag into a value that
 * starts at None, so the result is None or a single flag. Any exception is passed to
 * ExceptionHandler and then rethrown to the caller.
 */
using System;
using System.Windows.Forms;

using MetaDataExceptionManagement;

namespace MetaDataForms
{
	public partial class DragDropManager
	{
		#region "Public Methods"

		/// <summary>
		/// Returns the drag type for the node. A null node fails on the ImageIndex read, and that
		/// failure is logged and rethrown like any other error.
		/// </summary>
		public ObjectDragTypes GetTreeNodeDragType(TreeNode node)
		{
			try
			{
				// Starting from None means that image indices which add no flag return None rather
				// than a default type.
				ObjectDragTypes dragType = ObjectDragTypes.None;
				// Image indices 2, 3 and 34 to 52 are the only ones that look further than the
				// index. All other listed indices map straight to a fixed flag.
				switch (node.ImageIndex)
				{
					case 0:
					case 1:
						dragType |= ObjectDragTypes.FileFolder;
						break;

					case 2:
					case 3:
					case 34:
					case 35:
					case 36:
					case 37:
					case 38:
					case 39:
					case 40:
					case 41:
					case 42:
					case 43:
					case 44:
					case 45:
					case 46:
					case 47:
					case 48:
					case 49:
					case 50:
					case 51:
					case 52:
						// The cast throws if a node with one of these indices is not an
						// ExplorerNode, and the catch block then logs and rethrows that failure.
						ExplorerNode explorerNode = (ExplorerNode)node;
						// Several folder types can share one drag type. For example, MDMatter,
						// MDMatterFolder, MDMatterCompany and MDAttr_Project_Directory all yield
						// MetaDataProject.
						switch (explorerNode.nodeType)
						{
							case MetaDataServices.MetaDataFolderType.MDEmailAddress:
							case MetaDataServices.MetaDataFolderType.MDEmail:
							case MetaDataServices.MetaDataFolderType.MDEntityEmail:
								dragType |= ObjectDragTypes.MetaDataEmailAddress;
								break;

							case MetaDataServices.MetaDataFolderType.MDWebSite:
							case MetaDataServices.MetaDataFolderType.MDEntityWebSite:
							case MetaDataServices.MetaDataFolderType.MDWebDomain:
								dragType |= ObjectDragTypes.MetaDataWebsite;
								break;

							case MetaDataServices.MetaDataFolderType.MDPerson:
							case MetaDataServices.MetaDataFolderType.MDEntityPerson:
							case MetaDataServices.MetaDataFolderType.MDCompanyPerson:
								dragType |= ObjectDragTypes.MetaDataPerson;
								break;

							case MetaDataServices.MetaDataFolderType.MDEntityGroup:
							case MetaDataServices.MetaDataFolderType.MDEntityGroupNEW:
							case MetaDataServices.MetaDataFolderType.MDEntityGrouping:
							case MetaDataServices.MetaDataFolderType.MDAttr_Grouping_Directory:
								dragType |= ObjectDragTypes.MetaDataGrouping;
								break;

							case MetaDataServices.MetaDataFolderType.MDMatter:
							case MetaDataServices.MetaDataFolderType.MDMatterFolder:
							case MetaDataServices.MetaDataFolderType.MDMatterCompany:
							case MetaDataServices.MetaDataFolderType.MDAttr_Project_Directory:
								dragType |= ObjectDragTypes.MetaDataProject;
								break;

							case MetaDataServices.MetaDataFolderType.MDDirectoryAccessList:
							case MetaDataServices.MetaDataFolderType.MDDirectoryTimeLogList:
							case MetaDataServices.MetaDataFolderType.MDEntityDirectory:
								dragType |= ObjectDragTypes.MetaDataDirectory;
								break;

							case MetaDataServices.MetaDataFolderType.MDEntityCompany:
							case MetaDataServices.MetaDataFolderType.MDCompany:
							case MetaDataServices.MetaDataFolderType.MDCompanyCompany:
								dragType |= ObjectDragTypes.MetaDataCompany;
								break;

							case MetaDataServices.MetaDataFolderType.MDDate:
							case MetaDataServices.MetaDataFolderType.MDEntityDates:
							case MetaDataServices.MetaDataFolderType.MDBirthDate:
							case MetaDataServices.MetaDataFolderType.MDIncorporationDate:
							case MetaDataServices.MetaDataFolderType.MDAKADates:
							case MetaDataServices.MetaDataFolderType.MDCloseDate:
							case MetaDataServices.MetaDataFolderType.MDOpenDate:
							case MetaDataServices.MetaDataFolderType.MDStatuteOfLimDate:
							case MetaDataServices.MetaDataFolderType.MDDeathDate:
							case MetaDataServices.MetaDataFolderType.MDEmployementDate:
								dragType |= ObjectDragTypes.MetaDataDate;
								break;

							default:
								// Folder types with no explicit case are classified by their enum
								// member name rather than by value.
								string s = Enum.GetName(
									typeof(MetaDataServices.MetaDataFolderType), explorerNode.nodeType
								);
								// The explicit MDAttr_ cases above run first, so
								// MDAttr_Grouping_Directory still yields MetaDataGrouping. Only
								// MDAttr names that are not listed reach this test.
								if (s.StartsWith("MDAttr"))
								{
									//	An attribute field?
									dragType |= ObjectDragTypes.MetaDataAttr;
								}
								else
								{	//	Make it a generic metadata folder.
									dragType |= ObjectDragTypes.MetaDataFolder;
								}
								break;
						}
						break;

					case 4:
						dragType |= ObjectDragTypes.FileObject;
						break;

					case 5:
						dragType |= ObjectDragTypes.ACTPerson;
						break;

					case 6:
					case 7:
					case 8:
					case 9:
						dragType |= ObjectDragTypes.ACTActivity;
						break;

					case 10:
						dragType |= ObjectDragTypes.ACTNote;
						break;

					case 11:
					case 13:
					case 14:
					case 16:
					case 18:
					case 19:
					case 21:
						dragType |= ObjectDragTypes.OutlookFolder;
						break;

					case 12:
						dragType |= ObjectDragTypes.OutlookContact;
						break;

					case 15:
						dragType |= ObjectDragTypes.OutlookJournal;
						break;

					case 22:
						dragType |= ObjectDragTypes.OutlookMail;
						break;

					case 20:
						dragType |= ObjectDragTypes.OutlookTask;
						break;

					// These indices add no flag, so the method returns None for them.
					case 17:
					case 23:
					case 24:
					case 25:
					case 26:
					case 27:
					case 28:
						break;

					// Any index not listed above becomes FileObject, including the negative index
					// that is used when no image is set. For example, index 60 gives FileObject,
					// the same result as index 4.
					default:
						dragType |= ObjectDragTypes.FileObject;
						break;
				}
				return dragType;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting list view drag types", ex);
				throw ex;
			}
		}
		#endregion
	}
}
