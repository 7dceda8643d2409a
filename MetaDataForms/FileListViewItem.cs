/*
 * Row type for file items, whose path is held in the base's itemApplicationId1 and exposed as
 * FilePath. The three-argument constructor sets the item type to "FILE", and Clone builds its copy
 * through that constructor.
 */
using System;
using System.Windows.Forms;



namespace MetaDataForms
{
    /// <summary>
    /// Summary description for FileListViewItem.
    /// </summary>
    public class FileListViewItem : ListViewDataItem
    {
        public string FilePath
        {
            get {return this.itemApplicationId1;}
            set
            { 
                // Null, empty and whitespace-only paths are rejected.
                if (value == null || value.Trim().Length == 0)
                {
                    throw new System.ArgumentNullException("Null value passed to Path property");
                }
                else
                {
                    this.itemApplicationId1 = value;
                }
            }
        }

        public FileListViewItem()
        {
        }

        /// <summary>
        /// Same as the four-argument form, with the type fixed to "FILE".
        /// </summary>
        public FileListViewItem(string text, string uniqueId, string path) : 
            base(text,uniqueId, path, "FILE")
        {
        }

        public FileListViewItem(string text, string uniqueId, string path, string fileType) : 
            base(text,uniqueId,path, fileType)
        {
        }

        /// <summary>
        /// Copies the text, id, path, icon and subitems. Because it uses the three-argument
        /// constructor, the copy's type is "FILE" whatever the source's type was.
        /// </summary>
        public FileListViewItem Clone()
        {
            try
            {
                FileListViewItem newItem = new FileListViewItem(this.Text,this.UniqueId,this.FilePath);
                newItem.ImageIndex = this.ImageIndex;

                for (int i = 0; i < this.SubItems.Count; i++)
                {
                    // Subitem 0 is the item text, already set by the constructor, so only the
                    // later subitems are copied, with their colours and font.
                    ListViewItem.ListViewSubItem subItem = this.SubItems[i];
                    //we don't want to do this because we already have the listitem added
                    if (i > 0)
                        newItem.SubItems.Add(subItem.Text,subItem.ForeColor,subItem.BackColor,subItem.Font);
                }
                return newItem;
            }
            catch(Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.
                    HandleMethodException("Error cloning metadatalistviewitem", ex);
                throw ex;
            }
        }
    }
}
