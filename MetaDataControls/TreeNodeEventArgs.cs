using System;
using System.Windows.Forms;
using System.Drawing;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for TreeNodeAddedEventArgs.
	/// </summary>
	public class TreeNodeAddedEventArgs : System.EventArgs
	{
		#region Fields
		/// <summary>
		/// The node is held as passed and can be replaced by handlers through the Node setter.
		/// </summary>
		private TreeNode eventNode;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets the TreeNode object that is added to the collection.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public TreeNode Node
		{
			get
			{
				return this.eventNode;
			}
			set
			{
				eventNode = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeAddedEventArgs class.
		/// </summary>
		/// <param name="node">[InputOnly] Added node</param>
		/// <returns>
		/// A TreeNodeAddedEventArgs initialized with default values.
		/// </returns>
		public TreeNodeAddedEventArgs(TreeNode node) : base()
		{
			try
			{
				eventNode = node;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node event args object", e);
				throw e;
			}
		}
	}

	/// <summary>
	/// Summary description for TreeNodeInsertedEventArgs.
	/// </summary>
	public class TreeNodeInsertedEventArgs : System.EventArgs
	{
		#region Fields
		private TreeNode eventNode;
		/// <summary>
		/// Position passed by the raiser. It is not checked against the collection size.
		/// </summary>
		private int insertIndex;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets the TreeNode object that is inserted into the collection.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public TreeNode Node
		{
			get
			{
				return this.eventNode;
			}
			set
			{
				eventNode = value;
			}
		}
		/// <summary>
		/// Gets or sets the index location for the inserted node.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public int Index
		{
			get
			{
				return this.insertIndex;
			}
			set
			{
				insertIndex = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeInsertedEventArgs class.
		/// </summary>
		/// <param name="index">[InputOnly] The index location of the inserted node.</param>
		/// <param name="node">[InputOnly] The inserted node.</param>
		/// <returns>
		/// A new TreeNodeInsertedEventArgs initialized with default values.
		/// </returns>
		public TreeNodeInsertedEventArgs(int index, TreeNode node) : base()
		{
			try
			{
				insertIndex = index;
				eventNode = node;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node inserted event args object", e);
				throw e;
			}
		}
	}

	/// <summary>
	/// Summary description for TreeNodeRemovedEventArgs.
	/// </summary>
	public class TreeNodeRemovedEventArgs : System.EventArgs
	{
		#region Fields
		private TreeNode eventNode;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets the TreeNode object that is removed from the collection.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public TreeNode Node
		{
			get
			{
				return this.eventNode;
			}
			set
			{
				eventNode = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeRemovedEventArgs class.
		/// </summary>
		/// <param name="node">[InputOnly] The node removed.</param>
		/// <returns>
		/// A new TreeNodeRemovedEventArgs initialized with default values.
		/// </returns>
		public TreeNodeRemovedEventArgs(TreeNode node) : base()
		{
			try
			{
				eventNode = node;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node event args object", e);
				throw e;
			}
		}
	}

	/// <summary>
	/// Summary description for TreeNodeEnterEventArgs.
	/// </summary>
	public class TreeNodeEnterEventArgs : System.EventArgs
	{
		#region Fields
		private TreeNode enteredNode;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets the TreeNode object associated with the event.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public TreeNode Node
		{
			get
			{
				return this.enteredNode;
			}
			set
			{
				enteredNode = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeEnterEventArgs class.
		/// </summary>
		/// <param name="node">[InputOnly] The Node for the event.</param>
		/// <returns>
		/// A new TreeNodeEnterEventArgs initialized with default values.
		/// </returns>
		public TreeNodeEnterEventArgs(TreeNode node) : base()
		{
			try
			{
				enteredNode = node;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node enter event args object", e);
				throw e;
			}
		}
	}

	/// <summary>
	/// Summary description for TreeNodeLeaveEventArgs.
	/// </summary>
	public class TreeNodeLeaveEventArgs : System.EventArgs
	{
		#region Fields
		private TreeNode leftNode;
		#endregion Fields
		#region Properties
		/// <summary>
		/// Gets or sets the TreeNode object associated with the event.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public TreeNode Node
		{
			get
			{
				return this.leftNode;
			}
			set
			{
				leftNode = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeLeaveEventArgs class.
		/// </summary>
		/// <param name="node">[InputOnly] The Node for the event.</param>
		/// <returns>
		/// A new TreeNodeLeaveEventArgs initialized with default values.
		/// </returns>
		public TreeNodeLeaveEventArgs(TreeNode node) : base()
		{
			try
			{
				leftNode = node;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node leave event args object", e);
				throw e;
			}
		}
	}

	/// <summary>
	/// Summary description for TreeNodeCancelPaintEventArgs.
	/// </summary>
	public class TreeNodeCancelPaintEventArgs : System.EventArgs
	{
		#region Fields
		/// <summary>
		/// Only the handle is stored. It is resolved to a TreeNode when Node is read.
		/// </summary>
		private IntPtr nodeHandle;
		private bool itemSelected;
		private bool itemHasFocus;
		private bool itemClicked;
		private bool itemIsHot;
		private TreeView tView;

		private Rectangle drawingBounds;
		private Graphics graphics;
		/// <summary>
		/// Both cancel flags start false, so default drawing and selection go ahead unless a
		/// handler sets them.
		/// </summary>
		private bool cancelDraw = false;
		private bool cancelSelection = false;

		/// <summary>
		/// Indent depth as given by the caller. It is not derived from the node.
		/// </summary>
		private int nodeindentLevel = 0;
		#endregion Fields
		#region Properties
		/// <summary>
		/// [ReadOnly]
		/// Gets the Graphics object for drawing on the object on the control.
		/// </summary>
		public System.Drawing.Graphics ControlGraphics
		{
			get
			{
				return graphics;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets the drawing boundries of the tree node.
		/// </summary>
		public System.Drawing.Rectangle NodeDrawingBounds
		{
			get
			{
				return this.drawingBounds;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets the level that the node is indented to.
		/// </summary>
		public int NodeLevel
		{
			get
			{
				return nodeindentLevel;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets the tree node object associated with the event.
		/// </summary>
		public TreeNode Node
		{
			get
			{
				if (nodeHandle == System.IntPtr.Zero)
					return null;
				// The node is looked up from its native handle on every read, so the result
				// follows the tree's current state. A zero handle yields null.
				TreeNode node = TreeNode.FromHandle(tView, nodeHandle);
				return node;
			}
		}

		/// <summary>
		/// [ReadOnly]
		/// Gets whether the tree node is selected or not.
		/// </summary>
		public bool NodeSelected
		{
			get
			{
				return this.itemSelected;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets whether the tree node is focused or not.
		/// </summary>
		public bool NodeHasFocus
		{
			get
			{
				return this.itemHasFocus;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets whether the tree node was clicked or not.
		/// </summary>
		public bool NodeWasClicked
		{
			get
			{
				return this.itemClicked;
			}
		}
		/// <summary>
		/// [ReadOnly]
		/// Gets whether the mouse is on the tree node or not.
		/// </summary>
		public bool NodeIsHot
		{
			get
			{
				return this.itemIsHot;
			}
		}
		/// <summary>
		/// Gets or sets whether the event should not draw itself or not.
		/// </summary>
		public bool CancelDefaultDraw
		{
			get
			{
				return this.cancelDraw;
			}
			// Handlers set this to take over drawing of the node.
			set
			{
				cancelDraw = value;
			}
		}
		/// <summary>
		/// Gets or sets whether the node can be selected or not.
		/// </summary>
		public bool CancelSelection
		{
			get
			{
				return this.cancelSelection;
			}
			// Set by handlers to keep the node from being shown as selected. The search tree view
			// sets it for search nodes while a press on one is pending.
			set
			{
				cancelSelection = value;
			}
		}
		#endregion Properties
		/// <summary>
		/// Initializes a new instance of the TreeNodeCancelPaintEventArgs class.
		/// </summary>
		/// <param name="drawGraphics">[InputOnly] Payload passed to the called member.</param>
		/// <param name="treeView">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodehandle">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeSelected">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeHasFocus">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeIsClicked">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeIsHot">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeLevel">[InputOnly] Payload passed to the called member.</param>
		/// <param name="nodeBounds">[InputOnly] Payload passed to the called member.</param>
		/// <returns>
		/// A TreeNodeCancelPaintEventArgs initialized with default values.
		/// </returns>
		public TreeNodeCancelPaintEventArgs(System.Drawing.Graphics drawGraphics, TreeView treeView, IntPtr nodehandle, bool nodeSelected, bool nodeHasFocus, bool nodeIsClicked, bool nodeIsHot, int nodeLevel, Rectangle nodeBounds)
		{
			// Plain field assignments. The try only routes unexpected failures through the shared
			// exception handler before rethrowing.
			try
			{
				nodeHandle = nodehandle;
				itemSelected = nodeSelected;
				itemHasFocus = nodeHasFocus;
				itemClicked = nodeIsClicked;
				itemIsHot = nodeIsHot;
				tView = treeView;
				nodeindentLevel = nodeLevel;
				drawingBounds = nodeBounds;
				this.graphics = drawGraphics;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating tree node cancel paint event args", e);
				throw e;
			}
		}
	}

}
