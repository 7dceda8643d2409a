using System;
using System.Windows.Forms;
using System.Drawing;

namespace MetaDataForms
{
	public class OutlookListViewItem : ListViewDataItem
	{
		#region PROPERTIES
		/// <summary>
		/// StoreID is kept in the base class's second application id; a null, empty or
		/// whitespace-only value throws ArgumentNullException and leaves the stored id unchanged.
		/// </summary>
		public string StoreID
		{
			get{return itemApplicationId2;}
			set
			{
				if (value == null || value.Trim().Length == 0)
				{
					throw new ArgumentNullException("Null value passed to StoreID property");
				}
				itemApplicationId2 = value;
			}
		}
		/// <summary>
		/// EntryID maps to the first application id and follows the same rejection rule as StoreID.
		/// </summary>
		public string EntryID
		{
			get{return itemApplicationId1;}
			set
			{
				if (value == null || value.Trim().Length == 0)
				{
					throw new ArgumentNullException("Null value passed to EntryID property");
				}
				itemApplicationId1 = value;
			}
		}
		#endregion

		#region CONSTRUCTORS
		public OutlookListViewItem():base()
		{}

		/// <summary>
		/// Passes entryId, storeId and the fixed tag "OUTLOOK" on to the base constructor.
		/// </summary>
		public OutlookListViewItem
			(string text,string uniqueId,string entryId,string storeId):base(text,uniqueId,entryId,"OUTLOOK",storeId)
		{
		}
		#endregion
		#region HELPER FUNCTIONS
		public OutlookListViewItem Clone()
		{
			try
			{
				OutlookListViewItem vitem = new OutlookListViewItem(this.Text,this.UniqueId,this.EntryID,this.StoreID);
				vitem.ImageIndex = ImageIndex;
				for(int i = 0; i < SubItems.Count; i++)
				{
					ListViewSubItem si = SubItems[i];
					// Index 0 is skipped because a ListViewItem's first subitem holds the item's
					// own Text, which the constructor already set.
					if(i > 0)
						vitem.SubItems.Add(si.Text,si.ForeColor,si.BackColor,si.Font);
				}
				return vitem;
			}
			catch(Exception exc)
			{
				// The error is logged through the shared handler, then rethrown to the caller.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error cloning metadatalistviewitem",exc);
				throw exc;
			}
		}
		#endregion
	}
}
