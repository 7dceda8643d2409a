/*
 * Builds a list view item that carries a text, unique id, item type and up to two application ids,
 * all passed to the ListViewDataItem base. Clone copies these values, the image index and every
 * extra sub-item into a new item.
 */
using System;
using System.Windows.Forms;

namespace MetaDataForms
{
	public class MetaDataListViewItem : ListViewDataItem
	{
		
		public MetaDataListViewItem() : base()
		{
		}

		/// <summary>
		/// Leaves the second application id null.
		/// </summary>
		public MetaDataListViewItem(string text, string uniqueId, string applicationId, string itemtype) :
			this( text, uniqueId, applicationId, itemtype, null) {    }
		
		public MetaDataListViewItem(string text, string uniqueId, string firstApplicationId, string itemtype,  string secondApplicationId) : 
		    base(text, uniqueId, firstApplicationId, itemtype, secondApplicationId)
		{
		}

		public string FirstApplicationID
		{
		    get { return itemApplicationId1; }
		    set 
		    { 
				// Rejects null, empty or whitespace-only ids.
				if (value == null || value.Trim().Length == 0)
				    throw new ArgumentNullException("Null value passed to StoreID property");
				itemApplicationId1 = value; 
			}
		}

		public string SecondApplicationID
		{
		    get { return itemApplicationId2; }
		    // Accepts any value, including null.
		    set { itemApplicationId2 = value; }
		}

		public MetaDataListViewItem Clone()
		{
			try
			{
				MetaDataListViewItem newItem = 
					new MetaDataListViewItem(this.Text, UniqueId, FirstApplicationID, ItemType, SecondApplicationID);
				newItem.ImageIndex = this.ImageIndex;

				for (int i = 0; i < base.SubItems.Count; i++) 
				{
					ListViewItem.ListViewSubItem subItem = SubItems[i];
					// Sub-item 0 holds the item's own text, which the constructor already set, so
					// copying it again would duplicate the first column.
					if (i > 0)
						newItem.SubItems.Add(subItem.Text, subItem.ForeColor, subItem.BackColor, subItem.Font);
				}
				return newItem;
			}
			catch(Exception ex)
			{
				// The failure is passed to the shared handler and then thrown again to the caller.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error cloning metadatalistviewitem", ex);
				throw ex;
			}
		} // end Clone

	}
}
