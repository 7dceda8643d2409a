using System;
using System.Data;

using Outlook   = Microsoft.Office.Interop.Outlook;


// Custom classes.
using MetaDataExceptionManagement;

namespace OutlookLibraries
{
    /// <summary>
    /// This class is a wrapper around the outlook source. It does the work
    /// of acting as the middle layer interface that is getting the data out
    /// of outlook.
    /// </summary>
    public class OutlookAdapter
    {
        // The connection to an outlook session.
        private OutlookConnection outlookConn;

        // the entry Id to the open/current folder.
        private string currentFolderEntryId;

        // the store Id associated with the open/current folder.
        private string currentFolderStoreId;

        /// <summary>
        /// Shorter constructors pass null for every column list they omit.
        /// </summary>
        public OutlookAdapter(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId)
            : this(outlookConnection, folderEntryId, folderStoreId, null, null, null) { }

        public OutlookAdapter(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, string[] folderColumns)
            : this(outlookConnection, folderEntryId, folderStoreId, folderColumns, null, null) { }

        public OutlookAdapter(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, string[] folderColumns, string[] attachmentColumns)
            : this(outlookConnection, folderEntryId, folderStoreId, folderColumns, attachmentColumns, null) { }

        private string[] columnList = null;
        private string[] attachmentColumnList = null;
        private string[] recipientColumnList = null;

        /// <summary>
        /// This constructor is used to set up an OutlookConenct object for use
        /// with a specific folder.
        /// </summary>
        /// <param name="folderEntryId">The folder Entry Id, retrieved when folder in question was made current.</param>
        /// <param name="folderStoreId">The folder Store Id, retrieved when folder in question was made current.</param>
        public OutlookAdapter(OutlookConnection outlookConnection, string folderEntryId, string folderStoreId, string[] folderColumns, string[] attachmentColumns, string[] recipientColumns)
        {
            // A blank or whitespace-only id is rejected the same way as null, since it cannot
            // locate a folder later.
            if (folderEntryId == null || folderEntryId.Trim().Length == 0)
            {
                throw new ArgumentNullException("Null folderEntryId passed to OutlookAdapter");
            }
            if (folderStoreId == null || folderStoreId.Trim().Length == 0)
            {
                throw new ArgumentNullException("Null folderStoreId passed to OutlookAdapter");
            }
            if (outlookConnection == null)
            {
                throw new ArgumentNullException("Null OutlookConnection passed to OutlookAdapter");
            }

            try
            {
                this.outlookConn = outlookConnection;
                this.currentFolderEntryId = folderEntryId;
                this.currentFolderStoreId = folderStoreId;

                // Column lists may be null; they are stored as given and used when the dataset is
                // built.
                this.columnList = folderColumns;
                this.attachmentColumnList = attachmentColumns;
                this.recipientColumnList = recipientColumns;
            }
            catch (System.Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error constructin new OutlookAdapter", e);
                throw e;
            }
        }

        /// <summary>
        /// Fill the provided dataset with the data from teh outlook data source.
        /// </summary>
        /// <param name="dataSet">The dataset to fill.</param>
        public int Fill(DataSet dataSet)
        {
            return Fill(dataSet, null, null, null);
        }

        /// <summary>
        /// Fill the provided dataset with the data from the outlook data source.
        /// </summary>
        /// <param name="dataSet">the dataset to fill.</param>
        /// <param name="tableName">the name of the table to use to fill with data.</param>
        public int Fill(DataSet dataSet, string tableName)
        {
            return Fill(dataSet, tableName, null, null);
        }

        /// <summary>
        /// Fill the provided dataset with the data from the outlook data source.
        /// </summary>
        /// <param name="dataSet">the dataset to fill.</param>
        /// <param name="tableName">The name of the table to be used for the data.</param>
        /// <param name="attachmentTableName">The name of the table to be used for the attachments. This can be set to null.</param>
        public int Fill(DataSet dataSet, string tableName, string attachmentTableName)
        {
            return Fill(dataSet, tableName, attachmentTableName, null);
        }

