using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for MetaDataSearchTreeView.
	/// </summary>
	public class MetaDataSearchTreeView : MetaDataControls.MetaDataTreeView
	{
		#region BitBlt
		[System.Runtime.InteropServices.DllImport("gdi32.dll")]
		private static extern bool BitBlt(IntPtr hdcDest, // handle to destination DC
			int nXDest,  // x-coord of destination upper-left corner
			int nYDest,  // y-coord of destination upper-left corner
			int nWidth,  // width of destination rectangle
			int nHeight, // height of destination rectangle
			IntPtr hdcSrc,   // handle to source DC
			int nXSrc,   // x-coordinate of source upper-left corner
			int nYSrc,   // y-coordinate of source upper-left corner
			int dwRop   // raster operation code
			);
		#endregion BitBlt
		#region Fields
		// Component Events
		public delegate void MetaDataSearchClickedHandler(object sender, MetaDataSearchClickedEventArgs e);
		public event MetaDataSearchClickedHandler MetaDataSearchClicked;

		// Component Designer generated fields
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Pulse timing in milliseconds and gamma bounds. The gamma value moves between Min and Max
		/// in steps of Shift, and the step is scaled by ShiftReduction once gamma is within
		/// ReductionThreshold of either bound.
		/// </summary>
		protected static int PulseInterval = 70;
		protected static float PulseGammaMax = (float)2.5;
		protected static float PulseGammaMin = (float)0.2;
		protected static float PulseGammaShift = (float)0.2;
		protected static float PulseGammaReductionThreshold = (float)0.2;
		protected static float PulseGammaShiftReduction = (float)0.2;

		// Other Fields
		private int hoverIndex;
		private MetaDataSearchTreeNodeCollection nodes; // see public field property nodes below
		private System.Drawing.Imaging.ColorMatrix cmDefault; 
		private System.Drawing.Imaging.ColorMatrix cmNormal; 
		private System.Drawing.Imaging.ImageAttributes iaDefault;
		private System.Drawing.Imaging.ImageAttributes iaNormal;
		private bool searchNodeClicked;
		private Hashtable nodePulseHash;
		protected float gamma;
		protected float gammaShift;

		/// <summary>
		/// Pairs a pulsing node with the timer that drives it. This is a value type, so changes to
		/// a copy taken from the table are not seen in the table.
		/// </summary>
		private struct SearchNodePulse
		{
			public MetaDataSearchNode Node;
			public System.Threading.Timer NodeTimer;
		}
		#endregion
		#region Properties
		int startingImage = 0;
		int nodeCount = 0;
		bool pulsing = false;
		/// <summary>
		/// [ReadOnly]
		/// Gets the collection of tree nodes that are assigned to the Jalrolio search tree view control.
		/// </summary>
		public MetaDataSearchTreeNodeCollection Nodes
		{
			get
			{
				return nodes;
			}
		}
		#endregion
	
		/// <summary>
		/// Initializes a new instance of the MetaDataSearchTreeView class.
		/// </summary>
		/// <returns>
		/// A MetaDataSearchTreeView initialized with default values.
		/// </returns>
		public MetaDataSearchTreeView()
		{
			try
			{
				nodeCount = 0;
				InitializeComponent();
				startingImage = 2;
				// The search node collection wraps the base collection's storage, and its index
				// argument is set to 2 after component setup.
				nodes = new MetaDataSearchTreeNodeCollection(base.Nodes.collectionBase, startingImage);
				
				cmDefault = new System.Drawing.Imaging.ColorMatrix();
				// Matrix33 scales alpha, so images drawn with this matrix come out at half
				// opacity.
				cmDefault.Matrix33 = (float)0.5;

				iaDefault = new System.Drawing.Imaging.ImageAttributes();
				iaDefault.SetColorMatrix(cmDefault,System.Drawing.Imaging.ColorMatrixFlag.Default,System.Drawing.Imaging.ColorAdjustType.Bitmap);

				cmNormal = new System.Drawing.Imaging.ColorMatrix();
				// Each output colour channel is the average of red, green and blue, which gives a
				// greyscale image, also at half opacity.
				cmNormal.Matrix00 = (float)0.33333333;
				cmNormal.Matrix01 = (float)0.33333333;
				cmNormal.Matrix02 = (float)0.33333333;
				cmNormal.Matrix10 = (float)0.33333333;
				cmNormal.Matrix11 = (float)0.33333333;
				cmNormal.Matrix12 = (float)0.33333333;
				cmNormal.Matrix20 = (float)0.33333333;
				cmNormal.Matrix21 = (float)0.33333333; 
				cmNormal.Matrix22 = (float)0.33333333;
				cmNormal.Matrix33 = (float)0.5;

				iaNormal = new System.Drawing.Imaging.ImageAttributes();
				iaNormal.SetColorMatrix(cmNormal,System.Drawing.Imaging.ColorMatrixFlag.Default,System.Drawing.Imaging.ColorAdjustType.Bitmap);

				nodePulseHash = new Hashtable();
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating meta data search tre view", e);
				throw e;
			}
		}

		/// <summary>
		/// Releases the managed and unmanaged resources that are used by the Jalrolio Search TreeView Control.
		/// </summary>
		/// <param name="disposing">[InputOnly] true to release both managed and unmanaged resources; false to release only unmanaged resources</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
				if (nodePulseHash != null)
				{
					foreach (SearchNodePulse pulse in nodePulseHash.Values)
					{
						if (pulse.NodeTimer != null)
						{
							pulse.NodeTimer.Dispose();
						}
					}
					nodePulseHash.Clear();
				}
			}
			base.Dispose( disposing );
		}
	
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
		}
		#endregion
	
		#region Events
		/// <summary>
		/// Gets or sets the index value of a custom or predefined image that is displayed in the TreeView control as the mouse pointer passes over a TreeNode.
		/// </summary>
		/// <returns>
		/// Payload returned from the called member.
		/// </returns>
		public int MouseOverImageIndex 
		{
			get
			{
				return hoverIndex;
			}
			set
			{
				hoverIndex = value;
			}
		}
	
		/// <summary>
		/// Raises the TreeNodeEnter event.
		/// </summary>
		/// <param name="e">[InputOnly] A TreeNodeEnterEventArgs that contains the event data.</param>
		/// <remarks>
		/// <para>Raising an event invokes the event handler through a delegate.</para>
		/// <para>The OnTreeNodeEnter method also allows derived classes to handle the event without attaching a delegate. This is the preferred technique for handling the event in a derived class.</para>
		/// <para>When overriding OnTreeNodeEnter in a derived class, be sure to call the base class's OnTreeNodeEnter method so that registered delegates receive the event.</para>
		/// </remarks>
		protected override void OnTreeNodeEnter(TreeNodeEnterEventArgs e)
		{
			try
			{
				base.OnTreeNodeEnter( e );
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing tree node enter event", ex);
				throw ex;
			}
		}
		
		/// <summary>
		/// Raises the TreeNodeLeave event.
		/// </summary>
		/// <param name="e">[InputOnly] A TreeNodeLeaveEventArgs that contains the event data.</param>
		/// <remarks>
		/// <para>Raising an event invokes the event handler through a delegate.</para>
		/// <para>The OnTreeNodeLeave method also allows derived classes to handle the event without attaching a delegate. This is the preferred technique for handling the event in a derived class.</para>
		/// <para>When overriding OnTreeNodeLeave in a derived class, be sure to call the base class's OnTreeNodeLeave method so that registered delegates receive the event.</para>
		/// </remarks>
		protected override void OnTreeNodeLeave(TreeNodeLeaveEventArgs e)
		{
			try
			{
				base.OnTreeNodeLeave( e );
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing tree node leave event", ex);
				throw ex;
			}
		}
		
		/// <summary>
		/// Raises the TreeViewMouseUp event.
		/// </summary>
		/// <param name="e">[InputOnly] A MouseEventArgs that contains the event data.</param>
		/// <remarks>
		/// <para>Raising an event invokes the event handler through a delegate.</para>
		/// <para>The OnMouseUp method also allows derived classes to handle the event without attaching a delegate. This is the preferred technique for handling the event in a derived class.</para>
		/// <para>When overriding OnMouseUp in a derived class, be sure to call the base class's OnMouseUp method so that registered delegates receive the event.</para>
		/// </remarks>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			// A search-node click is raised only when both the press and the release land on a
			// search node. The flag set in OnMouseDown is cleared only when it fires.
			try
			{
				TreeNode node = null;
				node = base.GetNodeAt(e.X, e.Y);
			
				if (this.searchNodeClicked == true)
				{
					if (node != null)
					{
						// Nodes are identified by their exact runtime type name, so subclasses of
						// MetaDataSearchNode do not count as search nodes here.
						if (node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
						{
							if(MetaDataSearchClicked != null)
							{
								MetaDataSearchClickedEventArgs mdsce = new MetaDataSearchClickedEventArgs((MetaDataSearchNode)node);
								MetaDataSearchClicked(this, mdsce);
							}
							searchNodeClicked = false;
						}
					}
				}
				base.OnMouseUp(e);
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing on mouse up event", ex);
				throw ex;
			}
		}
		
		/// <summary>
		/// Raises the TreeViewMouseDown event.
		/// </summary>
		/// <param name="e">[InputOnly] A MouseEventArgs that contains the event data.</param>
		/// <remarks>
		/// <para>Raising an event invokes the event handler through a delegate.</para>
		/// <para>The OnMouseDown method also allows derived classes to handle the event without attaching a delegate. This is the preferred technique for handling the event in a derived class.</para>
		/// <para>When overriding OnMouseDown in a derived class, be sure to call the base class's OnMouseDown method so that registered delegates receive the event.</para>
		/// </remarks>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			try
			{
				TreeNode node = null;
				node = base.GetNodeAt(e.X, e.Y);
			
				// Records whether this press began on a search node. Every press resets the flag,
				// so a press elsewhere cancels a pending click.
				if (node != null && node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
				{
					searchNodeClicked = true;
				}
				else
				{
					searchNodeClicked = false;
				}
				base.OnMouseDown(e);
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing on mouse down event", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Raises the TreeViewBeforeSelect event.
		/// </summary>
		/// <param name="e">[InputOnly] A TreeViewCancelEventArgs that contains the event data.</param>
		/// <remarks>
		/// <para>Raising an event invokes the event handler through a delegate.</para>
		/// <para>The OnBeforeSelect method also allows derived classes to handle the event without attaching a delegate. This is the preferred technique for handling the event in a derived class.</para>
		/// <para>When overriding OnBeforeSelect in a derived class, be sure to call the base class's OnBeforeSelect method so that registered delegates receive the event.</para>
		/// </remarks>
		protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
		{
			try
			{
				// Search nodes can never become the selected node. Selection is cancelled before
				// base handlers run, and they still see the cancelled state.
				if (e.Node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
				{
					e.Cancel = true;
				}
				base.OnBeforeSelect(e);
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing on before select event", ex);
				throw ex;
			}
		}
		/// <summary>
		/// Raises the event before the tree node is painted.
		/// </summary>
		/// <param name="e">[InputOnly] Data used for the event.</param>
		protected override void OnTreeNodeBeforePaint(ref TreeNodeCancelPaintEventArgs e)
		{
			try
			{
				if (e.Node != null)
				{
					// Any paint of a node that is in the pulse table stops its pulsing first, so a
					// repaint ends the animation for that node.
					if (nodePulseHash.Contains(e.Node.Handle.ToInt32()) == true)
					{
						if (e.Node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
						{
							StopPulsing((MetaDataSearchNode)e.Node);
						}
					}
				}

				// While a mouse press on a search node is pending, painting of a visible search
				// node asks the base not to show it as selected.
				if (this.searchNodeClicked == true)
				{
					if (e.Node != null)
					{
						if (e.Node.IsVisible == true)
						{
							if (e.Node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
							{
								e.CancelSelection = true;
							}
						}
					}
				}	

				// Search nodes not currently pulsing are drawn here instead of by the base
				// painter: the 16x16 icon is redrawn through iaDefault, whose alpha factor of 0.5
				// gives the semi-transparent look. Pulsing nodes and all other nodes fall through
				// to the base paint.
				if (e.Node != null && nodePulseHash.Contains(e.Node.Handle.ToInt32()) == false && e.Node.IsVisible == true && e.Node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchNode"))
				{
					Graphics g = this.CreateGraphics();
					System.Drawing.Rectangle rect = new Rectangle();
					// The icon sits 19 pixels left of the node text bounds, so the 16-pixel image
					// leaves a 3-pixel gap before the label.
					rect.X = e.Node.Bounds.X - 19;
					rect.Y = e.Node.Bounds.Y;
					rect.Width = 16;
					rect.Height = 16;
					g.DrawImage(this.ImageList.Images[e.Node.ImageIndex] , rect, 0, 0, 16, 16, GraphicsUnit.Pixel, iaDefault); 
					g.Dispose();
				}
				else
				{
					base.OnTreeNodeBeforePaint(ref e);
				}
			}
			catch(Exception ex)
			{	
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing on tree node before paint event", ex);
				throw ex;
			}
		}
		
		/// <summary>
		/// Starts a pulse from full gamma moving downward. Adding a node whose handle is already in
		/// the table throws from Hashtable.Add, which is rethrown.
		/// </summary>
		protected virtual void StartPulsing(MetaDataSearchNode node)
		{
			try
			{
				pulsing = true;
				SearchNodePulse snode = new SearchNodePulse();
				snode.Node = node;
				gamma = PulseGammaMax;
				gammaShift = -(PulseGammaShift);
				nodePulseHash.Add(node.Handle.ToInt32(), snode);
				System.Threading.TimerCallback callBack = new System.Threading.TimerCallback(TimerOnTick);
				// The struct is copied into the table before its timer is set, so it is stored
				// again under the same key to keep the timer reference.
				snode.NodeTimer = new System.Threading.Timer(callBack,snode.Node,0,PulseInterval);
				nodePulseHash[node.Handle.ToInt32()] = snode;
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error starting pulsing", e);
				throw e;
			}
		}

		/// <summary>
		/// Timer callback for a pulsing search node. It runs on a thread-pool thread every
		/// PulseInterval milliseconds, 70 by default, not on the UI thread.
		/// </summary>
		protected void TimerOnTick(object node)
		{
			try
			{
				if (this.IsDisposed || !this.IsHandleCreated)
				{
					return;
				}
				if (this.InvokeRequired)
				{
					try
					{
						this.BeginInvoke(new System.Threading.TimerCallback(TimerOnTick), new object[] { node });
					}
					catch (InvalidOperationException)
					{
					}
					return;
				}
				// A null state object clears the whole pulse table without disposing the timers it
				// holds.
				if (node == null)
				{
					nodePulseHash = new Hashtable();
				}
				else
				{
					MetaDataSearchNode mdsNode = (MetaDataSearchNode)node;
					// Near either end of the range the step is scaled down by
					// PulseGammaShiftReduction. Example: from 2.5 with a shift of -0.2, gamma
					// first moves by only -0.04 while it is within 0.2 of 2.5, then by full -0.2
					// steps toward 0.2, and slows again near the bottom.
					if ((gamma - PulseGammaMin) < PulseGammaReductionThreshold || (PulseGammaMax - gamma) < PulseGammaReductionThreshold)
					{
						gamma += gammaShift * PulseGammaShiftReduction;
					}
					else
					{
						gamma += gammaShift;
					}
					// The direction only flips once gamma reaches or passes a bound, so gamma can
					// overshoot PulseGammaMin or PulseGammaMax by up to one step before turning
					// back.
					if (gamma <= PulseGammaMin || gamma >= PulseGammaMax)
					{
						gammaShift = -gammaShift;
					}
					// gamma and gammaShift are single fields shared by every pulsing node, and
					// iaDefault is also used by the static paint, so pulses on several nodes step
					// one common value.
					iaDefault.SetGamma(gamma, System.Drawing.Imaging.ColorAdjustType.Bitmap);

					Graphics g = this.CreateGraphics();
					System.Drawing.Rectangle rect = new Rectangle();
					rect.X = mdsNode.Bounds.X - 19;
					rect.Y = mdsNode.Bounds.Y;
					rect.Width = 16;
					rect.Height = 16;
					g.DrawImage(this.ImageList.Images[mdsNode.ImageIndex] , rect, 0, 0, 16, 16, GraphicsUnit.Pixel, iaDefault); 
					g.Dispose();
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing timer on tick event", e);
				throw e;
			}
		}

		/// <summary>
		/// Disposes the node's timer and drops its entry. An entry with no timer is left in the
		/// table.
		/// </summary>
		protected virtual void StopPulsing(MetaDataSearchNode node)
		{
			try
			{
				SearchNodePulse snode;
				// The pulse table is keyed by the node's native handle as an int.
				if (nodePulseHash.Contains(node.Handle.ToInt32()))
				{
					snode = (SearchNodePulse)nodePulseHash[node.Handle.ToInt32()];
					if (snode.NodeTimer != null)
					{
						snode.NodeTimer.Dispose();
						nodePulseHash.Remove(node.Handle.ToInt32());
					}
				}
			}
			catch(Exception e)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing stop pulsing", e);
				throw e;
			}
		}
		#endregion
	}
}
