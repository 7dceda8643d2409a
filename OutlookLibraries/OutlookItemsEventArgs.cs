using System;
using System.Collections.Generic;

namespace OutlookLibraries
{
    // Raised whenever a new Outlook item has been added, changed, or deleted.
    public class OutlookItemsEventArgs : EventArgs
    {
        /// <summary>
        /// Folder identity fields are set once in the constructor and exposed read-only.
        /// </summary>
        string entryId;
        string storeId;
        string name;
        object item;
        OutlookChangeType type;
        System.Collections.Queue changesQ;

        public OutlookChangeType ItemChangeType
        {
            // Writable after construction, unlike the folder fields, so a handler can reclassify
            // the change type.
            set { type = value; }
            get { return type; }
        }

        public string FolderStoreId
        {
            get { return storeId; }
        }

        public string FolderEntryId
        {
            get { return entryId; }
        }

        // Removed return type of Type so that outside code 
        // doesn't have to worry about Outlook Interop'ed
        // code libraries.
        public object FolderItem
        {
            set
            {
                // Only the reference is replaced; the previous item object is not released here.
                item = null;
                item = value;
            }
            get { return item; }
        }

        public string FolderName
        {
            get { return name; }
        }

        /// <summary>
        /// Arguments are stored as given with no null checks, so any may be null.
        /// </summary>
        public OutlookItemsEventArgs(string folderName, string outlookEntryId, string outlookStoreId,
                                     object outlookItem, OutlookChangeType changeType)
        {
            try
            {
                //Set Outlook folder variables/references
                name = folderName;
                entryId = outlookEntryId;
                storeId = outlookStoreId;

                // Set Outlook item variables/references.
                item = outlookItem;

                // Set change type
                type = changeType;
            }
            catch (Exception excep)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException(
                    "Error creating outlook item event args", excep);
                // Reported through MetaDataExceptionManagement first, so the failure is logged
                // before the caller sees it; the caller still receives the exception.
                throw excep;
            }
        }
    }
}
