/*
 * Typed DataSet pieces for attachment rows: the table raises typed row events, and each row
 * exposes its columns and four parent links as typed properties. Every row-event override first
 * runs the base DataTable logic, then, when the matching ag, ah, ai or aj value is non-null, calls
 * it with an AttachmentItemRowChangeEvent that wraps the row as an AttachmentItemRow along with
 * its DataRowAction. Most column getters cast the stored value and turn a DBNull cast failure into
 * StrongTypingException, so callers test IsXNull before reading, and SetXNull writes DBNull. The
 * row caches its owning table at construction to reach the column objects.
 */
namespace OutlookLibraries {
    using System;
    using System.Data;
    
    
    public partial class OutlookSchema : DataSet {
        
        /// <summary>
        /// There is one signature for each item table of the schema, and each takes the sender
        /// table and a typed event object for that kind of row.
        /// </summary>
        public delegate void AppointmentItemRowChangeEventHandler(object sender, AppointmentItemRowChangeEvent e);
        
        public delegate void AttachmentItemRowChangeEventHandler(object sender, AttachmentItemRowChangeEvent e);
        
        public delegate void ContactItemRowChangeEventHandler(object sender, ContactItemRowChangeEvent e);
        
        public delegate void JournalItemRowChangeEventHandler(object sender, JournalItemRowChangeEvent e);
        
        public delegate void MailItemRowChangeEventHandler(object sender, MailItemRowChangeEvent e);
        
        public delegate void NoteItemRowChangeEventHandler(object sender, NoteItemRowChangeEvent e);
        
        public delegate void RecipientItemRowChangeEventHandler(object sender, RecipientItemRowChangeEvent e);
        
        public delegate void TaskItemRowChangeEventHandler(object sender, TaskItemRowChangeEvent e);
        
