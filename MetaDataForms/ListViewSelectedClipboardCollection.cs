/*
 * Struct marked serializable that pairs an explorer node with a list view's collection of selected
 * items.
 */
using System;
using System.Windows.Forms;

namespace MetaDataForms
{
    [Serializable]
    public struct ListViewSelectedClipboardCollection
    {
        public ExplorerNode CurrentTreeNode;

        public ListView.SelectedListViewItemCollection ListViewItems;
    }
}
