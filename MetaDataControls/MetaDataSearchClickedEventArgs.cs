/*
 * Carries the search node that was clicked to event handlers; the constructor stores it, and the
 * Node property reads or replaces it afterwards.
 */
using System;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for MetaDataSearchClickedEventArgs.
	/// </summary>
	public class MetaDataSearchClickedEventArgs : EventArgs
	{
		#region Properties
		public MetaDataSearchNode Node
		{
			get
			{
				return(clickedNode);
			} // get
			
			set
			{
				clickedNode = value;
			} // set
		}
		#endregion

		//clicked node
		private MetaDataSearchNode clickedNode;

		/// <summary>
		/// A null node is accepted and stored as is, so handlers should not assume Node is set.
		/// </summary>
		public MetaDataSearchClickedEventArgs(MetaDataSearchNode node)
		{
			try
			{
				//store data
				clickedNode = node;
			}
			catch( Exception exc )
			{
				ExceptionHandler.HandleMethodException("Error creating tree node enter event args object", exc);
				throw exc;
			} // catch
		} // constructor
	} // MetaDataSearchClickedEventArgs
}
