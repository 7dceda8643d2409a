namespace OutlookLibraries {
    using System;


    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class OutlookSchema : global::System.Data.DataSet {
        public partial class MailItemDataTable : global::System.Data.DataTable, global::System.Collections.IEnumerable {
            
            internal global::System.Data.DataColumn ReceivedByEntryIDColumn {
                get {
                    return this.columnReceivedByEntryID;
                }
            }
            
            internal global::System.Data.DataColumn ReceivedByNameColumn {
                get {
                    return this.columnReceivedByName;
                }
            }
            
            internal global::System.Data.DataColumn ReceivedOnBehalfOfEntryIDColumn {
                get {
                    return this.columnReceivedOnBehalfOfEntryID;
                }
            }
            
            internal global::System.Data.DataColumn ReceivedOnBehalfOfNameColumn {
                get {
                    return this.columnReceivedOnBehalfOfName;
                }
            }
            
            internal global::System.Data.DataColumn ReceivedTimeColumn {
                get {
                    return this.columnReceivedTime;
                }
            }
            
            internal global::System.Data.DataColumn RecipientReassignmentProhibitedColumn {
                get {
                    return this.columnRecipientReassignmentProhibited;
                }
            }
            
            internal global::System.Data.DataColumn ReminderOverrideDefaultColumn {
                get {
                    return this.columnReminderOverrideDefault;
                }
            }
            
            internal global::System.Data.DataColumn ReminderPlaySoundColumn {
                get {
                    return this.columnReminderPlaySound;
                }
            }
            
            internal global::System.Data.DataColumn ReminderSetColumn {
                get {
                    return this.columnReminderSet;
                }
            }
            
            internal global::System.Data.DataColumn ReminderSoundFileColumn {
                get {
                    return this.columnReminderSoundFile;
                }
            }
            
            internal global::System.Data.DataColumn ReminderTimeColumn {
                get {
                    return this.columnReminderTime;
                }
            }
            
            internal global::System.Data.DataColumn RemoteStatusColumn {
                get {
                    return this.columnRemoteStatus;
                }
            }
            
            internal global::System.Data.DataColumn ReplyRecipientNamesColumn {
                get {
                    return this.columnReplyRecipientNames;
                }
            }
            
            internal global::System.Data.DataColumn SenderNameColumn {
                get {
                    return this.columnSenderName;
                }
            }
            
            internal global::System.Data.DataColumn SenderAddressColumn {
                get {
                    return this.columnSenderAddress;
                }
            }
            
            internal global::System.Data.DataColumn SentColumn {
                get {
                    return this.columnSent;
                }
            }
            
            internal global::System.Data.DataColumn SentOnColumn {
                get {
                    return this.columnSentOn;
                }
            }
            
            internal global::System.Data.DataColumn SentOnBehalfOfNameColumn {
                get {
                    return this.columnSentOnBehalfOfName;
                }
            }
            
            internal global::System.Data.DataColumn SubmittedColumn {
                get {
                    return this.columnSubmitted;
                }
            }
            
            internal global::System.Data.DataColumn ToColumn {
                get {
                    return this.columnTo;
                }
            }
            
            internal global::System.Data.DataColumn VotingOptionsColumn {
                get {
                    return this.columnVotingOptions;
                }
            }
            
            internal global::System.Data.DataColumn VotingResponseColumn {
                get {
                    return this.columnVotingResponse;
                }
            }
            
            internal global::System.Data.DataColumn StoreIdColumn {
                get {
                    return this.columnStoreId;
                }
            }
            
            public OutlookSchema.MailItemRow this[int index] {
                get {
                    return ((OutlookSchema.MailItemRow)(this.Rows[index]));
                }
            }
            
            public event MailItemRowChangeEventHandler MailItemRowChanged;
            
            public event MailItemRowChangeEventHandler MailItemRowChanging;
            
            public event MailItemRowChangeEventHandler MailItemRowDeleted;
            
            public event MailItemRowChangeEventHandler MailItemRowDeleting;

            public void AddMailItemRow(OutlookSchema.MailItemRow row) {
                this.Rows.Add(row);
            }
            
            public OutlookSchema.MailItemRow AddMailItemRow(int Class, string BillingInformation, string Body, string Categories, string Companies, string ConversationIndex, string ConversationTopic, System.DateTime CreationTime, string EntryID, int Importance, System.DateTime LastModificationTime, string MessageClass, string Mileage, bool NoAging, int OutlookInternalVersion, string OutlookVersion, bool Saved, int Sensitivity, int Size, string Subject, bool UnRead, bool AlternateRecipientAllowed, bool AutoForwarded, string BCC, string CC, System.DateTime DeferredDeliveryTime, bool DeleteAfterSubmit, System.DateTime ExpiryTime, System.DateTime FlagDueBy, string FlagRequest, int FlagStatus, string HTMLBody, bool OriginatorDeliveryReportRequested, bool ReadReceiptRequested, string ReceivedByEntryID, string ReceivedByName, string ReceivedOnBehalfOfEntryID, string ReceivedOnBehalfOfName, System.DateTime ReceivedTime, bool RecipientReassignmentProhibited, bool ReminderOverrideDefault, bool ReminderPlaySound, bool ReminderSet, string ReminderSoundFile, System.DateTime ReminderTime, int RemoteStatus, string ReplyRecipientNames, string SenderName, string SenderAddress, bool Sent, System.DateTime SentOn, string SentOnBehalfOfName, bool Submitted, string To, string VotingOptions, string VotingResponse, string StoreId) {
                OutlookSchema.MailItemRow rowMailItemRow = ((OutlookSchema.MailItemRow)(this.NewRow()));
                rowMailItemRow.ItemArray = new object[] {
                        Class,
                        BillingInformation,
                        Body,
                        Categories,
                        Companies,
                        ConversationIndex,
                        ConversationTopic,
                        CreationTime,
                        EntryID,
                        Importance,
                        LastModificationTime,
                        MessageClass,
                        Mileage,
                        NoAging,
                        OutlookInternalVersion,
                        OutlookVersion,
                        Saved,
                        Sensitivity,
                        Size,
                        Subject,
                        UnRead,
                        AlternateRecipientAllowed,
                        AutoForwarded,
                        BCC,
                        CC,
                        DeferredDeliveryTime,
                        DeleteAfterSubmit,
                        ExpiryTime,
                        FlagDueBy,
                        FlagRequest,
                        FlagStatus,
                        HTMLBody,
                        OriginatorDeliveryReportRequested,
                        ReadReceiptRequested,
                        ReceivedByEntryID,
                        ReceivedByName,
                        ReceivedOnBehalfOfEntryID,
                        ReceivedOnBehalfOfName,
                        ReceivedTime,
                        RecipientReassignmentProhibited,
                        ReminderOverrideDefault,
                        ReminderPlaySound,
                        ReminderSet,
                        ReminderSoundFile,
                        ReminderTime,
                        RemoteStatus,
                        ReplyRecipientNames,
                        SenderName,
                        SenderAddress,
                        Sent,
                        SentOn,
                        SentOnBehalfOfName,
                        Submitted,
                        To,
                        VotingOptions,
                        VotingResponse,
                        StoreId};
                this.Rows.Add(rowMailItemRow);
                return rowMailItemRow;
            }

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            public override global::System.Data.DataTable Clone() {
                OutlookSchema.MailItemDataTable cln = ((OutlookSchema.MailItemDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new MailItemDataTable();
            }
            
            internal void InitVars() {
                this.columnClass = base.Columns["Class"];
                this.columnBillingInformation = base.Columns["BillingInformation"];
                this.columnBody = base.Columns["Body"];
                this.columnCategories = base.Columns["Categories"];
                this.columnCompanies = base.Columns["Companies"];
                this.columnConversationIndex = base.Columns["ConversationIndex"];
                this.columnConversationTopic = base.Columns["ConversationTopic"];
                this.columnCreationTime = base.Columns["CreationTime"];
                this.columnEntryID = base.Columns["EntryID"];
                this.columnImportance = base.Columns["Importance"];
                this.columnLastModificationTime = base.Columns["LastModificationTime"];
                this.columnMessageClass = base.Columns["MessageClass"];
                this.columnMileage = base.Columns["Mileage"];
                this.columnNoAging = base.Columns["NoAging"];
                this.columnOutlookInternalVersion = base.Columns["OutlookInternalVersion"];
                this.columnOutlookVersion = base.Columns["OutlookVersion"];
                this.columnSaved = base.Columns["Saved"];
                this.columnSensitivity = base.Columns["Sensitivity"];
                this.columnSize = base.Columns["Size"];
                this.columnSubject = base.Columns["Subject"];
                this.columnUnRead = base.Columns["UnRead"];
                this.columnAlternateRecipientAllowed = base.Columns["AlternateRecipientAllowed"];
                this.columnAutoForwarded = base.Columns["AutoForwarded"];
                this.columnBCC = base.Columns["BCC"];
                this.columnCC = base.Columns["CC"];
                this.columnDeferredDeliveryTime = base.Columns["DeferredDeliveryTime"];
                this.columnDeleteAfterSubmit = base.Columns["DeleteAfterSubmit"];
                this.columnExpiryTime = base.Columns["ExpiryTime"];
                this.columnFlagDueBy = base.Columns["FlagDueBy"];
                this.columnFlagRequest = base.Columns["FlagRequest"];
                this.columnFlagStatus = base.Columns["FlagStatus"];
                this.columnHTMLBody = base.Columns["HTMLBody"];
                this.columnOriginatorDeliveryReportRequested = base.Columns["OriginatorDeliveryReportRequested"];
                this.columnReadReceiptRequested = base.Columns["ReadReceiptRequested"];
                this.columnReceivedByEntryID = base.Columns["ReceivedByEntryID"];
                this.columnReceivedByName = base.Columns["ReceivedByName"];
                this.columnReceivedOnBehalfOfEntryID = base.Columns["ReceivedOnBehalfOfEntryID"];
                this.columnReceivedOnBehalfOfName = base.Columns["ReceivedOnBehalfOfName"];
                this.columnReceivedTime = base.Columns["ReceivedTime"];
                this.columnRecipientReassignmentProhibited = base.Columns["RecipientReassignmentProhibited"];
                this.columnReminderOverrideDefault = base.Columns["ReminderOverrideDefault"];
                this.columnReminderPlaySound = base.Columns["ReminderPlaySound"];
                this.columnReminderSet = base.Columns["ReminderSet"];
                this.columnReminderSoundFile = base.Columns["ReminderSoundFile"];
                this.columnReminderTime = base.Columns["ReminderTime"];
                this.columnRemoteStatus = base.Columns["RemoteStatus"];
                this.columnReplyRecipientNames = base.Columns["ReplyRecipientNames"];
                this.columnSenderName = base.Columns["SenderName"];
                this.columnSenderAddress = base.Columns["SenderAddress"];
                this.columnSent = base.Columns["Sent"];
                this.columnSentOn = base.Columns["SentOn"];
                this.columnSentOnBehalfOfName = base.Columns["SentOnBehalfOfName"];
                this.columnSubmitted = base.Columns["Submitted"];
                this.columnTo = base.Columns["To"];
                this.columnVotingOptions = base.Columns["VotingOptions"];
                this.columnVotingResponse = base.Columns["VotingResponse"];
                this.columnStoreId = base.Columns["StoreId"];
            }
            
            private void InitClass() {
                this.columnClass = new global::System.Data.DataColumn("Class", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnClass);
                this.columnBillingInformation = new global::System.Data.DataColumn("BillingInformation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBillingInformation);
                this.columnBody = new global::System.Data.DataColumn("Body", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBody);
                this.columnCategories = new global::System.Data.DataColumn("Categories", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCategories);
                this.columnCompanies = new global::System.Data.DataColumn("Companies", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanies);
                this.columnConversationIndex = new global::System.Data.DataColumn("ConversationIndex", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConversationIndex);
                this.columnConversationTopic = new global::System.Data.DataColumn("ConversationTopic", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConversationTopic);
                this.columnCreationTime = new global::System.Data.DataColumn("CreationTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCreationTime);
                this.columnEntryID = new global::System.Data.DataColumn("EntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEntryID);
                this.columnImportance = new global::System.Data.DataColumn("Importance", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnImportance);
                this.columnLastModificationTime = new global::System.Data.DataColumn("LastModificationTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastModificationTime);
                this.columnMessageClass = new global::System.Data.DataColumn("MessageClass", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMessageClass);
                this.columnMileage = new global::System.Data.DataColumn("Mileage", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMileage);
                this.columnNoAging = new global::System.Data.DataColumn("NoAging", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNoAging);
                this.columnOutlookInternalVersion = new global::System.Data.DataColumn("OutlookInternalVersion", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOutlookInternalVersion);
                this.columnOutlookVersion = new global::System.Data.DataColumn("OutlookVersion", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOutlookVersion);
                this.columnSaved = new global::System.Data.DataColumn("Saved", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSaved);
                this.columnSensitivity = new global::System.Data.DataColumn("Sensitivity", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSensitivity);
                this.columnSize = new global::System.Data.DataColumn("Size", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSize);
                this.columnSubject = new global::System.Data.DataColumn("Subject", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSubject);
                this.columnUnRead = new global::System.Data.DataColumn("UnRead", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUnRead);
                this.columnAlternateRecipientAllowed = new global::System.Data.DataColumn("AlternateRecipientAllowed", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAlternateRecipientAllowed);
                this.columnAutoForwarded = new global::System.Data.DataColumn("AutoForwarded", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAutoForwarded);
                this.columnBCC = new global::System.Data.DataColumn("BCC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBCC);
                this.columnCC = new global::System.Data.DataColumn("CC", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCC);
                this.columnDeferredDeliveryTime = new global::System.Data.DataColumn("DeferredDeliveryTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDeferredDeliveryTime);
                this.columnDeleteAfterSubmit = new global::System.Data.DataColumn("DeleteAfterSubmit", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDeleteAfterSubmit);
                this.columnExpiryTime = new global::System.Data.DataColumn("ExpiryTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExpiryTime);
                this.columnFlagDueBy = new global::System.Data.DataColumn("FlagDueBy", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFlagDueBy);
                this.columnFlagRequest = new global::System.Data.DataColumn("FlagRequest", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFlagRequest);
                this.columnFlagStatus = new global::System.Data.DataColumn("FlagStatus", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFlagStatus);
                this.columnHTMLBody = new global::System.Data.DataColumn("HTMLBody", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHTMLBody);
                this.columnOriginatorDeliveryReportRequested = new global::System.Data.DataColumn("OriginatorDeliveryReportRequested", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOriginatorDeliveryReportRequested);
                this.columnReadReceiptRequested = new global::System.Data.DataColumn("ReadReceiptRequested", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReadReceiptRequested);
                this.columnReceivedByEntryID = new global::System.Data.DataColumn("ReceivedByEntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReceivedByEntryID);
                this.columnReceivedByName = new global::System.Data.DataColumn("ReceivedByName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReceivedByName);
                this.columnReceivedOnBehalfOfEntryID = new global::System.Data.DataColumn("ReceivedOnBehalfOfEntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReceivedOnBehalfOfEntryID);
                this.columnReceivedOnBehalfOfName = new global::System.Data.DataColumn("ReceivedOnBehalfOfName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReceivedOnBehalfOfName);
                this.columnReceivedTime = new global::System.Data.DataColumn("ReceivedTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReceivedTime);
                this.columnRecipientReassignmentProhibited = new global::System.Data.DataColumn("RecipientReassignmentProhibited", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRecipientReassignmentProhibited);
                this.columnReminderOverrideDefault = new global::System.Data.DataColumn("ReminderOverrideDefault", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderOverrideDefault);
                this.columnReminderPlaySound = new global::System.Data.DataColumn("ReminderPlaySound", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderPlaySound);
                this.columnReminderSet = new global::System.Data.DataColumn("ReminderSet", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderSet);
                this.columnReminderSoundFile = new global::System.Data.DataColumn("ReminderSoundFile", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderSoundFile);
                this.columnReminderTime = new global::System.Data.DataColumn("ReminderTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderTime);
                this.columnRemoteStatus = new global::System.Data.DataColumn("RemoteStatus", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRemoteStatus);
                this.columnReplyRecipientNames = new global::System.Data.DataColumn("ReplyRecipientNames", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReplyRecipientNames);
                this.columnSenderName = new global::System.Data.DataColumn("SenderName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSenderName);
                this.columnSenderAddress = new global::System.Data.DataColumn("SenderAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSenderAddress);
                this.columnSent = new global::System.Data.DataColumn("Sent", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSent);
                this.columnSentOn = new global::System.Data.DataColumn("SentOn", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSentOn);
                this.columnSentOnBehalfOfName = new global::System.Data.DataColumn("SentOnBehalfOfName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSentOnBehalfOfName);
                this.columnSubmitted = new global::System.Data.DataColumn("Submitted", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSubmitted);
                this.columnTo = new global::System.Data.DataColumn("To", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTo);
                this.columnVotingOptions = new global::System.Data.DataColumn("VotingOptions", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVotingOptions);
                this.columnVotingResponse = new global::System.Data.DataColumn("VotingResponse", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVotingResponse);
                this.columnStoreId = new global::System.Data.DataColumn("StoreId", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStoreId);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("MailItem_PK", new global::System.Data.DataColumn[] {
                                this.columnEntryID}, false));
                this.columnEntryID.AllowDBNull = false;
                this.columnEntryID.Unique = true;
            }

            public OutlookSchema.MailItemRow NewMailItemRow() {
                return ((OutlookSchema.MailItemRow)(this.NewRow()));
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new MailItemRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(OutlookSchema.MailItemRow);
            }
            
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.MailItemRowChanged != null)) {
                    this.MailItemRowChanged(this, new MailItemRowChangeEvent(((OutlookSchema.MailItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.MailItemRowChanging != null)) {
                    this.MailItemRowChanging(this, new MailItemRowChangeEvent(((OutlookSchema.MailItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.MailItemRowDeleted != null)) {
                    this.MailItemRowDeleted(this, new MailItemRowChangeEvent(((OutlookSchema.MailItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.MailItemRowDeleting != null)) {
                    this.MailItemRowDeleting(this, new MailItemRowChangeEvent(((OutlookSchema.MailItemRow)(e.Row)), e.Action));
                }
            }

            public void RemoveMailItemRow(OutlookSchema.MailItemRow row) {
                this.Rows.Remove(row);
            }
        }
        
        [global::System.Diagnostics.DebuggerStepThrough()]
        public partial class MailItemRow : global::System.Data.DataRow {
            private OutlookSchema.MailItemDataTable tableMailItem;
            
            internal MailItemRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableMailItem = ((OutlookSchema.MailItemDataTable)(this.Table));
            }

            public int Class {
                get {
                    try {
                        return ((int)(this[this.tableMailItem.ClassColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ClassColumn] = value;
                }
            }

            public string BillingInformation {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.BillingInformationColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.BillingInformationColumn] = value;
                }
            }

            public string Body {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.BodyColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.BodyColumn] = value;
                }
            }

            public string Categories {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.CategoriesColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.CategoriesColumn] = value;
                }
            }

            public string Companies {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.CompaniesColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.CompaniesColumn] = value;
                }
            }

            public string ConversationIndex {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ConversationIndexColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ConversationIndexColumn] = value;
                }
            }
            
            public string ConversationTopic {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ConversationTopicColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ConversationTopicColumn] = value;
                }
            }

            public System.DateTime CreationTime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableMailItem.CreationTimeColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.CreationTimeColumn] = value;
                }
            }
            
            public string EntryID {
                get {
                    return ((string)(this[this.tableMailItem.EntryIDColumn]));
                }
                set {
                    this[this.tableMailItem.EntryIDColumn] = value;
                }
            }

            public int Importance {
                get {
                    try {
                        return ((int)(this[this.tableMailItem.ImportanceColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ImportanceColumn] = value;
                }
            }
            
            public System.DateTime LastModificationTime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableMailItem.LastModificationTimeColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.LastModificationTimeColumn] = value;
                }
            }
            
            public string MessageClass {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.MessageClassColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.MessageClassColumn] = value;
                }
            }
            
            public string Mileage {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.MileageColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.MileageColumn] = value;
                }
            }
            
            public bool NoAging {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.NoAgingColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.NoAgingColumn] = value;
                }
            }
            
            public int OutlookInternalVersion {
                get {
                    try {
                        return ((int)(this[this.tableMailItem.OutlookInternalVersionColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.OutlookInternalVersionColumn] = value;
                }
            }
            
            public string OutlookVersion {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.OutlookVersionColumn]));
                    } catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.OutlookVersionColumn] = value;
                }
            }
        }
    }
}
