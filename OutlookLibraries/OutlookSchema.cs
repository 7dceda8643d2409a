/*
 * Gives typed access to one mail item row of the OutlookSchema DataSet. Each property reads or
 * writes one column of the row's table through the DataRow indexer, casting the stored object to
 * bool, int, string or DateTime. A getter turns the InvalidCastException from that cast, which is
 * what a DBNull value produces, into a StrongTypingException, so a caller that may meet an empty
 * column tests it with its IsXNull method first and clears it with SetXNull. Column objects come
 * from the tableMailItem field, and recipient rows are reached through the child relation named
 * MailItemRecipientItem. MailItemRowChangeEvent carries a changed row together with its
 * DataRowAction.
 */
namespace OutlookLibraries {
    using System.Data;    

    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class OutlookSchema : DataSet {
        public partial class MailItemRow : DataRow {
            
            /// <summary>
            /// Reads and writes the Saved column as a bool. Worked case: after SetSavedNull the
            /// column holds DBNull, IsSavedNull returns true and reading Saved throws; after Saved
            /// = true, IsSavedNull returns false and Saved returns true.
            /// </summary>
            public bool Saved {
                get {
                    try {
                        // Unboxing the stored object to bool fails with InvalidCastException when
                        // it is DBNull, and the catch below rethrows that as
                        // StrongTypingException.
                        return ((bool)(this[this.tableMailItem.SavedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        // StrongTypingException is the System.Data type for typed access that
                        // cannot yield a value; passing e as the inner exception keeps the
                        // original cast failure for diagnosis.
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Writing goes through the DataRow indexer, so the table's column rules and
                    // row change events apply here just as they do to an untyped write; the bool
                    // is boxed before it is stored.
                    this[this.tableMailItem.SavedColumn] = value;
                }
            }
            
            /// <summary>
            /// Sensitivity is exposed as a plain int, and this code maps none of its values to
            /// names or ranges.
            /// </summary>
            public int Sensitivity {
                get {
                    try {
                        // Unboxing to int needs the stored object to be a boxed Int32 exactly;
                        // DBNull or any other boxed type raises InvalidCastException, which is
                        // reported as StrongTypingException.
                        return ((int)(this[this.tableMailItem.SensitivityColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // This setter stores the number as given, without checking its range.
                    this[this.tableMailItem.SensitivityColumn] = value;
                }
            }
            
            /// <summary>
            /// Size is held as an Int32, so it spans the Int32 range; this property makes no check
            /// on sign or limit and passes any int through to the row.
            /// </summary>
            public int Size {
                get {
                    try {
                        // For a row whose Size column was cleared with SetSizeNull, this unboxing
                        // throws, and the caller sees StrongTypingException rather than zero.
                        return ((int)(this[this.tableMailItem.SizeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SizeColumn] = value;
                }
            }
            
            /// <summary>
            /// Even for a string column, a null value is not returned as C# null: casting DBNull to
            /// string throws, so the getter throws StrongTypingException instead. IsSubjectNull
            /// tells an unset subject from a set one.
            /// </summary>
            public string Subject {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.SubjectColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // SetSubjectNull is the way to store DBNull here, and DBNull is the value that
                    // IsSubjectNull tests for.
                    this[this.tableMailItem.SubjectColumn] = value;
                }
            }
            
            /// <summary>
            /// UnRead follows the same bool pattern as Saved: a stored true or false reads back
            /// unchanged, and a DBNull column throws on read.
            /// </summary>
            public bool UnRead {
                get {
                    try {
                        // A DBNull here means the flag was never set or was cleared; neither case
                        // reads as false, because the cast throws.
                        return ((bool)(this[this.tableMailItem.UnReadColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.UnReadColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column, read and written the same way as Saved. Guard reads with
            /// IsAlternateRecipientAllowedNull when the column may be empty.
            /// </summary>
            public bool AlternateRecipientAllowed {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.AlternateRecipientAllowedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.AlternateRecipientAllowedColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column whose getter throws StrongTypingException when the stored value is
            /// DBNull rather than returning a default.
            /// </summary>
            public bool AutoForwarded {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.AutoForwardedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Assignment replaces any DBNull previously stored, so IsAutoForwardedNull
                    // returns false afterwards.
                    this[this.tableMailItem.AutoForwardedColumn] = value;
                }
            }
            
            /// <summary>
            /// BCC is kept as one string value; this code neither splits it nor validates it.
            /// </summary>
            public string BCC {
                get {
                    try {
                        // Casting to string throws on DBNull, so an unset BCC column surfaces as
                        // StrongTypingException.
                        return ((string)(this[this.tableMailItem.BCCColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.BCCColumn] = value;
                }
            }
            
            /// <summary>
            /// CC is handled exactly like BCC: a single string cell, read with a cast that throws
            /// when the cell is DBNull.
            /// </summary>
            public string CC {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.CCColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.CCColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime is a value type, so an absent delivery time cannot come back as null: the
            /// unboxing throws on DBNull and the getter reports StrongTypingException.
            /// IsDeferredDeliveryTimeNull tells an unset time from a set one.
            /// </summary>
            public System.DateTime DeferredDeliveryTime {
                get {
                    try {
                        return ((System.DateTime)(this[this.tableMailItem.DeferredDeliveryTimeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // The DateTime is boxed and handed to the indexer; this setter does no
                    // conversion of its own.
                    this[this.tableMailItem.DeferredDeliveryTimeColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column read and written like Saved; reading it while it holds DBNull throws.
            /// </summary>
            public bool DeleteAfterSubmit {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.DeleteAfterSubmitColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.DeleteAfterSubmitColumn] = value;
                }
            }
            
            /// <summary>
            /// ExpiryTime is a DateTime column with the same null handling as DeferredDeliveryTime:
            /// test IsExpiryTimeNull before reading.
            /// </summary>
            public System.DateTime ExpiryTime {
                get {
                    try {
                        // Unboxing requires a boxed DateTime; DBNull fails the cast and the catch
                        // converts the failure.
                        return ((System.DateTime)(this[this.tableMailItem.ExpiryTimeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ExpiryTimeColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime column read with an unboxing cast; an unset FlagDueBy throws on read
            /// instead of returning DateTime.MinValue.
            /// </summary>
            public System.DateTime FlagDueBy {
                get {
                    try {
                        return ((System.DateTime)(this[this.tableMailItem.FlagDueByColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.FlagDueByColumn] = value;
                }
            }
            
            /// <summary>
            /// FlagRequest is a free string cell; a cleared value throws on read, so check
            /// IsFlagRequestNull first.
            /// </summary>
            public string FlagRequest {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.FlagRequestColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.FlagRequestColumn] = value;
                }
            }
            
            /// <summary>
            /// FlagStatus is stored as an int, and no mapping of its numbers is made in this code.
            /// </summary>
            public int FlagStatus {
                get {
                    try {
                        // Same Int32 unboxing as Sensitivity: any stored object that is not a
                        // boxed Int32, DBNull included, ends in StrongTypingException.
                        return ((int)(this[this.tableMailItem.FlagStatusColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.FlagStatusColumn] = value;
                }
            }
            
            /// <summary>
            /// HTMLBody is stored as one string; this property neither parses nor escapes the
            /// markup.
            /// </summary>
            public string HTMLBody {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.HTMLBodyColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // The whole HTML text is written in one assignment; a cleared body is stored
                    // with SetHTMLBodyNull, not with this setter.
                    this[this.tableMailItem.HTMLBodyColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column with the usual null handling: IsOriginatorDeliveryReportRequestedNull
            /// must return false before this getter can succeed.
            /// </summary>
            public bool OriginatorDeliveryReportRequested {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.OriginatorDeliveryReportRequestedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.OriginatorDeliveryReportRequestedColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column read and written like Saved.
            /// </summary>
            public bool ReadReceiptRequested {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.ReadReceiptRequestedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReadReceiptRequestedColumn] = value;
                }
            }
            
            /// <summary>
            /// ReceivedByEntryID is kept as a string, and this code does not interpret its content.
            /// </summary>
            public string ReceivedByEntryID {
                get {
                    try {
                        // An absent entry ID is DBNull in the row, and this cast turns it into an
                        // exception rather than a null string.
                        return ((string)(this[this.tableMailItem.ReceivedByEntryIDColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReceivedByEntryIDColumn] = value;
                }
            }
            
            /// <summary>
            /// String column with the same DBNull behavior as Subject.
            /// </summary>
            public string ReceivedByName {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ReceivedByNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReceivedByNameColumn] = value;
                }
            }
            
            /// <summary>
            /// String column; reading it while it holds DBNull throws StrongTypingException.
            /// </summary>
            public string ReceivedOnBehalfOfEntryID {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ReceivedOnBehalfOfEntryIDColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReceivedOnBehalfOfEntryIDColumn] = value;
                }
            }
            
            /// <summary>
            /// String column read and written like ReceivedByName.
            /// </summary>
            public string ReceivedOnBehalfOfName {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ReceivedOnBehalfOfNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReceivedOnBehalfOfNameColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime column; an unset ReceivedTime throws on read, so guard with
            /// IsReceivedTimeNull.
            /// </summary>
            public System.DateTime ReceivedTime {
                get {
                    try {
                        // The unboxing accepts only a boxed DateTime, so a DBNull cell reaches the
                        // catch below.
                        return ((System.DateTime)(this[this.tableMailItem.ReceivedTimeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReceivedTimeColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column with the usual pattern: the getter throws on DBNull and the setter
            /// replaces it.
            /// </summary>
            public bool RecipientReassignmentProhibited {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.RecipientReassignmentProhibitedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.RecipientReassignmentProhibitedColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column; its value is returned as stored, and this code draws no link to other
            /// reminder columns.
            /// </summary>
            public bool ReminderOverrideDefault {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.ReminderOverrideDefaultColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReminderOverrideDefaultColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column read and written like Saved.
            /// </summary>
            public bool ReminderPlaySound {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.ReminderPlaySoundColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReminderPlaySoundColumn] = value;
                }
            }
            
            /// <summary>
            /// ReminderSet and ReminderTime are independent cells here: setting one does not fill
            /// or clear the other.
            /// </summary>
            public bool ReminderSet {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.ReminderSetColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReminderSetColumn] = value;
                }
            }
            
            /// <summary>
            /// ReminderSoundFile is a string cell; this code does not check that the path it holds
            /// exists.
            /// </summary>
            public string ReminderSoundFile {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ReminderSoundFileColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReminderSoundFileColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime column; reading it while the cell is DBNull throws StrongTypingException.
            /// </summary>
            public System.DateTime ReminderTime {
                get {
                    try {
                        return ((System.DateTime)(this[this.tableMailItem.ReminderTimeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReminderTimeColumn] = value;
                }
            }
            
            /// <summary>
            /// RemoteStatus is stored as an int, and its numbers are passed through without
            /// interpretation.
            /// </summary>
            public int RemoteStatus {
                get {
                    try {
                        return ((int)(this[this.tableMailItem.RemoteStatusColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.RemoteStatusColumn] = value;
                }
            }
            
            /// <summary>
            /// ReplyRecipientNames is one string cell and is not split into separate names here.
            /// </summary>
            public string ReplyRecipientNames {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ReplyRecipientNamesColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ReplyRecipientNamesColumn] = value;
                }
            }
            
            /// <summary>
            /// String column with Subject's DBNull behavior.
            /// </summary>
            public string SenderName {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.SenderNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SenderNameColumn] = value;
                }
            }
            
            /// <summary>
            /// SenderAddress is stored as given; this code does no address validation.
            /// </summary>
            public string SenderAddress {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.SenderAddressColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SenderAddressColumn] = value;
                }
            }
            
            /// <summary>
            /// Sent is a bool column that is kept apart from SentOn: a true flag here does not
            /// guarantee that SentOn is non-null.
            /// </summary>
            public bool Sent {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.SentColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SentColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime column; an unset SentOn throws on read, so check IsSentOnNull first.
            /// </summary>
            public System.DateTime SentOn {
                get {
                    try {
                        return ((System.DateTime)(this[this.tableMailItem.SentOnColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SentOnColumn] = value;
                }
            }
            
            /// <summary>
            /// String column read and written like SenderName.
            /// </summary>
            public string SentOnBehalfOfName {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.SentOnBehalfOfNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SentOnBehalfOfNameColumn] = value;
                }
            }
            
            /// <summary>
            /// Bool column read and written like Saved.
            /// </summary>
            public bool Submitted {
                get {
                    try {
                        return ((bool)(this[this.tableMailItem.SubmittedColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.SubmittedColumn] = value;
                }
            }
            
            /// <summary>
            /// To is one string cell, like CC and BCC, and is not split into recipients here; the
            /// separate recipient rows come from GetRecipientItemRows.
            /// </summary>
            public string To {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.ToColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.ToColumn] = value;
                }
            }
            
            /// <summary>
            /// VotingOptions is held as one string and is not parsed into separate options here.
            /// </summary>
            public string VotingOptions {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.VotingOptionsColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.VotingOptionsColumn] = value;
                }
            }
            
            /// <summary>
            /// String column with the usual DBNull behavior.
            /// </summary>
            public string VotingResponse {
                get {
                    try {
                        return ((string)(this[this.tableMailItem.VotingResponseColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.VotingResponseColumn] = value;
                }
            }
            
            /// <summary>
            /// StoreId is one string cell; reading it while it holds DBNull throws.
            /// </summary>
            public string StoreId {
                get {
                    try {
                        // Same string cast as the other text columns, so a missing StoreId raises
                        // StrongTypingException.
                        return ((string)(this[this.tableMailItem.StoreIdColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableMailItem.StoreIdColumn] = value;
                }
            }
            
            /// <summary>
            /// Each IsXNull method asks DataRow.IsNull whether the column holds DBNull, which lets
            /// a caller check a column before its getter would throw. Class gets this pair even
            /// though no typed getter for it appears in this class.
            /// </summary>
            public bool IsClassNull() {
                return this.IsNull(this.tableMailItem.ClassColumn);
            }
            
            public void SetClassNull() {
                // System.Convert.DBNull is the DBNull.Value instance, the marker ADO.NET uses for
                // a missing value and the one that IsNull detects.
                this[this.tableMailItem.ClassColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Returns true when BillingInformation holds DBNull, and false for any stored value.
            /// </summary>
            public bool IsBillingInformationNull() {
                return this.IsNull(this.tableMailItem.BillingInformationColumn);
            }
            
            public void SetBillingInformationNull() {
                // Writing DBNull goes through the indexer like any other write, so column rules
                // such as AllowDBNull decide whether it is accepted.
                this[this.tableMailItem.BillingInformationColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Null test for the Body column; it never throws for a DBNull cell, unlike a typed
            /// getter.
            /// </summary>
            public bool IsBodyNull() {
                return this.IsNull(this.tableMailItem.BodyColumn);
            }
            
            public void SetBodyNull() {
                this[this.tableMailItem.BodyColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Null test for Categories, done through DataRow.IsNull on the column object.
            /// </summary>
            public bool IsCategoriesNull() {
                return this.IsNull(this.tableMailItem.CategoriesColumn);
            }
            
            public void SetCategoriesNull() {
                this[this.tableMailItem.CategoriesColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompaniesNull() {
                return this.IsNull(this.tableMailItem.CompaniesColumn);
            }
            
            public void SetCompaniesNull() {
                this[this.tableMailItem.CompaniesColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Null test for ConversationIndex; the matching setter below clears the cell to
            /// DBNull.
            /// </summary>
            public bool IsConversationIndexNull() {
                return this.IsNull(this.tableMailItem.ConversationIndexColumn);
            }
            
            public void SetConversationIndexNull() {
                this[this.tableMailItem.ConversationIndexColumn] = System.Convert.DBNull;
            }
            
            public bool IsConversationTopicNull() {
                return this.IsNull(this.tableMailItem.ConversationTopicColumn);
            }
            
            public void SetConversationTopicNull() {
                this[this.tableMailItem.ConversationTopicColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Null test for CreationTime; since a DateTime cannot be null, this method is the only
            /// way shown here to see that the value is absent.
            /// </summary>
            public bool IsCreationTimeNull() {
                return this.IsNull(this.tableMailItem.CreationTimeColumn);
            }
            
            public void SetCreationTimeNull() {
                this[this.tableMailItem.CreationTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsImportanceNull() {
                return this.IsNull(this.tableMailItem.ImportanceColumn);
            }
            
            public void SetImportanceNull() {
                this[this.tableMailItem.ImportanceColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Same pattern for LastModificationTime: true only when the cell holds DBNull.
            /// </summary>
            public bool IsLastModificationTimeNull() {
                return this.IsNull(this.tableMailItem.LastModificationTimeColumn);
            }
            
            public void SetLastModificationTimeNull() {
                this[this.tableMailItem.LastModificationTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsMessageClassNull() {
                return this.IsNull(this.tableMailItem.MessageClassColumn);
            }
            
            public void SetMessageClassNull() {
                this[this.tableMailItem.MessageClassColumn] = System.Convert.DBNull;
            }
            
            public bool IsMileageNull() {
                return this.IsNull(this.tableMailItem.MileageColumn);
            }
            
            public void SetMileageNull() {
                this[this.tableMailItem.MileageColumn] = System.Convert.DBNull;
            }
            
            public bool IsNoAgingNull() {
                return this.IsNull(this.tableMailItem.NoAgingColumn);
            }
            
            public void SetNoAgingNull() {
                this[this.tableMailItem.NoAgingColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Null test and clear for OutlookInternalVersion, following the same IsNull and DBNull
            /// pattern.
            /// </summary>
            public bool IsOutlookInternalVersionNull() {
                return this.IsNull(this.tableMailItem.OutlookInternalVersionColumn);
            }
            
            public void SetOutlookInternalVersionNull() {
                this[this.tableMailItem.OutlookInternalVersionColumn] = System.Convert.DBNull;
            }
            
            public bool IsOutlookVersionNull() {
                return this.IsNull(this.tableMailItem.OutlookVersionColumn);
            }
            
            public void SetOutlookVersionNull() {
                this[this.tableMailItem.OutlookVersionColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// IsSavedNull is the guard for the Saved getter: when it returns true, reading Saved
            /// throws StrongTypingException.
            /// </summary>
            public bool IsSavedNull() {
                return this.IsNull(this.tableMailItem.SavedColumn);
            }
            
            public void SetSavedNull() {
                // After this call the Saved getter throws until a new bool is assigned.
                this[this.tableMailItem.SavedColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for the Sensitivity getter; true means the int cast would fail.
            /// </summary>
            public bool IsSensitivityNull() {
                return this.IsNull(this.tableMailItem.SensitivityColumn);
            }
            
            public void SetSensitivityNull() {
                this[this.tableMailItem.SensitivityColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for Size; a cleared Size is DBNull and is not read as zero.
            /// </summary>
            public bool IsSizeNull() {
                return this.IsNull(this.tableMailItem.SizeColumn);
            }
            
            public void SetSizeNull() {
                this[this.tableMailItem.SizeColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for Subject; true means reading Subject would throw rather than return null.
            /// </summary>
            public bool IsSubjectNull() {
                return this.IsNull(this.tableMailItem.SubjectColumn);
            }
            
            public void SetSubjectNull() {
                this[this.tableMailItem.SubjectColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for the UnRead getter.
            /// </summary>
            public bool IsUnReadNull() {
                return this.IsNull(this.tableMailItem.UnReadColumn);
            }
            
            public void SetUnReadNull() {
                this[this.tableMailItem.UnReadColumn] = System.Convert.DBNull;
            }
            
            public bool IsAlternateRecipientAllowedNull() {
                return this.IsNull(this.tableMailItem.AlternateRecipientAllowedColumn);
            }
            
            public void SetAlternateRecipientAllowedNull() {
                this[this.tableMailItem.AlternateRecipientAllowedColumn] = System.Convert.DBNull;
            }
            
            public bool IsAutoForwardedNull() {
                return this.IsNull(this.tableMailItem.AutoForwardedColumn);
            }
            
            public void SetAutoForwardedNull() {
                this[this.tableMailItem.AutoForwardedColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for BCC; SetBCCNull below is the way to clear the cell.
            /// </summary>
            public bool IsBCCNull() {
                return this.IsNull(this.tableMailItem.BCCColumn);
            }
            
            public void SetBCCNull() {
                this[this.tableMailItem.BCCColumn] = System.Convert.DBNull;
            }
            
            public bool IsCCNull() {
                return this.IsNull(this.tableMailItem.CCColumn);
            }
            
            public void SetCCNull() {
                this[this.tableMailItem.CCColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for DeferredDeliveryTime, whose DateTime getter cannot represent an absent
            /// value.
            /// </summary>
            public bool IsDeferredDeliveryTimeNull() {
                return this.IsNull(this.tableMailItem.DeferredDeliveryTimeColumn);
            }
            
            public void SetDeferredDeliveryTimeNull() {
                this[this.tableMailItem.DeferredDeliveryTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsDeleteAfterSubmitNull() {
                return this.IsNull(this.tableMailItem.DeleteAfterSubmitColumn);
            }
            
            public void SetDeleteAfterSubmitNull() {
                this[this.tableMailItem.DeleteAfterSubmitColumn] = System.Convert.DBNull;
            }
            
            public bool IsExpiryTimeNull() {
                return this.IsNull(this.tableMailItem.ExpiryTimeColumn);
            }
            
            public void SetExpiryTimeNull() {
                this[this.tableMailItem.ExpiryTimeColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for FlagDueBy before its DateTime getter.
            /// </summary>
            public bool IsFlagDueByNull() {
                return this.IsNull(this.tableMailItem.FlagDueByColumn);
            }
            
            public void SetFlagDueByNull() {
                this[this.tableMailItem.FlagDueByColumn] = System.Convert.DBNull;
            }
            
            public bool IsFlagRequestNull() {
                return this.IsNull(this.tableMailItem.FlagRequestColumn);
            }
            
            public void SetFlagRequestNull() {
                this[this.tableMailItem.FlagRequestColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for FlagStatus before its int getter.
            /// </summary>
            public bool IsFlagStatusNull() {
                return this.IsNull(this.tableMailItem.FlagStatusColumn);
            }
            
            public void SetFlagStatusNull() {
                this[this.tableMailItem.FlagStatusColumn] = System.Convert.DBNull;
            }
            
            public bool IsHTMLBodyNull() {
                return this.IsNull(this.tableMailItem.HTMLBodyColumn);
            }
            
            public void SetHTMLBodyNull() {
                this[this.tableMailItem.HTMLBodyColumn] = System.Convert.DBNull;
            }
            
            public bool IsOriginatorDeliveryReportRequestedNull() {
                return this.IsNull(this.tableMailItem.OriginatorDeliveryReportRequestedColumn);
            }
            
            public void SetOriginatorDeliveryReportRequestedNull() {
                this[this.tableMailItem.OriginatorDeliveryReportRequestedColumn] = System.Convert.DBNull;
            }
            
            public bool IsReadReceiptRequestedNull() {
                return this.IsNull(this.tableMailItem.ReadReceiptRequestedColumn);
            }
            
            public void SetReadReceiptRequestedNull() {
                this[this.tableMailItem.ReadReceiptRequestedColumn] = System.Convert.DBNull;
            }
            
            public bool IsReceivedByEntryIDNull() {
                return this.IsNull(this.tableMailItem.ReceivedByEntryIDColumn);
            }
            
            public void SetReceivedByEntryIDNull() {
                this[this.tableMailItem.ReceivedByEntryIDColumn] = System.Convert.DBNull;
            }
            
            public bool IsReceivedByNameNull() {
                return this.IsNull(this.tableMailItem.ReceivedByNameColumn);
            }
            
            public void SetReceivedByNameNull() {
                this[this.tableMailItem.ReceivedByNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsReceivedOnBehalfOfEntryIDNull() {
                return this.IsNull(this.tableMailItem.ReceivedOnBehalfOfEntryIDColumn);
            }
            
            public void SetReceivedOnBehalfOfEntryIDNull() {
                this[this.tableMailItem.ReceivedOnBehalfOfEntryIDColumn] = System.Convert.DBNull;
            }
            
            public bool IsReceivedOnBehalfOfNameNull() {
                return this.IsNull(this.tableMailItem.ReceivedOnBehalfOfNameColumn);
            }
            
            public void SetReceivedOnBehalfOfNameNull() {
                this[this.tableMailItem.ReceivedOnBehalfOfNameColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for ReceivedTime; clearing it with the setter below makes the ReceivedTime
            /// getter throw.
            /// </summary>
            public bool IsReceivedTimeNull() {
                return this.IsNull(this.tableMailItem.ReceivedTimeColumn);
            }
            
            public void SetReceivedTimeNull() {
                this[this.tableMailItem.ReceivedTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsRecipientReassignmentProhibitedNull() {
                return this.IsNull(this.tableMailItem.RecipientReassignmentProhibitedColumn);
            }
            
            public void SetRecipientReassignmentProhibitedNull() {
                this[this.tableMailItem.RecipientReassignmentProhibitedColumn] = System.Convert.DBNull;
            }
            
            public bool IsReminderOverrideDefaultNull() {
                return this.IsNull(this.tableMailItem.ReminderOverrideDefaultColumn);
            }
            
            public void SetReminderOverrideDefaultNull() {
                this[this.tableMailItem.ReminderOverrideDefaultColumn] = System.Convert.DBNull;
            }
            
            public bool IsReminderPlaySoundNull() {
                return this.IsNull(this.tableMailItem.ReminderPlaySoundColumn);
            }
            
            public void SetReminderPlaySoundNull() {
                this[this.tableMailItem.ReminderPlaySoundColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for ReminderSet; clearing it leaves ReminderTime untouched.
            /// </summary>
            public bool IsReminderSetNull() {
                return this.IsNull(this.tableMailItem.ReminderSetColumn);
            }
            
            public void SetReminderSetNull() {
                this[this.tableMailItem.ReminderSetColumn] = System.Convert.DBNull;
            }
            
            public bool IsReminderSoundFileNull() {
                return this.IsNull(this.tableMailItem.ReminderSoundFileColumn);
            }
            
            public void SetReminderSoundFileNull() {
                this[this.tableMailItem.ReminderSoundFileColumn] = System.Convert.DBNull;
            }
            
            public bool IsReminderTimeNull() {
                return this.IsNull(this.tableMailItem.ReminderTimeColumn);
            }
            
            public void SetReminderTimeNull() {
                this[this.tableMailItem.ReminderTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsRemoteStatusNull() {
                return this.IsNull(this.tableMailItem.RemoteStatusColumn);
            }
            
            public void SetRemoteStatusNull() {
                this[this.tableMailItem.RemoteStatusColumn] = System.Convert.DBNull;
            }
            
            public bool IsReplyRecipientNamesNull() {
                return this.IsNull(this.tableMailItem.ReplyRecipientNamesColumn);
            }
            
            public void SetReplyRecipientNamesNull() {
                this[this.tableMailItem.ReplyRecipientNamesColumn] = System.Convert.DBNull;
            }
            
            public bool IsSenderNameNull() {
                return this.IsNull(this.tableMailItem.SenderNameColumn);
            }
            
            public void SetSenderNameNull() {
                this[this.tableMailItem.SenderNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsSenderAddressNull() {
                return this.IsNull(this.tableMailItem.SenderAddressColumn);
            }
            
            public void SetSenderAddressNull() {
                this[this.tableMailItem.SenderAddressColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for Sent; SetSentNull does not clear SentOn.
            /// </summary>
            public bool IsSentNull() {
                return this.IsNull(this.tableMailItem.SentColumn);
            }
            
            public void SetSentNull() {
                this[this.tableMailItem.SentColumn] = System.Convert.DBNull;
            }
            
            public bool IsSentOnNull() {
                return this.IsNull(this.tableMailItem.SentOnColumn);
            }
            
            public void SetSentOnNull() {
                this[this.tableMailItem.SentOnColumn] = System.Convert.DBNull;
            }
            
            public bool IsSentOnBehalfOfNameNull() {
                return this.IsNull(this.tableMailItem.SentOnBehalfOfNameColumn);
            }
            
            public void SetSentOnBehalfOfNameNull() {
                this[this.tableMailItem.SentOnBehalfOfNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsSubmittedNull() {
                return this.IsNull(this.tableMailItem.SubmittedColumn);
            }
            
            public void SetSubmittedNull() {
                this[this.tableMailItem.SubmittedColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for To; the recipient rows from GetRecipientItemRows are separate rows and are
            /// unaffected by this cell.
            /// </summary>
            public bool IsToNull() {
                return this.IsNull(this.tableMailItem.ToColumn);
            }
            
            public void SetToNull() {
                this[this.tableMailItem.ToColumn] = System.Convert.DBNull;
            }
            
            public bool IsVotingOptionsNull() {
                return this.IsNull(this.tableMailItem.VotingOptionsColumn);
            }
            
            public void SetVotingOptionsNull() {
                this[this.tableMailItem.VotingOptionsColumn] = System.Convert.DBNull;
            }
            
            public bool IsVotingResponseNull() {
                return this.IsNull(this.tableMailItem.VotingResponseColumn);
            }
            
            public void SetVotingResponseNull() {
                this[this.tableMailItem.VotingResponseColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Guard for StoreId, the last typed column with an IsXNull and SetXNull pair in this
            /// class.
            /// </summary>
            public bool IsStoreIdNull() {
                return this.IsNull(this.tableMailItem.StoreIdColumn);
            }
            
            public void SetStoreIdNull() {
                this[this.tableMailItem.StoreIdColumn] = System.Convert.DBNull;
            }
            
            /// <summary>
            /// Finds the relation named MailItemRecipientItem among the child relations of this
            /// row's table and returns this row's children in it; a mail item with no recipients
            /// yields an empty array, not null.
            /// </summary>
            public RecipientItemRow[] GetRecipientItemRows() {
                // The cast to RecipientItemRow[] succeeds only if GetChildRows builds an array of
                // that element type; by array conversion rules, an array of plain DataRow would
                // throw InvalidCastException here.
                return ((RecipientItemRow[])(this.GetChildRows(this.Table.ChildRelations["MailItemRecipientItem"])));
            }
        }
        
        /// <summary>
        /// DebuggerStepThrough makes the debugger step over this class's members instead of into
        /// them.
        /// </summary>
        [global::System.Diagnostics.DebuggerStepThroughAttribute()]
        public class MailItemRowChangeEvent : System.EventArgs {
            
            /// <summary>
            /// The row that the change refers to, fixed in the constructor and exposed read-only
            /// through Row.
            /// </summary>
            private MailItemRow eventRow;
            
            /// <summary>
            /// What happened to the row, such as Add, Change or Delete, fixed in the constructor
            /// and exposed through Action.
            /// </summary>
            private System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Stores both arguments as given, with no null check on row, so a handler may receive
            /// whatever the raiser passed.
            /// </summary>
            public MailItemRowChangeEvent(MailItemRow row, System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            /// <summary>
            /// Read-only, so a handler cannot swap the row reported to other handlers of the same
            /// event.
            /// </summary>
            public MailItemRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            /// <summary>
            /// DataRowAction values include Add, Change, Delete, Commit and Rollback; handlers
            /// branch on this value to react to only some kinds of change.
            /// </summary>
            public System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
    }
}
