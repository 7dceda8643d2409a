/*
 * Serializable struct whose only field is a native handle.
 */
using System;

namespace MetaDataForms
{
    [Serializable]
    public struct TreeViewClipboardItem
    {
        public IntPtr nodeHandle;
    }
}
