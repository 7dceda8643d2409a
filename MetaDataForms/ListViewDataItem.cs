/*
 * A ListView row that carries a unique id, up to two application ids and a type string as well as
 * its visible text. UniqueApplicationId joins the two ids into one key. Base copies identity
 * fields from another item, and Clone builds a detached copy that includes the sub-items.
 */
using System;
using System.Windows.Forms;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for ListViewDataItem.
	/// </summary>
	public class ListViewDataItem : ListViewItem
	{
	
		protected string itemUniqueId;
		protected string itemApplicationId1;
		protected string itemApplicationId2;
		
		protected string itemType;

		public string ItemType
		{
			get
			{
				return itemType;
			}
		}
		
		public string UniqueId
		{
			get
			{
				return itemUniqueId;
			}
		}

		/// <summary>
		/// Concatenates with no separator: ids "123" and "45" give "12345". A null or
		/// whitespace-only second id returns the first id alone.
		/// </summary>
		public string UniqueApplicationId
		{
			get
			{
				if((itemApplicationId2 == null) || (itemApplicationId2.Trim().Length == 0))
				{
					return itemApplicationId1;
				}
				else
				{
					return itemApplicationId1 + itemApplicationId2;
				}
			}
		}

		/// <summary>
		/// The getter returns this same item. The setter copies only when value's exact type is
		/// ListViewDataItem or a direct subclass of it; any other value is ignored without error.
		/// Sub-items are not copied, and a null value throws at GetType.
		/// </summary>
		public ListViewDataItem Base
		{
			get
			{
				return (ListViewDataItem) this;
			}
			set
			{
				if(value.GetType().Equals(typeof(ListViewDataItem)) || value.GetType().BaseType.Equals(typeof(ListViewDataItem)))
				{
					ListViewDataItem info = (ListViewDataItem) value;

					this.Text = info.Text;
					this.ImageIndex = info.ImageIndex;
					itemUniqueId = info.itemUniqueId;
					itemApplicationId1 = info.itemApplicationId1;
					itemApplicationId2 = info.itemApplicationId2;
					itemType = info.itemType;
				}
			}
		}
		public ListViewDataItem()
		{
		}

		/// <summary>
		/// Passes null as the second id, so UniqueApplicationId returns the first id unchanged.
		/// </summary>
		public ListViewDataItem(string text, string uniqueId, string applicationId, string itemtype):this(text, uniqueId, applicationId, itemtype, null)
		{
		}

		public ListViewDataItem(string text, string uniqueId, string firstApplicationId, string itemtype, string secondApplicationId):base(text)
		{
			try
			{
				itemUniqueId = uniqueId;
				itemApplicationId1 = firstApplicationId;
				itemApplicationId2 = secondApplicationId;
				itemType = itemtype;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error creating List View Data Item",e);
				throw(e);
			}
		}

        /// <summary>
        /// The result is always a plain ListViewDataItem, even when called on a subclass, and it is
        /// not attached to any ListView.
        /// </summary>
        public ListViewDataItem Clone()
		{
			try
			{
				ListViewDataItem info = new ListViewDataItem(this.Text, UniqueId, itemApplicationId1, itemType, itemApplicationId2);
				info.ImageIndex = this.ImageIndex;
				for(int i = 0; i < this.SubItems.Count; i++)
				{
					ListViewSubItem subItem = this.SubItems[i];
					// Index 0 is skipped because base(text) already created sub-item 0 holding
					// Text. Copying it again would repeat the first column.
					if(i > 0)
					{
						info.SubItems.Add(subItem.Text, subItem.ForeColor, subItem.BackColor, subItem.Font);
					}
				}
				return info;

			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error cloning metadatalistviewitem", e);
				throw(e);
			}
		}
	}
}
