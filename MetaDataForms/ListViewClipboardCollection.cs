/*
 * Serializable struct pairing a native handle with an array of list-item records.
 */
using System;

namespace MetaDataForms
{
    [Serializable]
    public struct ListViewClipboardCollection
    {
        public IntPtr NodeHandle;

        public ListViewClipboardItem[] ListViewItems;
    }
}
