using System.Windows.Forms;

namespace MetaDataControls
{
	/// <summary>
	/// Summary description for MetaDataSearchNode.
	/// </summary>
	public class MetaDataSearchNode : TreeNode
	{
		#region Public Properties


		/// <summary>
		/// Only stored here; nothing in this class reads it.
		/// </summary>
		public bool Open
		{
			get{return(isOpen);}
			set{isOpen = value;}
		} // Open
		#endregion


		private bool isOpen = false;

		public MetaDataSearchNode() : base(null)
		{
		} // constructor
	} // MetaDataSearchNode
}
