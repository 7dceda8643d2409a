namespace OutlookLibraries {
    using System;
    using System.Data;

    /// <summary>
    /// The rest of the typed DataSet OutlookSchema, whose other parts are in the numbered files: the
    /// DataSet's tables, the constructors that give each table its name and columns, the column
    /// fields and accessors the parts use, the journal, note, task and recipient tables, and the
    /// row change events.
    /// </summary>
    public partial class OutlookSchema : DataSet {
        private MailItemDataTable tableMailItem;
        private AppointmentItemDataTable tableAppointmentItem;
        private ContactItemDataTable tableContactItem;
        private JournalItemDataTable tableJournalItem;
        private NoteItemDataTable tableNoteItem;
        private TaskItemDataTable tableTaskItem;
        private AttachmentItemDataTable tableAttachmentItem;
        private RecipientItemDataTable tableRecipientItem;

        public OutlookSchema() {
            this.DataSetName = "OutlookSchema";
            this.tableMailItem = new MailItemDataTable();
            this.Tables.Add(this.tableMailItem);
            this.tableAppointmentItem = new AppointmentItemDataTable();
            this.Tables.Add(this.tableAppointmentItem);
            this.tableContactItem = new ContactItemDataTable();
            this.Tables.Add(this.tableContactItem);
            this.tableJournalItem = new JournalItemDataTable();
            this.Tables.Add(this.tableJournalItem);
            this.tableNoteItem = new NoteItemDataTable();
            this.Tables.Add(this.tableNoteItem);
            this.tableTaskItem = new TaskItemDataTable();
            this.Tables.Add(this.tableTaskItem);
            this.tableAttachmentItem = new AttachmentItemDataTable();
            this.Tables.Add(this.tableAttachmentItem);
            this.tableRecipientItem = new RecipientItemDataTable();
            this.Tables.Add(this.tableRecipientItem);
        }

        public MailItemDataTable MailItem {
            get {
                return this.tableMailItem;
            }
        }

        public AppointmentItemDataTable AppointmentItem {
            get {
                return this.tableAppointmentItem;
            }
        }

        public ContactItemDataTable ContactItem {
            get {
                return this.tableContactItem;
            }
        }

        public JournalItemDataTable JournalItem {
            get {
                return this.tableJournalItem;
            }
        }

        public NoteItemDataTable NoteItem {
            get {
                return this.tableNoteItem;
            }
        }

        public TaskItemDataTable TaskItem {
            get {
                return this.tableTaskItem;
            }
        }

        public AttachmentItemDataTable AttachmentItem {
            get {
                return this.tableAttachmentItem;
            }
        }

        public RecipientItemDataTable RecipientItem {
            get {
                return this.tableRecipientItem;
            }
        }

        public partial class MailItemDataTable : DataTable, System.Collections.IEnumerable {
            public MailItemDataTable() {
                this.TableName = "MailItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            private DataColumn columnClass;

            private DataColumn columnBillingInformation;

            private DataColumn columnBody;

            private DataColumn columnCategories;

            private DataColumn columnCompanies;

            private DataColumn columnConversationIndex;

            private DataColumn columnConversationTopic;

            private DataColumn columnCreationTime;

            private DataColumn columnEntryID;

            private DataColumn columnImportance;

            private DataColumn columnLastModificationTime;

            private DataColumn columnMessageClass;

            private DataColumn columnMileage;

            private DataColumn columnNoAging;

            private DataColumn columnOutlookInternalVersion;

            private DataColumn columnOutlookVersion;

            private DataColumn columnSaved;

            private DataColumn columnSensitivity;

            private DataColumn columnSize;

            private DataColumn columnSubject;

            private DataColumn columnUnRead;

            private DataColumn columnAlternateRecipientAllowed;

            private DataColumn columnAutoForwarded;

            private DataColumn columnBCC;

            private DataColumn columnCC;

            private DataColumn columnDeferredDeliveryTime;

            private DataColumn columnDeleteAfterSubmit;

            private DataColumn columnExpiryTime;

            private DataColumn columnFlagDueBy;

            private DataColumn columnFlagRequest;

            private DataColumn columnFlagStatus;

            private DataColumn columnHTMLBody;

            private DataColumn columnOriginatorDeliveryReportRequested;

            private DataColumn columnReadReceiptRequested;

            private DataColumn columnReceivedByEntryID;

            private DataColumn columnReceivedByName;

            private DataColumn columnReceivedOnBehalfOfEntryID;

            private DataColumn columnReceivedOnBehalfOfName;

            private DataColumn columnReceivedTime;

            private DataColumn columnRecipientReassignmentProhibited;

            private DataColumn columnReminderOverrideDefault;

            private DataColumn columnReminderPlaySound;

            private DataColumn columnReminderSet;

            private DataColumn columnReminderSoundFile;

            private DataColumn columnReminderTime;

            private DataColumn columnRemoteStatus;

            private DataColumn columnReplyRecipientNames;

            private DataColumn columnSenderName;

            private DataColumn columnSenderAddress;

            private DataColumn columnSent;

            private DataColumn columnSentOn;

            private DataColumn columnSentOnBehalfOfName;

            private DataColumn columnSubmitted;

            private DataColumn columnTo;

            private DataColumn columnVotingOptions;

            private DataColumn columnVotingResponse;

            private DataColumn columnStoreId;

            internal DataColumn ClassColumn {
                get {
                    return this.columnClass;
                }
            }

            internal DataColumn BillingInformationColumn {
                get {
                    return this.columnBillingInformation;
                }
            }

            internal DataColumn BodyColumn {
                get {
                    return this.columnBody;
                }
            }

            internal DataColumn CategoriesColumn {
                get {
                    return this.columnCategories;
                }
            }

            internal DataColumn CompaniesColumn {
                get {
                    return this.columnCompanies;
                }
            }

            internal DataColumn ConversationIndexColumn {
                get {
                    return this.columnConversationIndex;
                }
            }

            internal DataColumn ConversationTopicColumn {
                get {
                    return this.columnConversationTopic;
                }
            }

            internal DataColumn CreationTimeColumn {
                get {
                    return this.columnCreationTime;
                }
            }

            internal DataColumn EntryIDColumn {
                get {
                    return this.columnEntryID;
                }
            }

            internal DataColumn ImportanceColumn {
                get {
                    return this.columnImportance;
                }
            }

            internal DataColumn LastModificationTimeColumn {
                get {
                    return this.columnLastModificationTime;
                }
            }

            internal DataColumn MessageClassColumn {
                get {
                    return this.columnMessageClass;
                }
            }

            internal DataColumn MileageColumn {
                get {
                    return this.columnMileage;
                }
            }

            internal DataColumn NoAgingColumn {
                get {
                    return this.columnNoAging;
                }
            }

            internal DataColumn OutlookInternalVersionColumn {
                get {
                    return this.columnOutlookInternalVersion;
                }
            }

            internal DataColumn OutlookVersionColumn {
                get {
                    return this.columnOutlookVersion;
                }
            }

            internal DataColumn SavedColumn {
                get {
                    return this.columnSaved;
                }
            }

            internal DataColumn SensitivityColumn {
                get {
                    return this.columnSensitivity;
                }
            }

            internal DataColumn SizeColumn {
                get {
                    return this.columnSize;
                }
            }

            internal DataColumn SubjectColumn {
                get {
                    return this.columnSubject;
                }
            }

            internal DataColumn UnReadColumn {
                get {
                    return this.columnUnRead;
                }
            }

            internal DataColumn AlternateRecipientAllowedColumn {
                get {
                    return this.columnAlternateRecipientAllowed;
                }
            }

            internal DataColumn AutoForwardedColumn {
                get {
                    return this.columnAutoForwarded;
                }
            }

            internal DataColumn BCCColumn {
                get {
                    return this.columnBCC;
                }
            }

            internal DataColumn CCColumn {
                get {
                    return this.columnCC;
                }
            }

            internal DataColumn DeferredDeliveryTimeColumn {
                get {
                    return this.columnDeferredDeliveryTime;
                }
            }

            internal DataColumn DeleteAfterSubmitColumn {
                get {
                    return this.columnDeleteAfterSubmit;
                }
            }

            internal DataColumn ExpiryTimeColumn {
                get {
                    return this.columnExpiryTime;
                }
            }

            internal DataColumn FlagDueByColumn {
                get {
                    return this.columnFlagDueBy;
                }
            }

            internal DataColumn FlagRequestColumn {
                get {
                    return this.columnFlagRequest;
                }
            }

            internal DataColumn FlagStatusColumn {
                get {
                    return this.columnFlagStatus;
                }
            }

            internal DataColumn HTMLBodyColumn {
                get {
                    return this.columnHTMLBody;
                }
            }

            internal DataColumn OriginatorDeliveryReportRequestedColumn {
                get {
                    return this.columnOriginatorDeliveryReportRequested;
                }
            }

            internal DataColumn ReadReceiptRequestedColumn {
                get {
                    return this.columnReadReceiptRequested;
                }
            }
        }

        public partial class AppointmentItemDataTable : DataTable, System.Collections.IEnumerable {
            public AppointmentItemDataTable() {
                this.TableName = "AppointmentItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            private DataColumn columnClass;

            private DataColumn columnBillingInformation;

            private DataColumn columnBody;

            private DataColumn columnCategories;

            private DataColumn columnCompanies;

            private DataColumn columnConversationIndex;

            private DataColumn columnConversationTopic;

            private DataColumn columnCreationTime;

            private DataColumn columnEntryID;

            private DataColumn columnImportance;

            private DataColumn columnLastModificationTime;

            private DataColumn columnMessageClass;

            private DataColumn columnMileage;

            private DataColumn columnNoAging;

            private DataColumn columnOutlookInternalVersion;

            private DataColumn columnOutlookVersion;

            private DataColumn columnSaved;

            private DataColumn columnSensitivity;

            private DataColumn columnSize;

            private DataColumn columnSubject;

            private DataColumn columnUnRead;

            private DataColumn columnAllDayEvent;

            private DataColumn columnBusyStatus;

            private DataColumn columnDuration;

            private DataColumn columnEnd;

            private DataColumn columnIsOnlineMeeting;

            private DataColumn columnIsRecurring;

            private DataColumn columnLocation;

            private DataColumn columnMeetingStatus;

            private DataColumn columnNetMeetingAutoStart;

            private DataColumn columnNetMeetingOrganizerAlias;

            private DataColumn columnNetMeetingServer;

            private DataColumn columnNetMeetingType;

            private DataColumn columnOptionalAttendees;

            private DataColumn columnOrganizer;

            private DataColumn columnRecurrenceState;

            private DataColumn columnReminderMinutesBeforeStart;

            private DataColumn columnReminderOverrideDefault;

            private DataColumn columnReminderPlaySound;

            private DataColumn columnReminderSet;

            private DataColumn columnReminderSoundFile;

            private DataColumn columnReplyTime;

            private DataColumn columnRequiredAttendees;

            private DataColumn columnResources;

            private DataColumn columnResponseRequested;

            private DataColumn columnResponseStatus;

            private DataColumn columnStart;

            private DataColumn columnNetMeetingDocPathName;

            private DataColumn columnNetShowURL;

            private DataColumn columnConferenceServerAllowExternal;

            private DataColumn columnConferenceServerPassword;

            private DataColumn columnStoreId;

            internal DataColumn ClassColumn {
                get {
                    return this.columnClass;
                }
            }

            internal DataColumn BillingInformationColumn {
                get {
                    return this.columnBillingInformation;
                }
            }

            internal DataColumn BodyColumn {
                get {
                    return this.columnBody;
                }
            }

            internal DataColumn CategoriesColumn {
                get {
                    return this.columnCategories;
                }
            }

            internal DataColumn CompaniesColumn {
                get {
                    return this.columnCompanies;
                }
            }

            internal DataColumn ConversationIndexColumn {
                get {
                    return this.columnConversationIndex;
                }
            }

            internal DataColumn ConversationTopicColumn {
                get {
                    return this.columnConversationTopic;
                }
            }

            internal DataColumn CreationTimeColumn {
                get {
                    return this.columnCreationTime;
                }
            }

            internal DataColumn EntryIDColumn {
                get {
                    return this.columnEntryID;
                }
            }

            internal DataColumn ImportanceColumn {
                get {
                    return this.columnImportance;
                }
            }

            internal DataColumn LastModificationTimeColumn {
                get {
                    return this.columnLastModificationTime;
                }
            }

            internal DataColumn MessageClassColumn {
                get {
                    return this.columnMessageClass;
                }
            }

            internal DataColumn MileageColumn {
                get {
                    return this.columnMileage;
                }
            }

            internal DataColumn NoAgingColumn {
                get {
                    return this.columnNoAging;
                }
            }

            internal DataColumn OutlookInternalVersionColumn {
                get {
                    return this.columnOutlookInternalVersion;
                }
            }

            internal DataColumn OutlookVersionColumn {
                get {
                    return this.columnOutlookVersion;
                }
            }

            internal DataColumn SavedColumn {
                get {
                    return this.columnSaved;
                }
            }

            internal DataColumn SensitivityColumn {
                get {
                    return this.columnSensitivity;
                }
            }

            internal DataColumn SizeColumn {
                get {
                    return this.columnSize;
                }
            }

            internal DataColumn SubjectColumn {
                get {
                    return this.columnSubject;
                }
            }

            internal DataColumn UnReadColumn {
                get {
                    return this.columnUnRead;
                }
            }

            internal DataColumn AllDayEventColumn {
                get {
                    return this.columnAllDayEvent;
                }
            }

            internal DataColumn BusyStatusColumn {
                get {
                    return this.columnBusyStatus;
                }
            }

            internal DataColumn DurationColumn {
                get {
                    return this.columnDuration;
                }
            }

            internal DataColumn EndColumn {
                get {
                    return this.columnEnd;
                }
            }

            internal DataColumn IsOnlineMeetingColumn {
                get {
                    return this.columnIsOnlineMeeting;
                }
            }

            internal DataColumn IsRecurringColumn {
                get {
                    return this.columnIsRecurring;
                }
            }

            internal DataColumn LocationColumn {
                get {
                    return this.columnLocation;
                }
            }

            internal DataColumn MeetingStatusColumn {
                get {
                    return this.columnMeetingStatus;
                }
            }

            internal DataColumn NetMeetingAutoStartColumn {
                get {
                    return this.columnNetMeetingAutoStart;
                }
            }

            internal DataColumn NetMeetingOrganizerAliasColumn {
                get {
                    return this.columnNetMeetingOrganizerAlias;
                }
            }

            internal DataColumn NetMeetingServerColumn {
                get {
                    return this.columnNetMeetingServer;
                }
            }

            internal DataColumn NetMeetingTypeColumn {
                get {
                    return this.columnNetMeetingType;
                }
            }

            internal DataColumn OptionalAttendeesColumn {
                get {
                    return this.columnOptionalAttendees;
                }
            }

            internal DataColumn OrganizerColumn {
                get {
                    return this.columnOrganizer;
                }
            }

            internal DataColumn RecurrenceStateColumn {
                get {
                    return this.columnRecurrenceState;
                }
            }

            internal DataColumn ReminderMinutesBeforeStartColumn {
                get {
                    return this.columnReminderMinutesBeforeStart;
                }
            }

            internal DataColumn ReminderOverrideDefaultColumn {
                get {
                    return this.columnReminderOverrideDefault;
                }
            }

            internal DataColumn ReminderPlaySoundColumn {
                get {
                    return this.columnReminderPlaySound;
                }
            }

            internal DataColumn ReminderSetColumn {
                get {
                    return this.columnReminderSet;
                }
            }

            internal DataColumn ReminderSoundFileColumn {
                get {
                    return this.columnReminderSoundFile;
                }
            }

            internal DataColumn ReplyTimeColumn {
                get {
                    return this.columnReplyTime;
                }
            }

            internal DataColumn RequiredAttendeesColumn {
                get {
                    return this.columnRequiredAttendees;
                }
            }

            internal DataColumn ResourcesColumn {
                get {
                    return this.columnResources;
                }
            }

            internal DataColumn ResponseRequestedColumn {
                get {
                    return this.columnResponseRequested;
                }
            }

            internal DataColumn ResponseStatusColumn {
                get {
                    return this.columnResponseStatus;
                }
            }

            internal DataColumn StartColumn {
                get {
                    return this.columnStart;
                }
            }

            internal DataColumn NetMeetingDocPathNameColumn {
                get {
                    return this.columnNetMeetingDocPathName;
                }
            }

            internal DataColumn NetShowURLColumn {
                get {
                    return this.columnNetShowURL;
                }
            }

            internal DataColumn ConferenceServerAllowExternalColumn {
                get {
                    return this.columnConferenceServerAllowExternal;
                }
            }

            internal DataColumn ConferenceServerPasswordColumn {
                get {
                    return this.columnConferenceServerPassword;
                }
            }

            internal DataColumn StoreIdColumn {
                get {
                    return this.columnStoreId;
                }
            }

            public event AppointmentItemRowChangeEventHandler AppointmentItemRowChanged;

            public event AppointmentItemRowChangeEventHandler AppointmentItemRowChanging;

            public event AppointmentItemRowChangeEventHandler AppointmentItemRowDeleted;

            public event AppointmentItemRowChangeEventHandler AppointmentItemRowDeleting;

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }
        }

        public partial class ContactItemDataTable : DataTable, System.Collections.IEnumerable {
            public ContactItemDataTable() {
                this.TableName = "ContactItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            internal DataColumn ClassColumn {
                get {
                    return this.columnClass;
                }
            }

            internal DataColumn BillingInformationColumn {
                get {
                    return this.columnBillingInformation;
                }
            }

            internal DataColumn BodyColumn {
                get {
                    return this.columnBody;
                }
            }

            internal DataColumn CategoriesColumn {
                get {
                    return this.columnCategories;
                }
            }

            internal DataColumn CompaniesColumn {
                get {
                    return this.columnCompanies;
                }
            }

            internal DataColumn ConversationIndexColumn {
                get {
                    return this.columnConversationIndex;
                }
            }

            internal DataColumn ConversationTopicColumn {
                get {
                    return this.columnConversationTopic;
                }
            }

            internal DataColumn CreationTimeColumn {
                get {
                    return this.columnCreationTime;
                }
            }

            internal DataColumn EntryIDColumn {
                get {
                    return this.columnEntryID;
                }
            }

            internal DataColumn ImportanceColumn {
                get {
                    return this.columnImportance;
                }
            }

            internal DataColumn LastModificationTimeColumn {
                get {
                    return this.columnLastModificationTime;
                }
            }

            internal DataColumn MessageClassColumn {
                get {
                    return this.columnMessageClass;
                }
            }

            internal DataColumn MileageColumn {
                get {
                    return this.columnMileage;
                }
            }

            internal DataColumn NoAgingColumn {
                get {
                    return this.columnNoAging;
                }
            }

            internal DataColumn OutlookInternalVersionColumn {
                get {
                    return this.columnOutlookInternalVersion;
                }
            }

            internal DataColumn OutlookVersionColumn {
                get {
                    return this.columnOutlookVersion;
                }
            }

            internal DataColumn SavedColumn {
                get {
                    return this.columnSaved;
                }
            }

            internal DataColumn SensitivityColumn {
                get {
                    return this.columnSensitivity;
                }
            }

            internal DataColumn SizeColumn {
                get {
                    return this.columnSize;
                }
            }

            internal DataColumn SubjectColumn {
                get {
                    return this.columnSubject;
                }
            }

            internal DataColumn UnReadColumn {
                get {
                    return this.columnUnRead;
                }
            }

            internal DataColumn AccountColumn {
                get {
                    return this.columnAccount;
                }
            }

            internal DataColumn AnniversaryColumn {
                get {
                    return this.columnAnniversary;
                }
            }

            internal DataColumn AssistantNameColumn {
                get {
                    return this.columnAssistantName;
                }
            }

            internal DataColumn AssistantTelephoneNumberColumn {
                get {
                    return this.columnAssistantTelephoneNumber;
                }
            }

            internal DataColumn BirthdayColumn {
                get {
                    return this.columnBirthday;
                }
            }

            internal DataColumn Business2TelephoneNumberColumn {
                get {
                    return this.columnBusiness2TelephoneNumber;
                }
            }

            internal DataColumn BusinessAddressColumn {
                get {
                    return this.columnBusinessAddress;
                }
            }

            internal DataColumn BusinessAddressCityColumn {
                get {
                    return this.columnBusinessAddressCity;
                }
            }

            internal DataColumn BusinessAddressCountryColumn {
                get {
                    return this.columnBusinessAddressCountry;
                }
            }

            internal DataColumn BusinessAddressPostalCodeColumn {
                get {
                    return this.columnBusinessAddressPostalCode;
                }
            }

            internal DataColumn BusinessAddressPostOfficeBoxColumn {
                get {
                    return this.columnBusinessAddressPostOfficeBox;
                }
            }

            internal DataColumn BusinessAddressStateColumn {
                get {
                    return this.columnBusinessAddressState;
                }
            }

            internal DataColumn BusinessAddressStreetColumn {
                get {
                    return this.columnBusinessAddressStreet;
                }
            }

            internal DataColumn BusinessFaxNumberColumn {
                get {
                    return this.columnBusinessFaxNumber;
                }
            }

            private ContactItemRowChangeEventHandler ac;

            private ContactItemRowChangeEventHandler ad;

            private ContactItemRowChangeEventHandler ae;

            private ContactItemRowChangeEventHandler af;
        }

        public partial class AttachmentItemDataTable : DataTable, System.Collections.IEnumerable {
            public AttachmentItemDataTable() {
                this.TableName = "AttachmentItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            private DataColumn columnDisplayName;

            private DataColumn columnFileName;

            private DataColumn columnIndex;

            private DataColumn columnPathName;

            private DataColumn columnParentID;

            private DataColumn columnPosition;

            private DataColumn columnType;

            internal DataColumn DisplayNameColumn {
                get {
                    return this.columnDisplayName;
                }
            }

            internal DataColumn FileNameColumn {
                get {
                    return this.columnFileName;
                }
            }

            internal DataColumn IndexColumn {
                get {
                    return this.columnIndex;
                }
            }

            internal DataColumn PathNameColumn {
                get {
                    return this.columnPathName;
                }
            }

            internal DataColumn ParentIDColumn {
                get {
                    return this.columnParentID;
                }
            }

            internal DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }

            internal DataColumn TypeColumn {
                get {
                    return this.columnType;
                }
            }

            private AttachmentItemRowChangeEventHandler ag;

            public event AttachmentItemRowChangeEventHandler AttachmentItemRowChanged {
                add {
                    this.ag += value;
                }
                remove {
                    this.ag -= value;
                }
            }

            private AttachmentItemRowChangeEventHandler ah;

            public event AttachmentItemRowChangeEventHandler AttachmentItemRowChanging {
                add {
                    this.ah += value;
                }
                remove {
                    this.ah -= value;
                }
            }

            private AttachmentItemRowChangeEventHandler ai;

            public event AttachmentItemRowChangeEventHandler AttachmentItemRowDeleted {
                add {
                    this.ai += value;
                }
                remove {
                    this.ai -= value;
                }
            }

            private AttachmentItemRowChangeEventHandler aj;

            public event AttachmentItemRowChangeEventHandler AttachmentItemRowDeleting {
                add {
                    this.aj += value;
                }
                remove {
                    this.aj -= value;
                }
            }

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            private void InitClass() {
                this.columnDisplayName = new DataColumn("DisplayName", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.columnDisplayName);
                this.columnFileName = new DataColumn("FileName", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.columnFileName);
                this.columnIndex = new DataColumn("Index", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.columnIndex);
                this.columnPathName = new DataColumn("PathName", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.columnPathName);
                this.columnParentID = new DataColumn("ParentID", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.columnParentID);
                this.columnPosition = new DataColumn("Position", typeof(int), null, MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnType = new DataColumn("Type", typeof(int), null, MappingType.Element);
                base.Columns.Add(this.columnType);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new AttachmentItemRow(builder);
            }
        }

        public partial class JournalItemDataTable : DataTable, System.Collections.IEnumerable {
            public JournalItemDataTable() {
                this.TableName = "JournalItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            public event JournalItemRowChangeEventHandler JournalItemRowChanged;

            public event JournalItemRowChangeEventHandler JournalItemRowChanging;

            public event JournalItemRowChangeEventHandler JournalItemRowDeleted;

            public event JournalItemRowChangeEventHandler JournalItemRowDeleting;

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            private void InitClass() {
                base.Columns.Add("Class", typeof(int));
                base.Columns.Add("BillingInformation", typeof(string));
                base.Columns.Add("Body", typeof(string));
                base.Columns.Add("Categories", typeof(string));
                base.Columns.Add("Companies", typeof(string));
                base.Columns.Add("ConversationIndex", typeof(string));
                base.Columns.Add("ConversationTopic", typeof(string));
                base.Columns.Add("CreationTime", typeof(global::System.DateTime));
                base.Columns.Add("EntryID", typeof(string));
                base.Columns.Add("Importance", typeof(int));
                base.Columns.Add("LastModificationTime", typeof(global::System.DateTime));
                base.Columns.Add("MessageClass", typeof(string));
                base.Columns.Add("Mileage", typeof(string));
                base.Columns.Add("NoAging", typeof(bool));
                base.Columns.Add("OutlookInternalVersion", typeof(int));
                base.Columns.Add("OutlookVersion", typeof(string));
                base.Columns.Add("Saved", typeof(bool));
                base.Columns.Add("Sensitivity", typeof(int));
                base.Columns.Add("Size", typeof(int));
                base.Columns.Add("Subject", typeof(string));
                base.Columns.Add("UnRead", typeof(bool));
                base.Columns.Add("ContactNames", typeof(string));
                base.Columns.Add("DocPosted", typeof(bool));
                base.Columns.Add("DocPrinted", typeof(bool));
                base.Columns.Add("DocRouted", typeof(bool));
                base.Columns.Add("DocSaved", typeof(bool));
                base.Columns.Add("Duration", typeof(int));
                base.Columns.Add("End", typeof(global::System.DateTime));
                base.Columns.Add("Start", typeof(global::System.DateTime));
                base.Columns.Add("Type", typeof(string));
                base.Columns.Add("StoreId", typeof(string));
                this.Constraints.Add(new UniqueConstraint("JournalItem_PK", new DataColumn[] {
                                this.Columns["EntryID"]}, false));
                this.Columns["EntryID"].AllowDBNull = false;
                this.Columns["EntryID"].Unique = true;
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new JournalItemRow(builder);
            }

            protected override Type GetRowType() {
                return typeof(JournalItemRow);
            }

            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.JournalItemRowChanged != null)) {
                    this.JournalItemRowChanged(this, new JournalItemRowChangeEvent(((JournalItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.JournalItemRowChanging != null)) {
                    this.JournalItemRowChanging(this, new JournalItemRowChangeEvent(((JournalItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.JournalItemRowDeleted != null)) {
                    this.JournalItemRowDeleted(this, new JournalItemRowChangeEvent(((JournalItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.JournalItemRowDeleting != null)) {
                    this.JournalItemRowDeleting(this, new JournalItemRowChangeEvent(((JournalItemRow)(e.Row)), e.Action));
                }
            }
        }

        public partial class JournalItemRow : DataRow {

            internal JournalItemRow(DataRowBuilder rb) : 
                    base(rb) {
            }
        }

        public partial class NoteItemDataTable : DataTable, System.Collections.IEnumerable {
            public NoteItemDataTable() {
                this.TableName = "NoteItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            public event NoteItemRowChangeEventHandler NoteItemRowChanged;

            public event NoteItemRowChangeEventHandler NoteItemRowChanging;

            public event NoteItemRowChangeEventHandler NoteItemRowDeleted;

            public event NoteItemRowChangeEventHandler NoteItemRowDeleting;

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            private void InitClass() {
                base.Columns.Add("Body", typeof(string));
                base.Columns.Add("Categories", typeof(string));
                base.Columns.Add("Class", typeof(int));
                base.Columns.Add("Color", typeof(int));
                base.Columns.Add("CreationTime", typeof(global::System.DateTime));
                base.Columns.Add("EntryID", typeof(string));
                base.Columns.Add("Height", typeof(int));
                base.Columns.Add("LastModificationTime", typeof(global::System.DateTime));
                base.Columns.Add("Left", typeof(int));
                base.Columns.Add("MessageClass", typeof(string));
                base.Columns.Add("Saved", typeof(bool));
                base.Columns.Add("Size", typeof(int));
                base.Columns.Add("Subject", typeof(string));
                base.Columns.Add("Top", typeof(int));
                base.Columns.Add("Width", typeof(int));
                base.Columns.Add("StoreId", typeof(string));
                this.Constraints.Add(new UniqueConstraint("NoteItem_PK", new DataColumn[] {
                                this.Columns["EntryID"]}, false));
                this.Columns["EntryID"].AllowDBNull = false;
                this.Columns["EntryID"].Unique = true;
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new NoteItemRow(builder);
            }

            protected override Type GetRowType() {
                return typeof(NoteItemRow);
            }

            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.NoteItemRowChanged != null)) {
                    this.NoteItemRowChanged(this, new NoteItemRowChangeEvent(((NoteItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.NoteItemRowChanging != null)) {
                    this.NoteItemRowChanging(this, new NoteItemRowChangeEvent(((NoteItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.NoteItemRowDeleted != null)) {
                    this.NoteItemRowDeleted(this, new NoteItemRowChangeEvent(((NoteItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.NoteItemRowDeleting != null)) {
                    this.NoteItemRowDeleting(this, new NoteItemRowChangeEvent(((NoteItemRow)(e.Row)), e.Action));
                }
            }
        }

        public partial class NoteItemRow : DataRow {

            internal NoteItemRow(DataRowBuilder rb) : 
                    base(rb) {
            }
        }

        public partial class TaskItemDataTable : DataTable, System.Collections.IEnumerable {
            public TaskItemDataTable() {
                this.TableName = "TaskItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            public event TaskItemRowChangeEventHandler TaskItemRowChanged;

            public event TaskItemRowChangeEventHandler TaskItemRowChanging;

            public event TaskItemRowChangeEventHandler TaskItemRowDeleted;

            public event TaskItemRowChangeEventHandler TaskItemRowDeleting;

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            private void InitClass() {
                base.Columns.Add("Class", typeof(int));
                base.Columns.Add("BillingInformation", typeof(string));
                base.Columns.Add("Body", typeof(string));
                base.Columns.Add("Categories", typeof(string));
                base.Columns.Add("Companies", typeof(string));
                base.Columns.Add("ConversationIndex", typeof(string));
                base.Columns.Add("ConversationTopic", typeof(string));
                base.Columns.Add("CreationTime", typeof(global::System.DateTime));
                base.Columns.Add("EntryID", typeof(string));
                base.Columns.Add("Importance", typeof(int));
                base.Columns.Add("LastModificationTime", typeof(global::System.DateTime));
                base.Columns.Add("MessageClass", typeof(string));
                base.Columns.Add("Mileage", typeof(string));
                base.Columns.Add("NoAging", typeof(bool));
                base.Columns.Add("OutlookInternalVersion", typeof(int));
                base.Columns.Add("OutlookVersion", typeof(string));
                base.Columns.Add("Saved", typeof(bool));
                base.Columns.Add("Sensitivity", typeof(int));
                base.Columns.Add("Size", typeof(int));
                base.Columns.Add("Subject", typeof(string));
                base.Columns.Add("UnRead", typeof(bool));
                base.Columns.Add("ActualWork", typeof(int));
                base.Columns.Add("CardData", typeof(string));
                base.Columns.Add("Complete", typeof(bool));
                base.Columns.Add("ContactNames", typeof(string));
                base.Columns.Add("Contacts", typeof(string));
                base.Columns.Add("DateCompleted", typeof(global::System.DateTime));
                base.Columns.Add("DelegationState", typeof(int));
                base.Columns.Add("Delegator", typeof(string));
                base.Columns.Add("DueDate", typeof(global::System.DateTime));
                base.Columns.Add("IsRecurring", typeof(bool));
                base.Columns.Add("Ordinal", typeof(int));
                base.Columns.Add("Owner", typeof(string));
                base.Columns.Add("Ownership", typeof(int));
                base.Columns.Add("PercentComplete", typeof(int));
                base.Columns.Add("ReminderOverrideDefault", typeof(bool));
                base.Columns.Add("ReminderPlaySound", typeof(bool));
                base.Columns.Add("ReminderSet", typeof(bool));
                base.Columns.Add("ReminderSoundFile", typeof(string));
                base.Columns.Add("ReminderTime", typeof(global::System.DateTime));
                base.Columns.Add("ResponseState", typeof(int));
                base.Columns.Add("Role", typeof(string));
                base.Columns.Add("SchedulePlusPriority", typeof(string));
                base.Columns.Add("StartDate", typeof(global::System.DateTime));
                base.Columns.Add("Status", typeof(int));
                base.Columns.Add("StatusOnCompletionRecipients", typeof(string));
                base.Columns.Add("StatusUpdateRecipients", typeof(string));
                base.Columns.Add("TeamTask", typeof(bool));
                base.Columns.Add("TotalWork", typeof(int));
                base.Columns.Add("StoreId", typeof(string));
                this.Constraints.Add(new UniqueConstraint("TaskItem_PK", new DataColumn[] {
                                this.Columns["EntryID"]}, false));
                this.Columns["EntryID"].AllowDBNull = false;
                this.Columns["EntryID"].Unique = true;
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new TaskItemRow(builder);
            }

            protected override Type GetRowType() {
                return typeof(TaskItemRow);
            }

            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.TaskItemRowChanged != null)) {
                    this.TaskItemRowChanged(this, new TaskItemRowChangeEvent(((TaskItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.TaskItemRowChanging != null)) {
                    this.TaskItemRowChanging(this, new TaskItemRowChangeEvent(((TaskItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.TaskItemRowDeleted != null)) {
                    this.TaskItemRowDeleted(this, new TaskItemRowChangeEvent(((TaskItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.TaskItemRowDeleting != null)) {
                    this.TaskItemRowDeleting(this, new TaskItemRowChangeEvent(((TaskItemRow)(e.Row)), e.Action));
                }
            }
        }

        public partial class TaskItemRow : DataRow {

            internal TaskItemRow(DataRowBuilder rb) : 
                    base(rb) {
            }
        }

        public partial class RecipientItemDataTable : DataTable, System.Collections.IEnumerable {
            public RecipientItemDataTable() {
                this.TableName = "RecipientItem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            public event RecipientItemRowChangeEventHandler RecipientItemRowChanged;

            public event RecipientItemRowChangeEventHandler RecipientItemRowChanging;

            public event RecipientItemRowChangeEventHandler RecipientItemRowDeleted;

            public event RecipientItemRowChangeEventHandler RecipientItemRowDeleting;

            public System.Collections.IEnumerator GetEnumerator() {
                return this.Rows.GetEnumerator();
            }

            private void InitClass() {
                base.Columns.Add("Address", typeof(string));
                base.Columns.Add("Class", typeof(int));
                base.Columns.Add("DisplayType", typeof(int));
                base.Columns.Add("EntryID", typeof(string));
                base.Columns.Add("Index", typeof(int));
                base.Columns.Add("Name", typeof(string));
                base.Columns.Add("ParentID", typeof(string));
                base.Columns.Add("Resolved", typeof(bool));
                base.Columns.Add("Type", typeof(int));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new RecipientItemRow(builder);
            }

            protected override Type GetRowType() {
                return typeof(RecipientItemRow);
            }

            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.RecipientItemRowChanged != null)) {
                    this.RecipientItemRowChanged(this, new RecipientItemRowChangeEvent(((RecipientItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.RecipientItemRowChanging != null)) {
                    this.RecipientItemRowChanging(this, new RecipientItemRowChangeEvent(((RecipientItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.RecipientItemRowDeleted != null)) {
                    this.RecipientItemRowDeleted(this, new RecipientItemRowChangeEvent(((RecipientItemRow)(e.Row)), e.Action));
                }
            }

            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.RecipientItemRowDeleting != null)) {
                    this.RecipientItemRowDeleting(this, new RecipientItemRowChangeEvent(((RecipientItemRow)(e.Row)), e.Action));
                }
            }
        }

        public partial class RecipientItemRow : DataRow {

            internal RecipientItemRow(DataRowBuilder rb) : 
                    base(rb) {
            }

            public string Address {
                get {
                    return ((string)(this["Address"]));
                }
                set {
                    this["Address"] = value;
                }
            }

            public string EntryID {
                get {
                    return ((string)(this["EntryID"]));
                }
                set {
                    this["EntryID"] = value;
                }
            }

            public int Index {
                get {
                    return ((int)(this["Index"]));
                }
                set {
                    this["Index"] = value;
                }
            }

            public string Name {
                get {
                    return ((string)(this["Name"]));
                }
                set {
                    this["Name"] = value;
                }
            }

            public string ParentID {
                get {
                    return ((string)(this["ParentID"]));
                }
                set {
                    this["ParentID"] = value;
                }
            }

            public bool Resolved {
                get {
                    return ((bool)(this["Resolved"]));
                }
                set {
                    this["Resolved"] = value;
                }
            }

            public int Type {
                get {
                    return ((int)(this["Type"]));
                }
                set {
                    this["Type"] = value;
                }
            }
        }

        public class AppointmentItemRowChangeEvent : EventArgs {

            private AppointmentItemRow eventRow;

            private DataRowAction eventAction;

            public AppointmentItemRowChangeEvent(AppointmentItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public AppointmentItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        public class ContactItemRowChangeEvent : EventArgs {

            private ContactItemRow eventRow;

            private DataRowAction eventAction;

            public ContactItemRowChangeEvent(ContactItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public ContactItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        public class JournalItemRowChangeEvent : EventArgs {

            private JournalItemRow eventRow;

            private DataRowAction eventAction;

            public JournalItemRowChangeEvent(JournalItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public JournalItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        public class NoteItemRowChangeEvent : EventArgs {

            private NoteItemRow eventRow;

            private DataRowAction eventAction;

            public NoteItemRowChangeEvent(NoteItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public NoteItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        public class RecipientItemRowChangeEvent : EventArgs {

            private RecipientItemRow eventRow;

            private DataRowAction eventAction;

            public RecipientItemRowChangeEvent(RecipientItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public RecipientItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }

        public class TaskItemRowChangeEvent : EventArgs {

            private TaskItemRow eventRow;

            private DataRowAction eventAction;

            public TaskItemRowChangeEvent(TaskItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public TaskItemRow Row {
                get {
                    return this.eventRow;
                }
            }

            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
    }
}
