using System;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
	/// <summary>
	/// A tree node with a tri-state check box.
	/// </summary>
	public class MetaDataCheckedTreeNode : TreeNode
	{
		/// <summary>
		/// Holds the four-way state; the base Checked flag only mirrors it as on or off.
		/// </summary>
		protected TreeNodeCheckState checkState;

		//state information
		internal bool ChangingState
		{
			get{return(changingState);}
			set{changingState = value;}
		} // ChangingState
		private bool changingState = false;

		public TreeNodeCheckState CheckState
		{
			get
			{
				//get private state information
				return checkState;
			} // get

			// Setting Checked raises the view's check events, so changingState is raised first to
			// stop the view from advancing the state again.
			set
			{
				//need to set state internally first to avoid recursion
				changingState = true;
				checkState = value;
					
				//check status of ui elements to keep in step with property
				switch(value)
				{
					// Both unchecked states clear the native box, both others set it.
					case TreeNodeCheckState.Unchecked:
					case TreeNodeCheckState.IndeterminateUnchecked:
						Checked = false;
						break;

					case TreeNodeCheckState.Checked:
					case TreeNodeCheckState.Indeterminate:
						Checked = true;
						break;
				} // switch

				//leave state as it was
				changingState = false;
			} // set
		} // CheckState

		/// <summary>
		/// New nodes start Unchecked, matching the default Checked of false.
		/// </summary>
		public MetaDataCheckedTreeNode(string text) : base(text)
		{
			//default
			checkState = TreeNodeCheckState.Unchecked;
		} // constructor

		/// <summary>
		/// Update state information without causing any recursive UI or state changes.
		/// </summary>
		protected internal virtual void SetCheckStateWithoutEvents(TreeNodeCheckState newCheckState)
		{
			try
			{
				checkState = newCheckState;
			}
			catch( Exception exc )
			{
                ExceptionHandler.HandleMethodException("Error chaing check state without events", exc);
				throw exc;
			} // catch
		} // SetCheckStateWithoutEvents
	} // CheckedTreeNode
}
