using System.Windows.Forms;

namespace MetaDataControls
{
	/// <summary>
	/// Base of MetaDataCheckedTreeView and MetaDataSearchTreeView: a tree view whose Nodes are a
	/// MetaDataTreeNodeCollection over the tree's own nodes, with the node hooks they override.
	/// </summary>
	public class MetaDataTreeView : TreeView
	{
		private MetaDataTreeNodeCollection nodes;

		/// <summary>
		/// The tree's nodes, wrapped so the collection's add and remove events are raised.
		/// </summary>
		public new MetaDataTreeNodeCollection Nodes
		{
			get
			{
				if (nodes == null)
					nodes = new MetaDataTreeNodeCollection(base.Nodes);
				return nodes;
			}
		}

		protected virtual void OnTreeNodeEnter(TreeNodeEnterEventArgs e)
		{
		}

		protected virtual void OnTreeNodeLeave(TreeNodeLeaveEventArgs e)
		{
		}

		protected virtual void OnTreeNodeBeforePaint(ref TreeNodeCancelPaintEventArgs e)
		{
		}

		protected virtual void OnTreeNodeAfterPaint(TreeNodeCancelPaintEventArgs e)
		{
		}
	}
}
