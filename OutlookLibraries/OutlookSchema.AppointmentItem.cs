namespace OutlookLibraries {
    using System;
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Diagnostics.DebuggerStepThrough()]
    public partial class OutlookSchema : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Diagnostics.DebuggerStepThrough()]
        public partial class AppointmentItemDataTable : global::System.Data.DataTable, global::System.Collections.IEnumerable {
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
                this.columnAllDayEvent = base.Columns["AllDayEvent"];
                this.columnBusyStatus = base.Columns["BusyStatus"];
                this.columnDuration = base.Columns["Duration"];
                this.columnEnd = base.Columns["End"];
                this.columnIsOnlineMeeting = base.Columns["IsOnlineMeeting"];
                this.columnIsRecurring = base.Columns["IsRecurring"];
                this.columnLocation = base.Columns["Location"];
                this.columnMeetingStatus = base.Columns["MeetingStatus"];
                this.columnNetMeetingAutoStart = base.Columns["NetMeetingAutoStart"];
                this.columnNetMeetingOrganizerAlias = base.Columns["NetMeetingOrganizerAlias"];
                this.columnNetMeetingServer = base.Columns["NetMeetingServer"];
                this.columnNetMeetingType = base.Columns["NetMeetingType"];
                this.columnOptionalAttendees = base.Columns["OptionalAttendees"];
                this.columnOrganizer = base.Columns["Organizer"];
                this.columnRecurrenceState = base.Columns["RecurrenceState"];
                this.columnReminderMinutesBeforeStart = base.Columns["ReminderMinutesBeforeStart"];
                this.columnReminderOverrideDefault = base.Columns["ReminderOverrideDefault"];
                this.columnReminderPlaySound = base.Columns["ReminderPlaySound"];
                this.columnReminderSet = base.Columns["ReminderSet"];
                this.columnReminderSoundFile = base.Columns["ReminderSoundFile"];
                this.columnReplyTime = base.Columns["ReplyTime"];
                this.columnRequiredAttendees = base.Columns["RequiredAttendees"];
                this.columnResources = base.Columns["Resources"];
                this.columnResponseRequested = base.Columns["ResponseRequested"];
                this.columnResponseStatus = base.Columns["ResponseStatus"];
                this.columnStart = base.Columns["Start"];
                this.columnNetMeetingDocPathName = base.Columns["NetMeetingDocPathName"];
                this.columnNetShowURL = base.Columns["NetShowURL"];
                this.columnConferenceServerAllowExternal = base.Columns["ConferenceServerAllowExternal"];
                this.columnConferenceServerPassword = base.Columns["ConferenceServerPassword"];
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
                this.columnAllDayEvent = new global::System.Data.DataColumn("AllDayEvent", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAllDayEvent);
                this.columnBusyStatus = new global::System.Data.DataColumn("BusyStatus", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusyStatus);
                this.columnDuration = new global::System.Data.DataColumn("Duration", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDuration);
                this.columnEnd = new global::System.Data.DataColumn("End", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEnd);
                this.columnIsOnlineMeeting = new global::System.Data.DataColumn("IsOnlineMeeting", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsOnlineMeeting);
                this.columnIsRecurring = new global::System.Data.DataColumn("IsRecurring", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsRecurring);
                this.columnLocation = new global::System.Data.DataColumn("Location", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLocation);
                this.columnMeetingStatus = new global::System.Data.DataColumn("MeetingStatus", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMeetingStatus);
                this.columnNetMeetingAutoStart = new global::System.Data.DataColumn("NetMeetingAutoStart", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingAutoStart);
                this.columnNetMeetingOrganizerAlias = new global::System.Data.DataColumn("NetMeetingOrganizerAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingOrganizerAlias);
                this.columnNetMeetingServer = new global::System.Data.DataColumn("NetMeetingServer", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingServer);
                this.columnNetMeetingType = new global::System.Data.DataColumn("NetMeetingType", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingType);
                this.columnOptionalAttendees = new global::System.Data.DataColumn("OptionalAttendees", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOptionalAttendees);
                this.columnOrganizer = new global::System.Data.DataColumn("Organizer", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOrganizer);
                this.columnRecurrenceState = new global::System.Data.DataColumn("RecurrenceState", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRecurrenceState);
                this.columnReminderMinutesBeforeStart = new global::System.Data.DataColumn("ReminderMinutesBeforeStart", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderMinutesBeforeStart);
                this.columnReminderOverrideDefault = new global::System.Data.DataColumn("ReminderOverrideDefault", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderOverrideDefault);
                this.columnReminderPlaySound = new global::System.Data.DataColumn("ReminderPlaySound", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderPlaySound);
                this.columnReminderSet = new global::System.Data.DataColumn("ReminderSet", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderSet);
                this.columnReminderSoundFile = new global::System.Data.DataColumn("ReminderSoundFile", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReminderSoundFile);
                this.columnReplyTime = new global::System.Data.DataColumn("ReplyTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReplyTime);
                this.columnRequiredAttendees = new global::System.Data.DataColumn("RequiredAttendees", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRequiredAttendees);
                this.columnResources = new global::System.Data.DataColumn("Resources", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnResources);
                this.columnResponseRequested = new global::System.Data.DataColumn("ResponseRequested", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnResponseRequested);
                this.columnResponseStatus = new global::System.Data.DataColumn("ResponseStatus", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnResponseStatus);
                this.columnStart = new global::System.Data.DataColumn("Start", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStart);
                this.columnNetMeetingDocPathName = new global::System.Data.DataColumn("NetMeetingDocPathName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingDocPathName);
                this.columnNetShowURL = new global::System.Data.DataColumn("NetShowURL", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetShowURL);
                this.columnConferenceServerAllowExternal = new global::System.Data.DataColumn("ConferenceServerAllowExternal", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConferenceServerAllowExternal);
                this.columnConferenceServerPassword = new global::System.Data.DataColumn("ConferenceServerPassword", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConferenceServerPassword);
                this.columnStoreId = new global::System.Data.DataColumn("StoreId", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStoreId);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("AppointmentItem_PK", new global::System.Data.DataColumn[] {
                                this.columnEntryID}, false));
                this.columnEntryID.AllowDBNull = false;
                this.columnEntryID.Unique = true;
            }

            public AppointmentItemRow NewAppointmentItemRow() {
                return ((AppointmentItemRow)(this.NewRow()));
            }

            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new AppointmentItemRow(builder);
            }

            protected override global::System.Type GetRowType() {
                return typeof(AppointmentItemRow);
            }

            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.AppointmentItemRowChanged != null)) {
                    this.AppointmentItemRowChanged(this, new AppointmentItemRowChangeEvent(((AppointmentItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.AppointmentItemRowChanging != null)) {
                    this.AppointmentItemRowChanging(this, new AppointmentItemRowChangeEvent(((AppointmentItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.AppointmentItemRowDeleted != null)) {
                    this.AppointmentItemRowDeleted(this, new AppointmentItemRowChangeEvent(((AppointmentItemRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.AppointmentItemRowDeleting != null)) {
                    this.AppointmentItemRowDeleting(this, new AppointmentItemRowChangeEvent(((AppointmentItemRow)(e.Row)), e.Action));
                }
            }
            
            public void RemoveAppointmentItemRow(AppointmentItemRow row) {
                this.Rows.Remove(row);
            }
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        [global::System.Diagnostics.DebuggerStepThrough()]
        public partial class AppointmentItemRow : global::System.Data.DataRow {
            
            private AppointmentItemDataTable tableAppointmentItem;
            
            internal AppointmentItemRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableAppointmentItem = ((AppointmentItemDataTable)(this.Table));
            }
            
            public int Class {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.ClassColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ClassColumn] = value;
                }
            }
            
            public string BillingInformation {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.BillingInformationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.BillingInformationColumn] = value;
                }
            }
            
            public string Body {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.BodyColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.BodyColumn] = value;
                }
            }
            
            public string Categories {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.CategoriesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.CategoriesColumn] = value;
                }
            }
            
            public string Companies {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.CompaniesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.CompaniesColumn] = value;
                }
            }
            
            public string ConversationIndex {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.ConversationIndexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ConversationIndexColumn] = value;
                }
            }
            
            public string ConversationTopic {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.ConversationTopicColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ConversationTopicColumn] = value;
                }
            }
            
            public System.DateTime CreationTime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableAppointmentItem.CreationTimeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.CreationTimeColumn] = value;
                }
            }
            
            public string EntryID {
                get {
                    return ((string)(this[this.tableAppointmentItem.EntryIDColumn]));
                }
                set {
                    this[this.tableAppointmentItem.EntryIDColumn] = value;
                }
            }
            
            public int Importance {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.ImportanceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ImportanceColumn] = value;
                }
            }
            
            public System.DateTime LastModificationTime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableAppointmentItem.LastModificationTimeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.LastModificationTimeColumn] = value;
                }
            }
            
            public string MessageClass {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.MessageClassColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.MessageClassColumn] = value;
                }
            }
            
            public string Mileage {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.MileageColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.MileageColumn] = value;
                }
            }
            
            public bool NoAging {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.NoAgingColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.NoAgingColumn] = value;
                }
            }
            
            public int OutlookInternalVersion {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.OutlookInternalVersionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.OutlookInternalVersionColumn] = value;
                }
            }
            
            public string OutlookVersion {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.OutlookVersionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.OutlookVersionColumn] = value;
                }
            }
            
            public bool Saved {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.SavedColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.SavedColumn] = value;
                }
            }
            
            public int Sensitivity {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.SensitivityColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.SensitivityColumn] = value;
                }
            }
            
            public int Size {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.SizeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.SizeColumn] = value;
                }
            }
            
            public string Subject {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.SubjectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.SubjectColumn] = value;
                }
            }
            
            public bool UnRead {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.UnReadColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.UnReadColumn] = value;
                }
            }
            
            public bool AllDayEvent {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.AllDayEventColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.AllDayEventColumn] = value;
                }
            }
            
            public int BusyStatus {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.BusyStatusColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.BusyStatusColumn] = value;
                }
            }
            
            public int Duration {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.DurationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.DurationColumn] = value;
                }
            }
            
            public System.DateTime End {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableAppointmentItem.EndColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.EndColumn] = value;
                }
            }
            
            public bool IsOnlineMeeting {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.IsOnlineMeetingColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.IsOnlineMeetingColumn] = value;
                }
            }
            
            public bool IsRecurring {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.IsRecurringColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.IsRecurringColumn] = value;
                }
            }
            
            public string Location {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.LocationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.LocationColumn] = value;
                }
            }
            
            public int MeetingStatus {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.MeetingStatusColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.MeetingStatusColumn] = value;
                }
            }
            
            public bool NetMeetingAutoStart {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.NetMeetingAutoStartColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.NetMeetingAutoStartColumn] = value;
                }
            }
            
            public string NetMeetingOrganizerAlias {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.NetMeetingOrganizerAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.NetMeetingOrganizerAliasColumn] = value;
                }
            }
            
            public string NetMeetingServer {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.NetMeetingServerColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.NetMeetingServerColumn] = value;
                }
            }
            
            public int NetMeetingType {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.NetMeetingTypeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.NetMeetingTypeColumn] = value;
                }
            }
            
            public string OptionalAttendees {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.OptionalAttendeesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.OptionalAttendeesColumn] = value;
                }
            }
            
            public string Organizer {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.OrganizerColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.OrganizerColumn] = value;
                }
            }
            
            public int RecurrenceState {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.RecurrenceStateColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.RecurrenceStateColumn] = value;
                }
            }
            
            public int ReminderMinutesBeforeStart {
                get {
                    try {
                        return ((int)(this[this.tableAppointmentItem.ReminderMinutesBeforeStartColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReminderMinutesBeforeStartColumn] = value;
                }
            }
            
            public bool ReminderOverrideDefault {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.ReminderOverrideDefaultColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReminderOverrideDefaultColumn] = value;
                }
            }
            
            public bool ReminderPlaySound {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.ReminderPlaySoundColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReminderPlaySoundColumn] = value;
                }
            }
            
            public bool ReminderSet {
                get {
                    try {
                        return ((bool)(this[this.tableAppointmentItem.ReminderSetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReminderSetColumn] = value;
                }
            }
            
            public string ReminderSoundFile {
                get {
                    try {
                        return ((string)(this[this.tableAppointmentItem.ReminderSoundFileColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReminderSoundFileColumn] = value;
                }
            }
            
            public System.DateTime ReplyTime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tableAppointmentItem.ReplyTimeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAppointmentItem.ReplyTimeColumn] = value;
                }
            }
        }
    }
}

#pragma warning restore 1591
