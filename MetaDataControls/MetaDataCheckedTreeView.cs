using System;
using System.Drawing;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
	/// <summary>
	/// This class inherits from MetaDataTreeView and adds support for checkboxes.  This control
	/// is compatible with the Windows UI.
	/// </summary>
	public class MetaDataCheckedTreeView : MetaDataTreeView
	{
		private System.Windows.Forms.ImageList checkedImageList;
		private System.ComponentModel.IContainer components;

		//checked nodes keyed by full path
		private System.Collections.Hashtable checkedNodes;

		/// <summary>
		/// Gets checked nodes
		/// </summary>
		public MetaDataCheckedTreeNode [] CheckedNodes
		{
			get
			{
				MetaDataCheckedTreeNode [] nodes;
                int i;
                MetaDataCheckedTreeNode [] returnValue;
				
				try
				{
                    // The array is sized from the current count and filled in hash order, so
                    // callers get no particular ordering of the ticked nodes.
                    nodes = new MetaDataCheckedTreeNode[checkedNodes.Count];

                    i = 0;

                    foreach( MetaDataCheckedTreeNode node in checkedNodes.Values )
                    {
                        nodes[ i ] = node;
                        i++;
                    } // foreach

                    returnValue = nodes;
				}
				catch( Exception exc )
				{
					ExceptionHandler.HandleMethodException("Error getting checked nodes from tree", exc);
					// Rethrowing with "throw exc" resets the stack trace to this line after the
					// handler has logged it.
					throw exc;
				} // catch

                return( returnValue );
			} // get
		} // CheckedNodes

		//skip the check event raised by our own state change
		private bool ignoreNextEvent = false;

		/// <summary>
		/// Constructor
		/// </summary>
		public MetaDataCheckedTreeView()
		{
			try
			{
				//initialize controls
				InitializeComponent();

				//for compatability with Windows UI, force checkboxes
				CheckBoxes = true;

				//create tree node collection
				checkedNodes = new System.Collections.Hashtable();
			}
			catch(Exception exc)
			{
                ExceptionHandler.HandleMethodException("Error creating meta data checked tree view", exc);
				throw exc;
			} // catch
		} // constructor

		/// <summary>
		/// Keeps checkedNodes in step with the Checked flag, keyed by FullPath, so two nodes with
		/// the same path share one entry and renaming or moving a node leaves a stale key.
		/// </summary>
		protected override void OnAfterCheck(TreeViewEventArgs e)
		{
			try
			{
				//keep checked nodes collection up to date
				if((e.Node.Checked == true) && (e.Node is MetaDataCheckedTreeNode) && checkedNodes.Contains(e.Node.FullPath) == false)
					checkedNodes.Add(e.Node.FullPath, e.Node);
				else
					if((e.Node.Checked == false) && checkedNodes.Contains(e.Node.FullPath))
						checkedNodes.Remove(e.Node.FullPath);

				//default
				base.OnAfterCheck(e);
			}
			catch(Exception exc)
			{
                ExceptionHandler.HandleMethodException("Error processing on after check", exc);
				throw exc;
			} // catch
		} // OnAfterCheck

        /// <summary>
        /// Each click advances the node one step through Unchecked, Checked, Indeterminate,
        /// IndeterminateUnchecked and back; the native check box only knows on and off, so the two
        /// indeterminate states are drawn by hand.
        /// </summary>
        protected override void OnBeforeCheck( TreeViewCancelEventArgs e )
        {
            try
            {
                // ignore if we have just set this for simple MetaDataCheckedTreeNode states
                if ( ignoreNextEvent == false )
                {
                    // happy days, proceed as normal
				    if ( e.Node != null )
				    {
					    // determine real type to know if we should ignore this event
                        if ( e.Node.GetType().ToString().Equals( "MetaDataControls.MetaDataCheckedTreeNode" ) == true ||
                            e.Node.GetType().BaseType.ToString().Equals( "MetaDataControls.MetaDataCheckedTreeNode" ) == true )
					    {
						    MetaDataCheckedTreeNode node;
						
						    //get real type
						    node = ( MetaDataCheckedTreeNode )e.Node;
						
						    //update node check states
						    if ( node.ChangingState == false )
							    SetNodeCheckedState( node );

                            // Both indeterminate states are painted over the native box. A click's
                            // native toggle is cancelled, so Checked stays true for Indeterminate;
                            // the change that the CheckState setter makes goes through.
                            if ( node.CheckState == TreeNodeCheckState.Indeterminate || node.CheckState == TreeNodeCheckState.IndeterminateUnchecked )
						    {
							    //draw mix checked node
							    Graphics g;

							    //create usable graphics object
							    g = CreateGraphics();

							    //draw tri state node (not checked | checked | indeterminate)
								DrawCheckedNode( g, node );

								//tidy up
							    g.Dispose();

							    //handle ignore next event
							    if ( node.CheckState == TreeNodeCheckState.IndeterminateUnchecked )
							    {
								    // Setting Checked here raises OnBeforeCheck again; the flag
								    // makes that nested call only clear the flag instead of
								    // advancing the state a second time.
								    ignoreNextEvent = true;
								    node.Checked = false;
							    } // if
							    
							    //cancel event
							    e.Cancel		= !node.ChangingState;
							
							    //do rest of stuff
							    base.OnBeforeCheck( e );
						    } // if
						    else
							if ( node.CheckState == TreeNodeCheckState.Unchecked )
						    {
							    // Coming back to Unchecked, Checked is still true from
							    // Indeterminate, so it is forced to true and the nested event is
							    // skipped by the flag.
							    ignoreNextEvent = true;
							    node.Checked	= true;

							    //do rest of stuff
							    base.OnBeforeCheck( e );
						    } // else if
					    } // if
					    else
						    //default
						    base.OnBeforeCheck( e );
				    } // if
				    else
					    //default
					    base.OnBeforeCheck( e );
                } // if
                else
                {
                    // reset flag
                    ignoreNextEvent = false;
                } // else
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error processing on before check", exc);
				throw exc;
			} // catch
		} // OnBeforeCheck

		/// <summary>
		/// Only the two indeterminate states are custom drawn; Unchecked and Checked keep the
		/// default check box.
		/// </summary>
		protected override void OnTreeNodeAfterPaint(TreeNodeCancelPaintEventArgs e)
		{
			try
			{
				if (e.Node != null)
				{
					//determine real type to know if we should ignore this event
					if (e.Node.GetType().ToString().Equals("MetaDataControls.MetaDataCheckedTreeNode") ||
						e.Node.GetType().BaseType.ToString().Equals("MetaDataControls.MetaDataCheckedTreeNode"))
					{
                        MetaDataCheckedTreeNode node;
						
						//get real type
						node = (MetaDataCheckedTreeNode)e.Node;
						
						//update node check states
                        if ( node.CheckState == TreeNodeCheckState.Indeterminate || node.CheckState == TreeNodeCheckState.IndeterminateUnchecked )
						{
							//draw tri state node here (not checked | checked | indeterminate)
							DrawCheckedNode(e.ControlGraphics, node);

							//cancel default drawing
							e.CancelDefaultDraw = true;
						} // if
					} // if
				} // if
			}
			catch(Exception exc)
			{
                ExceptionHandler.HandleMethodException("Error processing on tree node after paint for checked tree", exc);
				throw exc;
			} // catch
		} // OnTreeNodeAfterPaint

		/// <summary>
		/// Changes only the stored state without touching Checked, so the caller decides how the
		/// native box follows.
		/// </summary>
		private void SetNodeCheckedState(TreeNode node)
		{
			try
			{
				// Matches the exact type or one direct subclass by name; deeper subclasses are not
				// handled.
				if ((node != null && node.GetType().ToString().Equals("MetaDataControls.MetaDataCheckedTreeNode")) ||
					(node.GetType().BaseType != null && node.GetType().BaseType.ToString().Equals("MetaDataControls.MetaDataCheckedTreeNode")))
				{
					MetaDataCheckedTreeNode metaDataCheckedTreeNode;
						
					//get real type
					metaDataCheckedTreeNode = (MetaDataCheckedTreeNode)node;
                    switch ( metaDataCheckedTreeNode.CheckState )
                    {
                        // nomral to ticked
                        case TreeNodeCheckState.Unchecked:
                            metaDataCheckedTreeNode.SetCheckStateWithoutEvents( TreeNodeCheckState.Checked );
                            break;

                        // ticked to intermediate
                        case TreeNodeCheckState.Checked:
                            metaDataCheckedTreeNode.SetCheckStateWithoutEvents( TreeNodeCheckState.Indeterminate );
                            break;

                        // intermediate to intermediate off
                        case TreeNodeCheckState.Indeterminate:
                            metaDataCheckedTreeNode.SetCheckStateWithoutEvents( TreeNodeCheckState.IndeterminateUnchecked );
                            break;

                        // intermediate off to normal
                        case TreeNodeCheckState.IndeterminateUnchecked:
						    metaDataCheckedTreeNode.SetCheckStateWithoutEvents( TreeNodeCheckState.Unchecked );
                            break;
                    } // switch
				} // if
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error processing set checked state", exc);
				throw exc;
			} // catch
		} // SetNodeCheckedState

        private void DrawCheckedNode(Graphics g, MetaDataCheckedTreeNode node)
        {
            try
            {
                Rectangle bounds;

                // find checked node's bounds
                bounds = new Rectangle();
				// The box is assumed to sit 35 pixels left of the label at 16 by 16, one pixel
				// below the node top; a different indent or image size shifts it.
				bounds.X		= node.Bounds.X - 35;
				bounds.Y		= node.Bounds.Y + 1;
				bounds.Width	= 16;
				bounds.Height	= 16;
						
                // Image 0 of checkedImageList is the indeterminate glyph and image 1 the
                // indeterminate-unchecked glyph.
                if (node.CheckState == TreeNodeCheckState.Indeterminate)
                    g.DrawImage(checkedImageList.Images[0], bounds.X, bounds.Y, bounds.Width, bounds.Height);
                else
                    g.DrawImage(checkedImageList.Images[1], bounds.X, bounds.Y, bounds.Width, bounds.Height);
            }
			catch(Exception exc)
			{
                ExceptionHandler.HandleMethodException("Error processing draw checked node", exc);
				throw exc;
			} // catch
        } // DrawCheckedNode

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MetaDataCheckedTreeView));
            this.checkedImageList = new System.Windows.Forms.ImageList(this.components);
            this.checkedImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.checkedImageList.ImageSize = new System.Drawing.Size(16, 16);
            this.checkedImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("checkedImageList.ImageStream")));
            this.checkedImageList.TransparentColor = System.Drawing.Color.Transparent;
        }
		#endregion
	}
}
