using System;
using System.Windows.Forms;

namespace MetaDataForms
{
	/// <summary>
	/// A list view row for a mail message. The message id is stored in the item's first application
	/// id.
	/// </summary>
	public class SimpleMapiListViewItem : ListViewDataItem
	{
		public string MessageId
		{
			get
			{
				return this.itemApplicationId1;
			}
			set
			{
				// An empty or whitespace-only id is rejected like null. The constructor passes the
				// id to the base class without going through this check.
				if (value == null || value.Trim().Length == 0)
				{
					throw new System.ArgumentNullException("Null value passed to MessageId property");
				}

				this.itemApplicationId1 = value;
			}
		}

		/// <summary>
		/// Default constructor
		/// </summary>
		public SimpleMapiListViewItem()
		{
		}

		public SimpleMapiListViewItem(string text, string uniqueId, string messageId) :
			base(text, uniqueId, messageId, "Mapi Message")
		{

		}

		/// <summary>
		/// Copies the text, the ids, the image and the sub-item styling. Tag, checked state and
		/// other item properties are not copied.
		/// </summary>
		public SimpleMapiListViewItem Clone()
		{

			try
			{
				SimpleMapiListViewItem newItem = new SimpleMapiListViewItem(this.Text, this.UniqueId, this.MessageId);

				newItem.ImageIndex = this.ImageIndex;

				//test for the subitem count, since the first subitem is the value of the text itself
				for (int j = 0; j < this.SubItems.Count; j++)
				{
					ListViewItem.ListViewSubItem lvItem = this.SubItems[j];

					//skip the first subitem since it would duplicate the value of the text
					if (j > 0)
					{
						newItem.SubItems.Add(lvItem.Text, lvItem.ForeColor, lvItem.BackColor, lvItem.Font);
					}
				}

				return newItem;
			}

			catch (Exception ex)
			{
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error cloning metadatalistviewitem", ex);
				throw ex;
			}

		}
	}
}
