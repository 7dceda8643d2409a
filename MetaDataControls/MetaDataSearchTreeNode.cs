using System;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for MetaDataSearchTreeNode.
	/// </summary>
	public class MetaDataSearchTreeNode : TreeNode
	{
		//child nodes with search token support
		private MetaDataSearchTreeNodeCollection nodes;

		#region Public Properties

		/// <summary>
		/// Gets the child nodes.  This collection makes use of MetaDataSearchTreeNodeCollection
		/// </summary>
		public new MetaDataSearchTreeNodeCollection Nodes
		{
			get{return(nodes);}
		} // Nodes

		/// <summary>
		/// Gets first node or NULL
		/// </summary>
		public new TreeNode FirstNode
		{
			// Reads through the wrapping indexer, which skips a top placeholder; null is returned
			// when the first visible entry is the placeholder.
			get
			{
				if(base.Nodes.Count > 0)
				{
					TreeNode node = Nodes[0];
					if(node == null || node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
						//returns NULL or node (cannot return the search node)
						return(null);
					else
						return(node);
				} // if
				else
					return(null);
			} // get
		} // FirstNode

		/// <summary>
		/// Gets next node or NULL
		/// </summary>
		public new TreeNode NextNode
		{
			// Base siblings include the placeholder, so reaching it ends the walk with null.
			get
			{
				//get base
				TreeNode node = base.NextNode;

				if(node == null || node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
					//returns NULL or node (cannot return the search node)
					return(null);
				else
					return(node);
			} // get
		} // NextNode

		/// <summary>
		/// Gets last node or NULL
		/// </summary>
		public new TreeNode LastNode
		{
			get
			{
				if(base.Nodes.Count > 0)
				{
					// When the placeholder sits at the bottom the last entry is the placeholder,
					// so this returns null even with real children present.
					TreeNode node = Nodes[Nodes.Count-1];
					if(node == null || node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
						//returns NULL or node (cannot return the search node)
						return(null);
					else
						return(node);
				} // if
				else
					return(null);
			} // get
		} // LastNode

		/// <summary>
		/// Gets previous node or NULL
		/// </summary>
		public new TreeNode PrevNode
		{
			get
			{
				//get base
				TreeNode node = base.PrevNode;

				if(node == null || node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
					//returns NULL or node (cannot return the search node)
					return(null);
				else
					return(node);
			} // get
		} // PrevNode
		#endregion

        #region MetaDataSearchTreeNode constructors

		/// <summary>
		/// default constructor for the class.  No namespaces or traversal semantics are specified.
		/// </summary>
		/// <param name="text">
		/// the text to display for this node
		/// </param>
		public MetaDataSearchTreeNode(string text) : base(text)
		{
			try
			{
				//set transversal semantics for new node
				nodes = new MetaDataSearchTreeNodeCollection(base.Nodes);
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error creating new meta data search tree node", exc);
				throw exc;
			} // catch
		} // constructor
        #endregion
	} // MetaDataSearchTreeNode
}