        /// <summary>
        /// Fill the provided dataset with the data from the outlook data source.
        /// </summary>
        /// <param name="dataSet">the dataset to fill.</param>
        /// <param name="tableName">The name of the table to be used for the data.</param>
        /// <param name="attachmentTableName">The name of the table to be used for the attachments. This can be set to null.</param>
        /// <param name="recipientTableName">The name of the table to be used for the recipients. This can be set to null.</param>
        public int Fill(DataSet dataSet, string tableName, string attachmentTableName, string recipientTableName)
        {
            try
            {
                if (dataSet == null)
                {
                    throw new ArgumentNullException("Null DataSet passed to Fill");
                }

                // The connection is opened lazily on first fill and is left open afterwards.
                if(!this.outlookConn.IsOpen())
                {
                    this.outlookConn.Open();
                }

                OutlookFolder folder = outlookConn.GetOutlookFolder(this.currentFolderEntryId, this.currentFolderStoreId);

                // tableName and the child table names are passed by ref, so they may come back
                // changed; the lookups below must use the returned names, not the ones the caller
                // passed in.
                this.outlookConn.CreateDataSetForFolder(dataSet, folder, columnList, ref tableName, ref attachmentTableName, ref recipientTableName);


                bool hasRecipients = false;
                bool hasAttachments = false;
                DataTable attachmentTable = null;
                DataTable recipientTable = null;
                DataTable itemTable = dataSet.Tables[tableName];

                // A null attachment or recipient table name after CreateDataSetForFolder turns off
                // copying of that kind of row for the whole fill.
                if (attachmentTableName != null)
                {
                    hasAttachments = true;
                    attachmentTable = dataSet.Tables[attachmentTableName];
                }

                if (recipientTableName != null)
                {
                    hasRecipients = true;
                    recipientTable = dataSet.Tables[recipientTableName];
                }

                int itemCount = 0;
                int attachCount = 0;
                int recipCount = 0;

                OutlookReader reader = new OutlookReader(folder, itemTable, attachmentTable, recipientTable);

                // The loop starts at index 1 and stops before GetItemCount(), so an item at index
                // 0 is never read, and neither is one at the count itself.
                for (int i = 1; i < reader.GetItemCount(); i++) // Note that we are starting at 1 not 0
                {
                    reader.MoveTo(i);

                    // An item without a row is not counted, but its attachments and recipients are
                    // still added if present.
                    if (reader.CurrentRow != null)
                    {
                        // Then we add a new line to the table for the item.
                        itemTable.Rows.Add(reader.CurrentRow);
                        itemCount++;
                    }

                    if (hasAttachments && reader.CurrentAttachments != null)
                    {
                        foreach (DataRow attachRow in reader.CurrentAttachments)
                        {
                            attachmentTable.Rows.Add(attachRow);
                            attachCount++;
                        }
                    }

                    if (hasRecipients && reader.CurrentRecipients != null)
                    {
                        foreach (DataRow recipRow in reader.CurrentRecipients)
                        {
                            recipientTable.Rows.Add(recipRow);
                            recipCount++;
                        }
                    }
                }

                // Only items are counted in the return value; attachCount and recipCount are kept
                // but never returned.
                return itemCount;
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error filling dataset", e);

                // Rethrowing with "throw e" resets the stack trace to this method, so the trace
                // shows Fill rather than the original failing call.
                throw e;
            }
        } // fill method

        public int Update(DataSet dataSet, string tableName)
        {
            try
            {
                if (dataSet == null)
                {
                    throw new ArgumentNullException("Null DataSet passed to Update");
                }

                if (tableName == null)
                {
                    throw new ArgumentException("Null Table Name passed to Update");
                }

                // A name that is not in the dataset is reported as ApplicationException, not
                // ArgumentException.
                if (!dataSet.Tables.Contains(tableName))
                {
                    throw new System.ApplicationException("Invalid table name passed to Update");
                }

                DataTable updateTable = dataSet.Tables[tableName];

                // GetChanges returns a new table, which is discarded here, so this method writes
                // nothing back and always returns 1.
                updateTable.GetChanges(DataRowState.Added);
                updateTable.GetChanges(DataRowState.Modified);

                return 1;
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error updating dataset", e);

                throw e;
            }
        }
    } // end class
} // end namespace
