/*
 * A tree node that carries an item's ids, folder type and sub-node view for the explorer tree, and
 * builds its path from the names of its ancestors.
 */
using System;
using System.Windows.Forms;
using System.IO;
using MetaDataServices;
using MetaDataExceptionManagement;
using ActDatabaseLibraries;
using ActScannerLibraries;
using System.Web;

namespace MetaDataForms
{
	public class ExplorerNode : TreeNode
	{
		public enum NodeState { NONE, ATTRS, DIRECTORIES };
		internal NodeState currentState = NodeState.NONE;
		internal bool allFilesAdded = false;
		internal string uniqueId = null;
		internal string indexId = null;
		internal MetaDataFolderType nodeType = MetaDataFolderType.UNDEFINED;
		internal VirtualFolders subNodesView = VirtualFolders.None;

		public ExplorerNode(string name, string id, string indexid, MetaDataFolderType type, VirtualFolders includedSubNodes) : base(name)
		{
			try
			{
				currentState = NodeState.NONE;
				uniqueId = id;
				indexId = indexid;
				allFilesAdded = false;
				nodeType = type;
				subNodesView = includedSubNodes;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating new explorer node", e);
				throw e;
			}
		}

		//=====================================================================================
		//
		//=====================================================================================
		public string GetPath()
		{
			try
			{
				// A root node's path is just its text, and that ends the recursion.
				if (Parent == null)
				{
					return this.Text;
				}
				else { return Path.Combine(((ExplorerNode)Parent).GetPath(), this.Text); }
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting explorer node path", e);
				throw e;
			}
		}
	}
}
