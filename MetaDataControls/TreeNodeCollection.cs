using System;
using System.Collections;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for MetaDataTreeNodeCollection.
	/// </summary>
	public class MetaDataTreeNodeCollection
	{
		#region delegates

		//define delegate to handle events invoked by collection class
		public delegate void BeforeTreeNodeAddedHandler( object sender, TreeNodeAddedEventArgs e );
		public delegate void AfterTreeNodeAddedHandler( object sender, TreeNodeAddedEventArgs e );
		public delegate void BeforeTreeNodeInsertedHandler( object sender, TreeNodeInsertedEventArgs e );
		public delegate void AfterTreeNodeInsertedHandler( object sender, TreeNodeInsertedEventArgs e );
		public delegate void BeforeTreeNodeRemovedHandler( object sender, TreeNodeRemovedEventArgs e );
		public delegate void AfterTreeNodeRemovedHandler( object sender, TreeNodeRemovedEventArgs e );
		#endregion

		#region Events

        // declare events
		public event BeforeTreeNodeAddedHandler    BeforeTreeNodeAdded;
		public event AfterTreeNodeAddedHandler     AfterTreeNodeAdded;
		public event BeforeTreeNodeInsertedHandler BeforeTreeNodeInserted;
		public event AfterTreeNodeInsertedHandler  AfterTreeNodeInserted;
		public event BeforeTreeNodeRemovedHandler  BeforeTreeNodeRemoved;
		public event AfterTreeNodeRemovedHandler   AfterTreeNodeRemoved;
		#endregion

		#region Public Messages & Properties
		public virtual int Count
		{
			get
			{
				// Count, indexer and the rest pass straight through to the wrapped collection.
				return this.collectionBase.Count;
			}
		}

		public bool IsReadOnly
		{
			get
			{
				return this.collectionBase.IsReadOnly;
			}
		}

		public TreeNode this[int index]
		{ 
			get
			{
				return this.collectionBase[index];
			}
			set
			{
				this.collectionBase[index] = value;
			}
		}
		#endregion

		#region constructor

		/// <summary>
		/// The default constructor for the namespace responsible for storing tree nodes.
		/// </summary>
		/// <param name="nodeCollection">
		/// the collection of tree nodes maintained by this object
		/// </param>
		public MetaDataTreeNodeCollection(TreeNodeCollection nodeCollection)
		{
			try
			{
				this.collectionBase = nodeCollection;
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error creating meta data tree node collection", exc);
				throw exc;
			} // catch
		} // constructor
        #endregion


		/// <summary>
		/// Add a node to the collection at the default position.
		/// </summary>
		/// <param name="node">
		/// the node that should be added to the collection
		/// </param>
		/// <returns>
		/// the index of the newly added node
		/// </returns>
		public virtual int Add(TreeNode node)
		{
			// The before event fires ahead of the base add, so a handler that throws stops the
			// add.
			try
			{
				//see if we have a handler for this event
				if(this.BeforeTreeNodeAdded != null)
				{
					// create event arguments object
					TreeNodeAddedEventArgs eventObj = new TreeNodeAddedEventArgs(node);

					//invoke callback to processing function
					this.BeforeTreeNodeAdded(this,eventObj);
				} // if
				
				//add to collection
				int returnVal = collectionBase.Add(node);

				//see if we have a handler for this event
				if(this.AfterTreeNodeAdded != null)
				{
					//create event arguments object
					TreeNodeAddedEventArgs eventObj = new TreeNodeAddedEventArgs(node);
					
					//invoke callback to processing function
					this.AfterTreeNodeAdded(this,eventObj);
				} // if
		
				return(returnVal);
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error adding tree node in override", exc);
				throw exc;
			} // catch
		} // function Add


		/// <summary>
		/// Add a node to the collection at the default position using the specified text
		/// </summary>
		/// <param name="text">
		/// the string that is attached to the node (and should be visible maybe)
		/// </param>
		/// <returns>
		/// the newly added node
		/// </returns>
		public virtual TreeNode Add(string text)
		{
			try
			{
				//create node using default constructor
				TreeNode node = new TreeNode(text);

				//see if we have a handler for this event
				if(this.BeforeTreeNodeAdded != null)
				{
					//create event arguments object
					TreeNodeAddedEventArgs eventObj = new TreeNodeAddedEventArgs(node);
					
					//invoke callback to processing function
					this.BeforeTreeNodeAdded(this,eventObj);
				} // if
				
				//add to collection
				collectionBase.Add(node);

				//background notification
				if(this.AfterTreeNodeAdded != null)
				{
					//create event arguments object
					TreeNodeAddedEventArgs eventObj = new TreeNodeAddedEventArgs(node);
					
					//invoke callback to processing function
					this.AfterTreeNodeAdded(this,eventObj);
				} // if

				//return created node
				return(node);
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error adding tree node in override", exc);
				throw exc;
			} // catch
		} // function Add


		/// <summary>
		/// Add an array of nodes to the collection
		/// </summary>
		/// <param name="nodes">
		/// the array of nodes to add to this collection
		/// </param>
		public virtual void AddRange(TreeNode [] nodes)
		{
			try
			{
				// ensure input is valid
				if(nodes == null)
				{
					// A null array is rejected before any add; a null entry inside it is passed on
					// to Add.
					throw(new System.ArgumentNullException("Null tree node array passed to function"));
				} // if

				//iterate through array, adding each node
				foreach(TreeNode node in nodes)
				{
					//add to end of list
					Add(node);
				} // foreach
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error adding range of tree nodes", exc);
				throw exc;
			} // catch
		} // function AddRange
	

		/// <summary>
		/// Insert a node into this collection at the specified index
		/// </summary>
		/// <param name="index">
		/// the index in this collection where the new node should be inserted
		/// </param>
		/// <param name="node">
		/// the node that should be added to the collection
		/// </param>
		public virtual void Insert(int index, TreeNode node)
		{
			try
			{
				//see if we have a handler for this event
				if(this.BeforeTreeNodeInserted != null)
				{
					//create event arguments object
					TreeNodeInsertedEventArgs eventObj = new TreeNodeInsertedEventArgs(index,node);
					
					//invoke callback to processing function
					this.BeforeTreeNodeInserted(this,eventObj);
				} // if
				
				//add to collection
				collectionBase.Insert(index,node);

				//see if we have a handler for this event
				if(this.AfterTreeNodeInserted != null)
				{
					//create event arguments object
					TreeNodeInsertedEventArgs eventObj = new TreeNodeInsertedEventArgs(index,node);
					
					//invoke callback to processing function
					this.AfterTreeNodeInserted(this,eventObj);
				} // if
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error inserting tree node in override", exc);
				throw exc;
			} // catch
		} // function Insert


		/// <summary>
		/// Removes a specified node from the collection
		/// </summary>
		/// <param name="node">
		/// the node that should be removed from the collection
		/// </param>
		public virtual void Remove(TreeNode node)
		{
			try
			{
				//see if we have a handler for this event
				if(this.BeforeTreeNodeRemoved != null)
				{
					//create event arguments object
					TreeNodeRemovedEventArgs eventObj = new TreeNodeRemovedEventArgs(node);
					
					//invoke callback to processing function
					this.BeforeTreeNodeRemoved(this,eventObj);
				} // if
				
				//remove from base collection
				collectionBase.Remove(node);

				//see if we have a handler for this event
				if(this.AfterTreeNodeRemoved != null)
				{
					//create event arguments object
					TreeNodeRemovedEventArgs eventObj = new TreeNodeRemovedEventArgs(node);
					
					//invoke callback to processing function
					this.AfterTreeNodeRemoved(this,eventObj);
				} // if
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error removing tree node in override", exc);
				throw exc;
			} // catch
		} // function Remove


		/// <summary>
		/// Deletes a node from this collection at a specified location.
		/// </summary>
		/// <param name="index">
		/// the index in this collection where the node should be removed
		/// </param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// thrown when the index is outside of the range of this collection 
		/// </exception>
		public virtual void RemoveAt(int index)
		{
			try
			{
				// The node is read first so the events can carry it; a bad index throws here
				// before any event fires.
				TreeNode nodeToRemove = collectionBase[index];

				//see if we have a handler for this event
				if(this.BeforeTreeNodeRemoved != null)
				{
					//create event arguments object
					TreeNodeRemovedEventArgs eventObj = new TreeNodeRemovedEventArgs(nodeToRemove);
					
					//invoke callback to processing function
					this.BeforeTreeNodeRemoved(this,eventObj);
				} // if
				
				//remove from base collection
				collectionBase.Remove(nodeToRemove);

				//see if we have a handler for this event
				if(this.AfterTreeNodeRemoved != null)
				{
					//create event arguments object
					TreeNodeRemovedEventArgs eventObj = new TreeNodeRemovedEventArgs(nodeToRemove);
					
					//invoke callback to processing function
					this.AfterTreeNodeRemoved(this,eventObj);
				} // if
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error removing tree node in override", exc);
				throw exc;
			} // catch
		} // function RemoveAt


		/// <summary>
		/// Removes all elements from the collection
		/// </summary>
		/// <remarks>
		/// this function does not invoke the before and after event handlers
		/// </remarks>
		public virtual void Clear()
		{
		// No events are raised here.
		collectionBase.Clear();
		}

		public bool Contains(TreeNode node)
		{
		return this.collectionBase.Contains(node);
		}

		public void CopyTo(Array dest, int index)
		{
		this.collectionBase.CopyTo(dest, index);
		}

		public override bool Equals(object obj)
		{
		return this.collectionBase.Equals(obj);
		}

		public IEnumerator GetEnumerator()
		{
		return this.collectionBase.GetEnumerator();
		}

		public override int GetHashCode()
		{
		return this.collectionBase.GetHashCode();
		}

		/// <summary>
		/// Hides Object.GetType and reports the wrapped collection's type, so type-name checks on
		/// this object see TreeNodeCollection.
		/// </summary>
		public new Type GetType()
		{
		return this.collectionBase.GetType();
		}

		public virtual int IndexOf(TreeNode node)
		{
		return this.collectionBase.IndexOf(node);
		}

		public override string ToString()
		{
		return this.collectionBase.ToString();
		}

		internal TreeNodeCollection collectionBase;
	} // MetaDataTreeNodeCollection


	/// <summary>
	/// Summary description for MetaDataSearchTreeNodeCollection.
	/// </summary>
	public class MetaDataSearchTreeNodeCollection : MetaDataTreeNodeCollection
	{
		#region Public Properties

		//search position within node
		public enum SearchNodePositions
		{
			Bottom,
			Top
		} // SearchNodePositions

		/// <summary>
		/// Gets where to position the search node
		/// </summary>
		public SearchNodePositions SearchNodePosition
		{
			get{return(this.searchPosition);}
			set
			{
				// Moving only happens while visible; when hidden the new position is ignored and
				// not stored.
				if(value != searchPosition && searchVisible)
				{
					//hide current search node
					if(searchNode != null)
						this.collectionBase.Remove(searchNode);
					else
					{
						searchNode				= new MetaDataSearchNode();
						searchNode.ImageIndex	= searchImageIndex;
					}

					//update position
					if(value == SearchNodePositions.Bottom)
						this.collectionBase.Add(searchNode);
					else
						this.collectionBase.Insert(0,searchNode);

					//store updated value
					searchPosition = value;
				} // if
			}
		} // SearchNodePosition

		/// <summary>
		/// Gets and sets the index of the image to dispaly for the search token
		/// </summary>
		public int SearchImageIndex
		{
			get{return(searchImageIndex);}
			set{searchImageIndex = value;}
		} // SearchImageIndex

		/// <summary>
		/// Gets the visibility of the search node
		/// </summary>
		public bool SearchTokenVisible
		{
			get
			{
				return(searchVisible);
			} // get

			set
			{
				// A new placeholder is made each time it is shown, so references to an earlier one
				// go stale.
				if(value && !searchVisible)
				{
					// create search node
					searchNode				= new MetaDataSearchNode();

					//set relevant properties
					searchNode.ImageIndex	= searchImageIndex;
					searchNode.SelectedImageIndex = -1;

					//chose position for new node
					if(searchPosition == SearchNodePositions.Bottom)
						//add to end
						this.collectionBase.Add(searchNode);
					else
						//add to start
						this.collectionBase.Insert(0,searchNode);
				} // if
				else
					if(!value && searchVisible)
					{
						//remove search node
						this.collectionBase.Remove(searchNode);
					} // if

				//update value
				searchVisible = value;
			} // set
		} // SearchTokenVisible
		
		/// <summary>
		/// Gets the search node
		/// </summary>
		public MetaDataSearchNode SearchNode
		{
			get{return(searchNode);}
		} // SearchNode

		/// <summary>
		/// Subtracts one while visible, which assumes the placeholder is present; before the first
		/// Add it is still null, so the count is one short.
		/// </summary>
		public override int Count
		{
			get
			{
				// return count here reduced by one if the search node is visible
				if(this.collectionBase.Count == 0)
					return(0);
				else
					if(searchVisible)
						return(this.collectionBase.Count-1);
					else
						return(this.collectionBase.Count);
			}
		}
		/// <summary>
		/// With the placeholder at the top, index 0 maps to base index 1; at the bottom indices are
		/// unchanged.
		/// </summary>
		public new TreeNode this[int index]
		{ 
			get
			{
				if(searchVisible && searchPosition == SearchNodePositions.Top)
					return(this.collectionBase[index+1]);
				else
					return(this.collectionBase[index]);
			}
			set
			{
				if(searchVisible && searchPosition == SearchNodePositions.Top)
					this.collectionBase[index+1] = value;
				else
					this.collectionBase[index] = value;
			}
		} // indexer

        #endregion

		#region Private Declarations
		
		//search token
		private MetaDataSearchNode	searchNode;
		private bool				searchVisible;
		private int					searchImageIndex;
		private SearchNodePositions	searchPosition;
		#endregion

		#region constructor

		/// <summary>
		/// The default constructor for the namespace responsible for storing tree nodes.
		/// </summary>
		/// <param name="nodeCollection">
		/// the collection of tree nodes maintained by this object
		/// </param>
		public MetaDataSearchTreeNodeCollection(TreeNodeCollection nodeCollection) : this(nodeCollection,0)
		{
		} // constructor
        
        /// <summary>
		/// The default constructor for the namespace responsible for storing tree nodes with searching.
		/// </summary>
		/// <param name="nodeCollection">
		/// the collection of tree nodes maintained by this object
		/// </param>
		/// <param name="searchNodeImageIndex">
		/// the image index to displat for the search node
		/// </param>
		public MetaDataSearchTreeNodeCollection(TreeNodeCollection nodeCollection, int searchNodeImageIndex) : base(nodeCollection)
		{
			try
			{
				//initialize data
				searchVisible		= true;
				searchPosition		= SearchNodePositions.Bottom;
				searchNode			= null;
				searchImageIndex	= searchNodeImageIndex;
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error creating meta data search tree node collection", exc);
				throw exc;
			} // catch
		} // constructor
        #endregion
   

		/// <summary>
		/// Removes all elements from the collection
		/// </summary>
		/// <remarks>
		/// this function does not invoke the before and after event handlers
		/// </remarks>
		public override void Clear()
		{
			try
			{
				collectionBase.Clear();
				// The placeholder goes with Clear but searchVisible stays true, so the next bottom
				// Add recreates it; at the top it is recreated here.
				searchNode = null;
				if(searchVisible && searchPosition == SearchNodePositions.Top)
				{
					searchNode				= new MetaDataSearchNode();
					searchNode.ImageIndex	= searchImageIndex;
					this.collectionBase.Insert(0,searchNode);
				} // if
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error with clearing nodes", exc);
				throw exc;
			} // catch
		} // Clear()


		/// <summary>
		/// Add a node to the collection at the default position.
		/// </summary>
		/// <param name="node">
		/// the node that should be added to the collection
		/// </param>
		/// <returns>
		/// the index of the newly added node
		/// </returns>
		public override int Add(TreeNode node)
		{
			try
			{
				//see if we need to draw search node
				if(searchVisible && searchPosition == SearchNodePositions.Bottom)
				{
					//hide search node by removing
					if(searchNode != null)
						this.collectionBase.Remove(searchNode);

					//add node to collection (returning location)
					int returnVal = base.Add(node);

					// ensure the child collection has the correct image index for it's search token
					if(node.GetType().ToString().Equals("MetaDataControls.MetaDataSearchTreeNode") ||
						node.GetType().BaseType.ToString().Equals("MetaDataControls.MetaDataSearchTreeNode"))
					{
						//get real type
						MetaDataSearchTreeNode searchTreeNode = (MetaDataSearchTreeNode)node;

						// update the image index
						searchTreeNode.Nodes.SearchImageIndex = searchImageIndex;
					} // if

					//re-add search node
					searchNode						= new MetaDataSearchNode();
					searchNode.ImageIndex			= searchImageIndex;
					this.collectionBase.Add(searchNode);

					//return call to base
					return(returnVal);
				} // if
				else
					//call base
					return(base.Add(node));
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error adding tree node in override", exc);
				throw exc;
			} // catch
		} // function Add


		/// <summary>
		/// Add a node to the collection at the default position using the specified text
		/// </summary>
		/// <param name="text">
		/// the string that is attached to the node (and should be visible maybe)
		/// </param>
		/// <returns>
		/// the newly added node
		/// </returns>
		public override TreeNode Add(string text)
		{
			try
			{
				//create node using default constructor
				TreeNode node = new TreeNode(text);
				// Routed through Add(TreeNode) so the placeholder stays at the bottom.
				Add(node);

				//return created node
				return(node);
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error adding tree node in override", exc);
				throw exc;
			} // catch
		} // function Add


		/// <summary>
		/// Insert a node into this collection at the specified index
		/// </summary>
		/// <param name="index">
		/// the index in this collection where the new node should be inserted
		/// </param>
		/// <param name="node">
		/// the node that should be added to the collection
		/// </param>
		public override void Insert(int index,TreeNode node)
		{
			try
			{
				//before or after the search node?
				if(searchVisible && searchPosition == SearchNodePositions.Top)
					//after so shift index
					base.Insert(index+1,node);
				else
					//before so call base without shifting
					base.Insert(index,node);
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error inserting tree node in override", exc);
				throw exc;
			} // catch
		} // function Insert
       

		/// <summary>
		/// Deletes a node from this collection at a specified location.
		/// </summary>
		/// <param name="index">
		/// the index in this collection where the node should be removed
		/// </param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// thrown when the index is outside of the range of this collection 
		/// </exception>
		public override void RemoveAt(int index)
		{
			try
			{
				//before or after the search node?
				if(searchVisible && searchPosition == SearchNodePositions.Top)
					//shift index
					base.RemoveAt(index+1);
				else
					//call base
					base.RemoveAt(index);
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error removing tree node in override", exc);
				throw exc;
			} // catch
		} // function RemoveAt

		public override int IndexOf(TreeNode node)
		{
			int index = this.collectionBase.IndexOf(node);
			if(index >= 0 && searchVisible && searchPosition == SearchNodePositions.Top)
				return(index-1);
			return(index);
		}
	} // MetaDataSearchTreeNodeCollection
}
