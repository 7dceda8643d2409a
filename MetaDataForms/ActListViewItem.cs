/*
 * A list view item carrying a store ID, a second ID and an object type, which the constructor
 * passes to the ListViewDataItem base and the properties validate on later assignment. Clone
 * builds an independent copy from those values, the image index and the extra subitems.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;

using Win32Library;

using MetaDataExceptionManagement;

namespace MetaDataForms
{
    public class ActListViewItem : ListViewDataItem 
    {
        public string StoreID
        {
          get { return itemApplicationId1;}
          set 
          {
            // Whitespace-only strings are rejected just like null, and both cases throw
            // ArgumentNullException.
            if (value == null || value.Trim().Length == 0)
            {
              throw(new ArgumentNullException("Null value passed to StoreID property"));
            }

            itemApplicationId1 = value;
          }
        }

        public string SecondID
        {
            get { return itemApplicationId2; }
            set
            {
                if (value == null || value.Trim().Length == 0)
                {
                    throw (new ArgumentNullException("Null value passed to SecondID property"));
                }

                itemApplicationId2 = value;
            }
        }

        public string ActObjectType
        {
            get { return itemType; }
            set
            {
                if (value == null || value.Trim().Length == 0)
                {
                    throw (new ArgumentNullException("Null value passed to ActObjectType property"));
                }

                itemType = value;
            }
        }
 
        /// <summary>
        /// The base receives storeId, actobjectType, secondId in that order, which differs from
        /// this constructor's parameter order.
        /// </summary>
        public ActListViewItem(string text, string uniqueId, string storeId, string secondId
          , string actobjectType)
            : base(text, uniqueId, storeId, actobjectType, secondId)
        {
        }

        public ActListViewItem Clone()
        {
            try
            {
              // Values are read through the getters, so the copy starts with the same text, IDs
              // and type.
              ActListViewItem newListItem = new ActListViewItem(Text, UniqueId, StoreID, SecondID, ActObjectType); 
              newListItem.ImageIndex = this.ImageIndex;
              for (int i=0; i<this.SubItems.Count; i++)
              {
                    ListViewItem.ListViewSubItem subItem = this.SubItems[i];
                    // Index 0 is skipped because SubItems[0] is the item's own text, which the new
                    // item already holds.
                    if (i > 0)
                    {
                      newListItem.SubItems.Add(subItem.Text, subItem.ForeColor, subItem.BackColor, subItem.Font);
                    }
             }
              return newListItem;
            }
            catch (Exception error)
            {
              // The failure is reported here and then rethrown, so callers still see it.
              ExceptionHandler.HandleMethodException("Error cloning metadatalistviewitem", error);
              throw(error);
            }   
         }

    }
}
