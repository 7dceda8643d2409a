/*
 * Wraps one contact row of the OutlookSchema data set in typed members, so callers read and write
 * contact fields as string or int instead of raw objects. Every property getter fetches its cell
 * through the DataRow indexer, using a column object taken from the tableContactItem field. It
 * casts the cell to the declared type and turns any InvalidCastException, such as the one a DBNull
 * cell causes, into a StrongTypingException. Every setter writes its value straight back through
 * the same indexer. Separately, paired IsXNull and SetXNull methods test a column for DBNull or
 * store DBNull in it, so a caller can check a cell before reading it as a typed value. The members
 * here share only the tableContactItem reference, which each of them dereferences on every call.
 */
namespace OutlookLibraries
{
    using System.Data;
    
    
    public partial class OutlookSchema : DataSet {
        
        public partial class ContactItemRow : DataRow {

            /// <summary>
            /// Each typed property here has the same shape: the getter reads the cell for its
            /// column and casts it, and the setter assigns the value unchanged. The column comes
            /// from tableContactItem on every call, so a null table reference would make any
            /// accessor throw NullReferenceException before the row is touched.
            /// </summary>
            public string LastName {
                get {
                    try {
                        // The cast from object to string succeeds only when the cell holds a
                        // string. A cell holding "abc" returns "abc", while a cell holding
                        // DBNull.Value fails here with InvalidCastException and control moves to
                        // the catch below.
                        return ((string)(this[this.tableContactItem.LastNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        // Only InvalidCastException is caught, and it is kept as the inner
                        // exception. Other exceptions from the indexer, such as the one for
                        // reading a deleted row, pass through unwrapped.
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // The write goes through the DataRow indexer, so the table's ColumnChanging
                    // and ColumnChanged events fire, and outside an edit an Unchanged row becomes
                    // Modified. The setter itself does no checking, trimming or conversion of the
                    // value.
                    this[this.tableContactItem.LastNameColumn] = value;
                }
            }
            
            /// <summary>
            /// The combined name has its own stored column and is not computed from LastName or any
            /// other column. The getter returns whatever string was last written to that column.
            /// </summary>
            public string LastNameAndFirstName {
                get {
                    try {
                        // A row whose combined-name cell was never filled reads as DBNull, so this
                        // cast fails even when LastName holds a value.
                        return ((string)(this[this.tableContactItem.LastNameAndFirstNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // This write changes only the combined-name column. LastName keeps its old
                    // value, and a later write to LastName does not refresh this column, so the
                    // two can disagree unless the caller sets both.
                    this[this.tableContactItem.LastNameAndFirstNameColumn] = value;
                }
            }
            
            /// <summary>
            /// The full mailing address and its parts below (city, country, postal code, post
            /// office box, state, street) are separate columns. Each one is read with the same cast
            /// and the same DBNull handling, and no getter builds the address from the others.
            /// </summary>
            public string MailingAddress {
                get {
                    try {
                        return ((string)(this[this.tableContactItem.MailingAddressColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                // Assigning a new full address leaves MailingAddressCity, MailingAddressStreet and
                // the other part columns of this row untouched.
                set {
                    this[this.tableContactItem.MailingAddressColumn] = value;
                }
            }
            
            public string MailingAddressCity {
                get {
                    try {
                        // A cleared city cell throws StrongTypingException here rather than
                        // returning null. Code that treats the city as optional must first test
                        // the cell for DBNull.
                        return ((string)(this[this.tableContactItem.MailingAddressCityColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MailingAddressCityColumn] = value;
                }
            }
            
            public string MailingAddressCountry {
                get {
                    try {
                        // Country is an unvalidated string, and the getter returns exactly what
                        // was stored, with no normalising of case or spelling.
                        return ((string)(this[this.tableContactItem.MailingAddressCountryColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MailingAddressCountryColumn] = value;
                }
            }
            
            public string MailingAddressPostalCode {
                get {
                    try {
                        // Postal codes are typed as string, so leading zeros and letters survive a
                        // write followed by a read. The getter does no parsing.
                        return ((string)(this[this.tableContactItem.MailingAddressPostalCodeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MailingAddressPostalCodeColumn] = value;
                }
            }
            
            public string MailingAddressPostOfficeBox {
                get {
                    try {
                        // The post office box is a string column too, so a value such as "PO 12"
                        // is stored and returned exactly as given.
                        return ((string)(this[this.tableContactItem.MailingAddressPostOfficeBoxColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Writing the box does not clear or change MailingAddressStreet; the two
                    // columns are independent.
                    this[this.tableContactItem.MailingAddressPostOfficeBoxColumn] = value;
                }
            }
            
            public string MailingAddressState {
                get {
                    try {
                        return ((string)(this[this.tableContactItem.MailingAddressStateColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MailingAddressStateColumn] = value;
                }
            }
            
            public string MailingAddressStreet {
                get {
                    try {
                        // Street text may contain line breaks or commas, and the indexer stores
                        // the string as given.
                        return ((string)(this[this.tableContactItem.MailingAddressStreetColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MailingAddressStreetColumn] = value;
                }
            }
            
            public string ManagerName {
                get {
                    try {
                        // Reads use the row's default version. During an edit opened with
                        // BeginEdit, this returns the proposed value; otherwise it returns the
                        // current one.
                        return ((string)(this[this.tableContactItem.ManagerNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Inside an open edit, this write changes only the proposed version until
                    // EndEdit commits it or CancelEdit discards it.
                    this[this.tableContactItem.ManagerNameColumn] = value;
                }
            }
            
            public string MiddleName {
                get {
                    try {
                        // A missing middle name is common, and it surfaces as
                        // StrongTypingException, not as null or an empty result, so callers should
                        // check for DBNull first.
                        return ((string)(this[this.tableContactItem.MiddleNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.MiddleNameColumn] = value;
                }
            }
            
            public string MobileTelephoneNumber {
                get {
                    try {
                        // Telephone numbers are plain strings here, so spaces, dashes or a leading
                        // plus sign are kept exactly as written.
                        return ((string)(this[this.tableContactItem.MobileTelephoneNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Nothing checks the format of the number. Any string, including one with
                    // letters, is accepted as long as the column's own type and constraints allow
                    // it.
                    this[this.tableContactItem.MobileTelephoneNumberColumn] = value;
                }
            }
            
            public string NetMeetingAlias {
                get {
                    try {
                        // The alias and the server below are two independent columns, and each can
                        // be set or cleared without the other.
                        return ((string)(this[this.tableContactItem.NetMeetingAliasColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.NetMeetingAliasColumn] = value;
                }
            }
            
            public string NetMeetingServer {
                get {
                    try {
                        // Like the alias getter, this throws StrongTypingException when the server
                        // cell holds DBNull.
                        return ((string)(this[this.tableContactItem.NetMeetingServerColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.NetMeetingServerColumn] = value;
                }
            }
            
            public string NickName {
                get {
                    try {
                        // Returns the stored nickname string as is, with no fallback to any other
                        // name column when the cell is empty of a value.
                        return ((string)(this[this.tableContactItem.NickNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.NickNameColumn] = value;
                }
            }
            
            public string OfficeLocation {
                get {
                    try {
                        // Same cast-and-wrap path as the other string fields. The office location
                        // is free text.
                        return ((string)(this[this.tableContactItem.OfficeLocationColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OfficeLocationColumn] = value;
                }
            }
            
            public string OrganizationalIDNumber {
                get {
                    try {
                        // Although the name mentions a number, the value is typed and cast as
                        // string, so no numeric conversion or range check happens here.
                        return ((string)(this[this.tableContactItem.OrganizationalIDNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OrganizationalIDNumberColumn] = value;
                }
            }
            
            public string OtherAddress {
                get {
                    try {
                        // The other address and its city, country, postal code, post office box,
                        // state and street parts below are separate columns, each accessed alone.
                        return ((string)(this[this.tableContactItem.OtherAddressColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Setting the full other address does not split it into OtherAddressCity,
                    // OtherAddressStreet or the other parts.
                    this[this.tableContactItem.OtherAddressColumn] = value;
                }
            }
            
            public string OtherAddressCity {
                get {
                    try {
                        // A DBNull cell raises StrongTypingException with the cast failure as its
                        // inner exception.
                        return ((string)(this[this.tableContactItem.OtherAddressCityColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressCityColumn] = value;
                }
            }
            
            public string OtherAddressCountry {
                get {
                    try {
                        // Reads the other-address country string as stored, with the same DBNull
                        // behaviour as the mailing-address country.
                        return ((string)(this[this.tableContactItem.OtherAddressCountryColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressCountryColumn] = value;
                }
            }
            
            public string OtherAddressPostalCode {
                get {
                    try {
                        // The postal code stays a string, so leading zeros are preserved.
                        return ((string)(this[this.tableContactItem.OtherAddressPostalCodeColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressPostalCodeColumn] = value;
                }
            }
            
            public string OtherAddressPostOfficeBox {
                get {
                    try {
                        // Identical in form to the mailing-address box getter, but it reads its
                        // own column.
                        return ((string)(this[this.tableContactItem.OtherAddressPostOfficeBoxColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressPostOfficeBoxColumn] = value;
                }
            }
            
            public string OtherAddressState {
                get {
                    try {
                        // The state is stored as a free-form string, whether abbreviated or
                        // spelled out.
                        return ((string)(this[this.tableContactItem.OtherAddressStateColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressStateColumn] = value;
                }
            }
            
            public string OtherAddressStreet {
                get {
                    try {
                        // Returns the stored street text, and throws StrongTypingException if the
                        // cell holds DBNull.
                        return ((string)(this[this.tableContactItem.OtherAddressStreetColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherAddressStreetColumn] = value;
                }
            }
            
            public string OtherFaxNumber {
                get {
                    try {
                        // Fax numbers follow the telephone pattern: strings kept as given, with no
                        // formatting.
                        return ((string)(this[this.tableContactItem.OtherFaxNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherFaxNumberColumn] = value;
                }
            }
            
            public string OtherTelephoneNumber {
                get {
                    try {
                        // Reading before any value was stored, while the cell still holds DBNull,
                        // fails here with StrongTypingException.
                        return ((string)(this[this.tableContactItem.OtherTelephoneNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.OtherTelephoneNumberColumn] = value;
                }
            }
            
            public string PagerNumber {
                get {
                    try {
                        // Same cast-and-wrap getter. The pager number is a string column.
                        return ((string)(this[this.tableContactItem.PagerNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.PagerNumberColumn] = value;
                }
            }
            
            public string PersonalHomePage {
                get {
                    try {
                        // The home page address is kept as a plain string. Nothing parses it or
                        // checks that it is well formed.
                        return ((string)(this[this.tableContactItem.PersonalHomePageColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.PersonalHomePageColumn] = value;
                }
            }
            
            public string PrimaryTelephoneNumber {
                get {
                    try {
                        // The primary number is its own column and is not derived from the mobile,
                        // business or other numbers.
                        return ((string)(this[this.tableContactItem.PrimaryTelephoneNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.PrimaryTelephoneNumberColumn] = value;
                }
            }
            
            public string Profession {
                get {
                    try {
                        // Profession is free text, read with the usual cast and DBNull wrap.
                        return ((string)(this[this.tableContactItem.ProfessionColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.ProfessionColumn] = value;
                }
            }
            
            public string RadioTelephoneNumber {
                get {
                    try {
                        // Another string telephone column with the same getter and setter shape as
                        // the others.
                        return ((string)(this[this.tableContactItem.RadioTelephoneNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.RadioTelephoneNumberColumn] = value;
                }
            }
            
            public string ReferredBy {
                get {
                    try {
                        // Returns the stored referral text. A DBNull cell becomes
                        // StrongTypingException.
                        return ((string)(this[this.tableContactItem.ReferredByColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.ReferredByColumn] = value;
                }
            }
            
            /// <summary>
            /// This is the only int-typed property in this part. Its getter unboxes rather than
            /// converts, so the cell must hold a boxed Int32.
            /// </summary>
            public int SelectedMailingAddress {
                get {
                    try {
                        // Unboxing needs an exact Int32. A cell holding boxed 2 returns 2, while
                        // DBNull.Value or a boxed long 2L both throw InvalidCastException here.
                        return ((int)(this[this.tableContactItem.SelectedMailingAddressColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        // A DBNull cell and a stored value of another type both reach this catch
                        // and are rethrown with the same message. Only the inner exception's own
                        // text tells them apart.
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // The int is boxed on assignment and stored through the indexer. If the column
                    // is Int32, setting 3 and then reading returns 3.
                    this[this.tableContactItem.SelectedMailingAddressColumn] = value;
                }
            }
            
            public string Spouse {
                get {
                    try {
                        // Same string pattern. The cell must hold a string, or the read fails with
                        // StrongTypingException.
                        return ((string)(this[this.tableContactItem.SpouseColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.SpouseColumn] = value;
                }
            }
            
            public string Suffix {
                get {
                    try {
                        // Suffix has its own column. LastFirstNoSpaceAndSuffix is a separate
                        // stored column and does not change when Suffix is written.
                        return ((string)(this[this.tableContactItem.SuffixColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.SuffixColumn] = value;
                }
            }
            
            public string TelexNumber {
                get {
                    try {
                        // The telex number is stored as a string and returned unmodified.
                        return ((string)(this[this.tableContactItem.TelexNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.TelexNumberColumn] = value;
                }
            }
            
            public string Title {
                get {
                    try {
                        // Title is free text, read and written with no lookup against a fixed set
                        // of values.
                        return ((string)(this[this.tableContactItem.TitleColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.TitleColumn] = value;
                }
            }
            
            public string TTYTDDTelephoneNumber {
                get {
                    try {
                        // A further string telephone column that follows the same cast-and-wrap
                        // getter.
                        return ((string)(this[this.tableContactItem.TTYTDDTelephoneNumberColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.TTYTDDTelephoneNumberColumn] = value;
                }
            }
            
            /// <summary>
            /// User1 through User4 are four independent string columns with identical accessors.
            /// Each one reads and writes only its own cell.
            /// </summary>
            public string User1 {
                get {
                    try {
                        return ((string)(this[this.tableContactItem.User1Column]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Writing User1 does not affect User2, User3 or User4.
                    this[this.tableContactItem.User1Column] = value;
                }
            }
            
            public string User2 {
                get {
                    try {
                        return ((string)(this[this.tableContactItem.User2Column]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.User2Column] = value;
                }
            }
            
            public string User3 {
                get {
                    try {
                        // Same shape as User1 and User2, but bound to the third column.
                        return ((string)(this[this.tableContactItem.User3Column]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.User3Column] = value;
                }
            }
            
            public string User4 {
                get {
                    try {
                        // The last of the four user fields. A DBNull cell throws
                        // StrongTypingException like the others.
                        return ((string)(this[this.tableContactItem.User4Column]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.User4Column] = value;
                }
            }
            
            public string UserCertificate {
                get {
                    try {
                        // Certificate data is typed as string, so it must be stored as text. A
                        // byte array in this cell would fail the cast and surface as
                        // StrongTypingException.
                        return ((string)(this[this.tableContactItem.UserCertificateColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.UserCertificateColumn] = value;
                }
            }
            
            public string WebPage {
                get {
                    try {
                        // The web page address is a plain string, separate from PersonalHomePage
                        // and from the business home page column.
                        return ((string)(this[this.tableContactItem.WebPageColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.WebPageColumn] = value;
                }
            }
            
            public string YomiCompanyName {
                get {
                    try {
                        // The three Yomi columns are stored separately, and nothing here derives
                        // them from other name columns.
                        return ((string)(this[this.tableContactItem.YomiCompanyNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.YomiCompanyNameColumn] = value;
                }
            }
            
            public string YomiFirstName {
                get {
                    try {
                        // Returns the stored Yomi first name, or throws StrongTypingException for
                        // a DBNull cell.
                        return ((string)(this[this.tableContactItem.YomiFirstNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.YomiFirstNameColumn] = value;
                }
            }
            
            public string YomiLastName {
                get {
                    try {
                        // The same accessor shape as the other two Yomi fields.
                        return ((string)(this[this.tableContactItem.YomiLastNameColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.YomiLastNameColumn] = value;
                }
            }
            
            public string LastFirstNoSpaceAndSuffix {
                get {
                    try {
                        // This composite name is a stored column of its own. Writing LastName or
                        // Suffix does not rebuild it.
                        return ((string)(this[this.tableContactItem.LastFirstNoSpaceAndSuffixColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.LastFirstNoSpaceAndSuffixColumn] = value;
                }
            }
            
            public string IMAddress {
                get {
                    try {
                        // The instant-messaging address is an unchecked string column.
                        return ((string)(this[this.tableContactItem.IMAddressColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.IMAddressColumn] = value;
                }
            }
            
            public string StoreId {
                get {
                    try {
                        // As with the other string properties, a missing store id throws instead
                        // of returning null. Callers that may meet rows without one should check
                        // the cell for DBNull first.
                        return ((string)(this[this.tableContactItem.StoreIdColumn]));
                    }
                    catch (System.InvalidCastException e) {
                        throw new System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // The id is stored exactly as given. The setter does not check that it refers
                    // to anything.
                    this[this.tableContactItem.StoreIdColumn] = value;
                }
            }
            
            /// <summary>
            /// IsNull on DataRow compares the cell with DBNull.Value, so this returns true only for
            /// a cleared cell. It does not raise the StrongTypingException a typed cast would,
            /// which makes it the check to run before reading this column as a typed value.
            /// </summary>
            public bool IsClassNull() {
                return this.IsNull(this.tableContactItem.ClassColumn);
            }
            
            public void SetClassNull() {
                // System.Convert.DBNull is the same object as DBNull.Value, so IsClassNull returns
                // true after this call. If the column has AllowDBNull set to false, the write is
                // rejected with NoNullAllowedException.
                this[this.tableContactItem.ClassColumn] = System.Convert.DBNull;
            }
            
            public bool IsBillingInformationNull() {
                // Typical use is to call this first and read the cell only when it returns false.
                // A true result means the cell holds DBNull.
                return this.IsNull(this.tableContactItem.BillingInformationColumn);
            }
            
            public void SetBillingInformationNull() {
                // Clearing is an ordinary write: ColumnChanging and ColumnChanged fire, and
                // outside an edit an Unchanged row becomes Modified, so RowState reports the
                // change.
                this[this.tableContactItem.BillingInformationColumn] = System.Convert.DBNull;
            }
            
            public bool IsBodyNull() {
                // Returns false whenever the cell holds any object other than DBNull.Value.
                return this.IsNull(this.tableContactItem.BodyColumn);
            }
            
            public void SetBodyNull() {
                // Calling this twice is harmless. The second call writes DBNull again, and
                // IsBodyNull stays true.
                this[this.tableContactItem.BodyColumn] = System.Convert.DBNull;
            }
            
            public bool IsCategoriesNull() {
                // The check reads the default row version, so inside an open edit it reports on
                // the proposed value.
                return this.IsNull(this.tableContactItem.CategoriesColumn);
            }
            
            public void SetCategoriesNull() {
                // Inside an open edit, this clears only the proposed value until EndEdit commits
                // it.
                this[this.tableContactItem.CategoriesColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompaniesNull() {
                return this.IsNull(this.tableContactItem.CompaniesColumn);
            }
            
            public void SetCompaniesNull() {
                this[this.tableContactItem.CompaniesColumn] = System.Convert.DBNull;
            }
            
            public bool IsConversationIndexNull() {
                // IsNull does not depend on the column's data type, so the same test works for a
                // non-text column such as a conversation index.
                return this.IsNull(this.tableContactItem.ConversationIndexColumn);
            }
            
            public void SetConversationIndexNull() {
                // DBNull is stored whatever the column's type, unless the column forbids nulls.
                this[this.tableContactItem.ConversationIndexColumn] = System.Convert.DBNull;
            }
            
            public bool IsConversationTopicNull() {
                return this.IsNull(this.tableContactItem.ConversationTopicColumn);
            }
            
            public void SetConversationTopicNull() {
                this[this.tableContactItem.ConversationTopicColumn] = System.Convert.DBNull;
            }
            
            public bool IsCreationTimeNull() {
                // For a time column, this is the way to tell "no time stored" apart from any real
                // date value, because the check never casts the cell.
                return this.IsNull(this.tableContactItem.CreationTimeColumn);
            }
            
            public void SetCreationTimeNull() {
                // Clearing the creation time leaves LastModificationTime and every other column
                // unchanged.
                this[this.tableContactItem.CreationTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsImportanceNull() {
                // Returns true only for DBNull. A stored numeric or enumerated importance of zero
                // still counts as a value.
                return this.IsNull(this.tableContactItem.ImportanceColumn);
            }
            
            public void SetImportanceNull() {
                this[this.tableContactItem.ImportanceColumn] = System.Convert.DBNull;
            }
            
            public bool IsLastModificationTimeNull() {
                return this.IsNull(this.tableContactItem.LastModificationTimeColumn);
            }
            
            public void SetLastModificationTimeNull() {
                // Like every SetXNull method here, this writes through the indexer and does not
                // touch other columns.
                this[this.tableContactItem.LastModificationTimeColumn] = System.Convert.DBNull;
            }
            
            public bool IsMessageClassNull() {
                return this.IsNull(this.tableContactItem.MessageClassColumn);
            }
            
            public void SetMessageClassNull() {
                this[this.tableContactItem.MessageClassColumn] = System.Convert.DBNull;
            }
            
            public bool IsMileageNull() {
                // Same DBNull test, applied to the mileage column.
                return this.IsNull(this.tableContactItem.MileageColumn);
            }
            
            public void SetMileageNull() {
                this[this.tableContactItem.MileageColumn] = System.Convert.DBNull;
            }
            
            public bool IsNoAgingNull() {
                // Reports whether the no-aging cell holds DBNull, not whether its stored value is
                // true or false.
                return this.IsNull(this.tableContactItem.NoAgingColumn);
            }
            
            public void SetNoAgingNull() {
                // After this call the cell has no value at all, which is different from storing
                // false.
                this[this.tableContactItem.NoAgingColumn] = System.Convert.DBNull;
            }
            
            public bool IsOutlookInternalVersionNull() {
                // Tests the internal version column for DBNull.
                return this.IsNull(this.tableContactItem.OutlookInternalVersionColumn);
            }
            
            public void SetOutlookInternalVersionNull() {
                this[this.tableContactItem.OutlookInternalVersionColumn] = System.Convert.DBNull;
            }
            
            public bool IsOutlookVersionNull() {
                // Tests the version column separately from the internal version column above.
                // Either can be null alone.
                return this.IsNull(this.tableContactItem.OutlookVersionColumn);
            }
            
            public void SetOutlookVersionNull() {
                this[this.tableContactItem.OutlookVersionColumn] = System.Convert.DBNull;
            }
            
            public bool IsSavedNull() {
                // A true result means no saved flag is stored at all, not that the flag is false.
                return this.IsNull(this.tableContactItem.SavedColumn);
            }
            
            public void SetSavedNull() {
                this[this.tableContactItem.SavedColumn] = System.Convert.DBNull;
            }
            
            public bool IsSensitivityNull() {
                // Same pattern: true only for a DBNull cell.
                return this.IsNull(this.tableContactItem.SensitivityColumn);
            }
            
            public void SetSensitivityNull() {
                this[this.tableContactItem.SensitivityColumn] = System.Convert.DBNull;
            }
            
            public bool IsSizeNull() {
                // Distinguishes "no size stored" from a stored size of 0, which returns false
                // here.
                return this.IsNull(this.tableContactItem.SizeColumn);
            }
            
            public void SetSizeNull() {
                // Clears the size. A stored 0 would need an ordinary write instead.
                this[this.tableContactItem.SizeColumn] = System.Convert.DBNull;
            }
            
            public bool IsSubjectNull() {
                // Checks the subject cell without casting it, so it is safe to call before any
                // typed string read of that column.
                return this.IsNull(this.tableContactItem.SubjectColumn);
            }
            
            public void SetSubjectNull() {
                // Sets the subject to DBNull. That is different from storing a string, which would
                // make IsSubjectNull return false.
                this[this.tableContactItem.SubjectColumn] = System.Convert.DBNull;
            }
            
            public bool IsUnReadNull() {
                // True means the read/unread flag is absent, not that the item is read.
                return this.IsNull(this.tableContactItem.UnReadColumn);
            }
            
            public void SetUnReadNull() {
                this[this.tableContactItem.UnReadColumn] = System.Convert.DBNull;
            }
            
            public bool IsAccountNull() {
                // Same DBNull test, applied to the account column.
                return this.IsNull(this.tableContactItem.AccountColumn);
            }
            
            public void SetAccountNull() {
                this[this.tableContactItem.AccountColumn] = System.Convert.DBNull;
            }
            
            public bool IsAnniversaryNull() {
                // A date column can be tested here without a DateTime cast, so this is the way to
                // detect a missing anniversary.
                return this.IsNull(this.tableContactItem.AnniversaryColumn);
            }
            
            public void SetAnniversaryNull() {
                this[this.tableContactItem.AnniversaryColumn] = System.Convert.DBNull;
            }
            
            public bool IsAssistantNameNull() {
                return this.IsNull(this.tableContactItem.AssistantNameColumn);
            }
            
            public void SetAssistantNameNull() {
                this[this.tableContactItem.AssistantNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsAssistantTelephoneNumberNull() {
                return this.IsNull(this.tableContactItem.AssistantTelephoneNumberColumn);
            }
            
            public void SetAssistantTelephoneNumberNull() {
                this[this.tableContactItem.AssistantTelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsBirthdayNull() {
                // As with the anniversary, tests for no stored birthday without touching the
                // cell's typed value.
                return this.IsNull(this.tableContactItem.BirthdayColumn);
            }
            
            public void SetBirthdayNull() {
                this[this.tableContactItem.BirthdayColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusiness2TelephoneNumberNull() {
                return this.IsNull(this.tableContactItem.Business2TelephoneNumberColumn);
            }
            
            public void SetBusiness2TelephoneNumberNull() {
                this[this.tableContactItem.Business2TelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressNull() {
                // The full business address and each part below have their own null checks. A null
                // full address says nothing about the city or street cells.
                return this.IsNull(this.tableContactItem.BusinessAddressColumn);
            }
            
            public void SetBusinessAddressNull() {
                // Clears only the full business address column. BusinessAddressCity and the other
                // parts keep their values.
                this[this.tableContactItem.BusinessAddressColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressCityNull() {
                // Tests only the city cell and does not consult the full business address.
                return this.IsNull(this.tableContactItem.BusinessAddressCityColumn);
            }
            
            public void SetBusinessAddressCityNull() {
                this[this.tableContactItem.BusinessAddressCityColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressCountryNull() {
                return this.IsNull(this.tableContactItem.BusinessAddressCountryColumn);
            }
            
            public void SetBusinessAddressCountryNull() {
                this[this.tableContactItem.BusinessAddressCountryColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressPostalCodeNull() {
                return this.IsNull(this.tableContactItem.BusinessAddressPostalCodeColumn);
            }
            
            public void SetBusinessAddressPostalCodeNull() {
                this[this.tableContactItem.BusinessAddressPostalCodeColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressPostOfficeBoxNull() {
                return this.IsNull(this.tableContactItem.BusinessAddressPostOfficeBoxColumn);
            }
            
            public void SetBusinessAddressPostOfficeBoxNull() {
                this[this.tableContactItem.BusinessAddressPostOfficeBoxColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressStateNull() {
                return this.IsNull(this.tableContactItem.BusinessAddressStateColumn);
            }
            
            public void SetBusinessAddressStateNull() {
                this[this.tableContactItem.BusinessAddressStateColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessAddressStreetNull() {
                // Returns true when the business street cell holds DBNull, independent of the
                // other address parts.
                return this.IsNull(this.tableContactItem.BusinessAddressStreetColumn);
            }
            
            public void SetBusinessAddressStreetNull() {
                this[this.tableContactItem.BusinessAddressStreetColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessFaxNumberNull() {
                return this.IsNull(this.tableContactItem.BusinessFaxNumberColumn);
            }
            
            public void SetBusinessFaxNumberNull() {
                this[this.tableContactItem.BusinessFaxNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessHomePageNull() {
                return this.IsNull(this.tableContactItem.BusinessHomePageColumn);
            }
            
            public void SetBusinessHomePageNull() {
                this[this.tableContactItem.BusinessHomePageColumn] = System.Convert.DBNull;
            }
            
            public bool IsBusinessTelephoneNumberNull() {
                // Each telephone column has its own check. Business2TelephoneNumber and this one
                // can be null independently.
                return this.IsNull(this.tableContactItem.BusinessTelephoneNumberColumn);
            }
            
            public void SetBusinessTelephoneNumberNull() {
                this[this.tableContactItem.BusinessTelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsCallbackTelephoneNumberNull() {
                return this.IsNull(this.tableContactItem.CallbackTelephoneNumberColumn);
            }
            
            public void SetCallbackTelephoneNumberNull() {
                this[this.tableContactItem.CallbackTelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsCarTelephoneNumberNull() {
                return this.IsNull(this.tableContactItem.CarTelephoneNumberColumn);
            }
            
            public void SetCarTelephoneNumberNull() {
                this[this.tableContactItem.CarTelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsChildrenNull() {
                return this.IsNull(this.tableContactItem.ChildrenColumn);
            }
            
            public void SetChildrenNull() {
                this[this.tableContactItem.ChildrenColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompanyAndFullNameNull() {
                // The combined company and full name is a stored column. A value here does not
                // imply that CompanyName is filled, nor the other way round.
                return this.IsNull(this.tableContactItem.CompanyAndFullNameColumn);
            }
            
            public void SetCompanyAndFullNameNull() {
                this[this.tableContactItem.CompanyAndFullNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompanyLastFirstNoSpaceNull() {
                // The two company-last-first columns (no space and space only) are checked
                // separately.
                return this.IsNull(this.tableContactItem.CompanyLastFirstNoSpaceColumn);
            }
            
            public void SetCompanyLastFirstNoSpaceNull() {
                this[this.tableContactItem.CompanyLastFirstNoSpaceColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompanyLastFirstSpaceOnlyNull() {
                return this.IsNull(this.tableContactItem.CompanyLastFirstSpaceOnlyColumn);
            }
            
            public void SetCompanyLastFirstSpaceOnlyNull() {
                this[this.tableContactItem.CompanyLastFirstSpaceOnlyColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompanyMainTelephoneNumberNull() {
                return this.IsNull(this.tableContactItem.CompanyMainTelephoneNumberColumn);
            }
            
            public void SetCompanyMainTelephoneNumberNull() {
                this[this.tableContactItem.CompanyMainTelephoneNumberColumn] = System.Convert.DBNull;
            }
            
            public bool IsCompanyNameNull() {
                // Tests the company name cell alone. Composite name columns are not consulted.
                return this.IsNull(this.tableContactItem.CompanyNameColumn);
            }
            
            public void SetCompanyNameNull() {
                this[this.tableContactItem.CompanyNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsComputerNetworkNameNull() {
                return this.IsNull(this.tableContactItem.ComputerNetworkNameColumn);
            }
            
            public void SetComputerNetworkNameNull() {
                this[this.tableContactItem.ComputerNetworkNameColumn] = System.Convert.DBNull;
            }
            
            public bool IsCustomerIDNull() {
                return this.IsNull(this.tableContactItem.CustomerIDColumn);
            }
            
            public void SetCustomerIDNull() {
                this[this.tableContactItem.CustomerIDColumn] = System.Convert.DBNull;
            }
            
            public bool IsDepartmentNull() {
                return this.IsNull(this.tableContactItem.DepartmentColumn);
            }
            
            public void SetDepartmentNull() {
                this[this.tableContactItem.DepartmentColumn] = System.Convert.DBNull;
            }
            
            public bool IsEmail1AddressNull() {
                // A true result means no first e-mail address is stored. The address type below
                // can still hold a value.
                return this.IsNull(this.tableContactItem.Email1AddressColumn);
            }
            
            public void SetEmail1AddressNull() {
                this[this.tableContactItem.Email1AddressColumn] = System.Convert.DBNull;
            }
            
            public bool IsEmail1AddressTypeNull() {
                // Tests the address type cell on its own, independent of IsEmail1AddressNull.
                return this.IsNull(this.tableContactItem.Email1AddressTypeColumn);
            }
            
            public void SetEmail1AddressTypeNull() {
                // Clears the address type only. Email1Address is left as it was, so clearing both
                // takes two calls.
                this[this.tableContactItem.Email1AddressTypeColumn] = System.Convert.DBNull;
            }
        }
    }
}
