/*
 * Serializable record of one list item made of six string fields, all of which serialize as plain
 * text.
 */
using System;

namespace MetaDataForms
{
    [Serializable]
    public struct ListViewClipboardItem
    {
        public string Text;

        public string UniqueId;

        public string UniqueApplicationId;

        public string ListViewItemType;

        public string ItemType;

        public string StoreId;
    }
}