        public partial class AttachmentItemDataTable : DataTable, System.Collections.IEnumerable {
            /// <summary>
            /// Calling base first lets the DataTable raise its own RowChanged event before the
            /// typed callback, so untyped handlers see the change first.
            /// </summary>
            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.ag != null)) {
                    // The cast assumes every row in this table is an AttachmentItemRow, and any
                    // other row type would throw InvalidCastException here.
                    this.ag(this, new AttachmentItemRowChangeEvent(((AttachmentItemRow)(e.Row)), e.Action));
                }
            }
            /// <summary>
            /// This runs before the change is committed, and the base call raises RowChanging,
            /// where an exception thrown by a handler can stop the change.
            /// </summary>
            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.ah != null)) {
                    this.ah(this, new AttachmentItemRowChangeEvent(((AttachmentItemRow)(e.Row)), e.Action));
                }
            }
            /// <summary>
            /// This runs after Delete, so the row passed on is already deleted and its current
            /// values can no longer be read.
            /// </summary>
            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.ai != null)) {
                    this.ai(this, new AttachmentItemRowChangeEvent(((AttachmentItemRow)(e.Row)), e.Action));
                }
            }
            /// <summary>
            /// This runs before the delete takes effect, so handlers can still read the row's
            /// values.
            /// </summary>
            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.aj != null)) {
                    this.aj(this, new AttachmentItemRowChangeEvent(((AttachmentItemRow)(e.Row)), e.Action));
                }
            }
            /// <summary>
            /// Rows.Remove detaches the row outright instead of marking it Deleted, so no pending
            /// deletion is kept for a later AcceptChanges or adapter update.
            /// </summary>
            public void RemoveAttachmentItemRow(AttachmentItemRow row) {
                this.Rows.Remove(row);
            }
        }
        
        /// <summary>
        /// DebuggerStepThrough makes the debugger step over these accessors rather than into them.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        public class AttachmentItemRow : DataRow {
            /// <summary>
            /// This caches the owning table so every accessor below can reach its typed column
            /// objects directly.
            /// </summary>
            private AttachmentItemDataTable tableAttachmentItem;
            /// <summary>
            /// Only code in this assembly can call this constructor, so rows come from the table
            /// through a DataRowBuilder rather than from new.
            /// </summary>
            internal AttachmentItemRow(DataRowBuilder rb) : 
                    base(rb) {
                // The cast requires the builder's table to be an AttachmentItemDataTable.
                this.tableAttachmentItem = ((AttachmentItemDataTable)(this.Table));
            }
            public string DisplayName {
                get {
                    try {
                        // A DBNull stored here fails the string cast, and the catch rewraps that
                        // as StrongTypingException so callers get a typed-data error instead of a
                        // bare cast failure.
                        return ((string)(this[this.tableAttachmentItem.DisplayNameColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.DisplayNameColumn] = value;
                }
            }
            public string FileName {
                get {
                    try {
                        return ((string)(this[this.tableAttachmentItem.FileNameColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.FileNameColumn] = value;
                }
            }
            /// <summary>
            /// Index is held as a string column, unlike Position, which is an int.
            /// </summary>
            public string Index {
                get {
                    try {
                        return ((string)(this[this.tableAttachmentItem.IndexColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.IndexColumn] = value;
                }
            }
            public string PathName {
                get {
                    try {
                        return ((string)(this[this.tableAttachmentItem.PathNameColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.PathNameColumn] = value;
                }
            }
            public string ParentID {
                get {
                    // Unlike the other column getters, no catch wraps this cast, so a DBNull value
                    // reaches the caller as the InvalidCastException itself, and there is no
                    // IsParentIDNull helper.
                    return ((string)(this[this.tableAttachmentItem.ParentIDColumn]));
                }
                set {
                    this[this.tableAttachmentItem.ParentIDColumn] = value;
                }
            }
            public int Position {
                get {
                    try {
                        // Unboxing requires the stored value to be an int, so a DBNull fails here
                        // and is rewrapped as StrongTypingException.
                        return ((int)(this[this.tableAttachmentItem.PositionColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.PositionColumn] = value;
                }
            }
            public int Type {
                get {
                    try {
                        return ((int)(this[this.tableAttachmentItem.TypeColumn]));
                    }
                    catch (InvalidCastException e) {
                        throw new StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableAttachmentItem.TypeColumn] = value;
                }
            }
            public JournalItemRow JournalItemRow {
                get {
                    // The parent is found through the relation named JournalItemAttachmentItem,
                    // and the getter returns null when no journal row has a key matching this
                    // row's foreign key.
                    return ((JournalItemRow)(this.GetParentRow(this.Table.ParentRelations["JournalItemAttachmentItem"])));
                }
                set {
                    this.SetParentRow(value, this.Table.ParentRelations["JournalItemAttachmentItem"]);
                }
            }
            public TaskItemRow TaskItemRow {
                get {
                    return ((TaskItemRow)(this.GetParentRow(this.Table.ParentRelations["TaskItemAttachmentItem"])));
                }
                set {
                    this.SetParentRow(value, this.Table.ParentRelations["TaskItemAttachmentItem"]);
                }
            }
            public ContactItemRow ContactItemRow {
                get {
                    return ((ContactItemRow)(this.GetParentRow(this.Table.ParentRelations["ContactItemAttachmentItem"])));
                }
                set {
                    this.SetParentRow(value, this.Table.ParentRelations["ContactItemAttachmentItem"]);
                }
            }
            /// <summary>
            /// Each of the four parent properties uses its own relation, so one attachment row can
            /// link to a journal, task, contact or appointment row independently, and each setter
            /// goes through SetParentRow, which writes the parent's key values into this row's
            /// foreign-key columns.
            /// </summary>
            public AppointmentItemRow AppointmentItemRow {
                get {
                    return ((AppointmentItemRow)(this.GetParentRow(this.Table.ParentRelations["AppointmentItemAttachmentItem"])));
                }
                set {
                    this.SetParentRow(value, this.Table.ParentRelations["AppointmentItemAttachmentItem"]);
                }
            }
            /// <summary>
            /// Test this before reading DisplayName, since its getter throws on DBNull.
            /// </summary>
            public bool IsDisplayNameNull() {
                return this.IsNull(this.tableAttachmentItem.DisplayNameColumn);
            }
            public void SetDisplayNameNull() {
                // Convert.DBNull is DBNull.Value, and writing it marks the column null and, like
                // any column write outside an edit, raises the table's changing and changed row
                // events.
                this[this.tableAttachmentItem.DisplayNameColumn] = System.Convert.DBNull;
            }
            public bool IsFileNameNull() {
                return this.IsNull(this.tableAttachmentItem.FileNameColumn);
            }
            public void SetFileNameNull() {
                this[this.tableAttachmentItem.FileNameColumn] = System.Convert.DBNull;
            }
            public bool IsIndexNull() {
                return this.IsNull(this.tableAttachmentItem.IndexColumn);
            }
            public void SetIndexNull() {
                this[this.tableAttachmentItem.IndexColumn] = System.Convert.DBNull;
            }
            public bool IsPathNameNull() {
                return this.IsNull(this.tableAttachmentItem.PathNameColumn);
            }
            public void SetPathNameNull() {
                this[this.tableAttachmentItem.PathNameColumn] = System.Convert.DBNull;
            }
            public bool IsPositionNull() {
                return this.IsNull(this.tableAttachmentItem.PositionColumn);
            }
            public void SetPositionNull() {
                this[this.tableAttachmentItem.PositionColumn] = System.Convert.DBNull;
            }
            public bool IsTypeNull() {
                return this.IsNull(this.tableAttachmentItem.TypeColumn);
            }
            public void SetTypeNull() {
                this[this.tableAttachmentItem.TypeColumn] = System.Convert.DBNull;
            }
        }
        
        /// <summary>
        /// This is the read-only object handed to the typed row callbacks, with the row and the
        /// DataRowAction fixed at construction.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        public class AttachmentItemRowChangeEvent : EventArgs {
            private AttachmentItemRow eventRow;
            private DataRowAction eventAction;
            public AttachmentItemRowChangeEvent(AttachmentItemRow row, DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            public AttachmentItemRow Row {
                get {
                    return this.eventRow;
                }
            }
            /// <summary>
            /// This mirrors DataRowChangeEventArgs.Action, for example Add, Change or Delete, for
            /// the event that produced it.
            /// </summary>
            public DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
    }
}
