/*
 * Holds the typed table of contact rows inside the OutlookSchema DataSet. Internal accessors
 * return cached DataColumn objects, and an indexer and enumerator expose the table's rows. Four
 * synchronized events let callers subscribe to row change and delete notifications. Rows come in
 * two ways: one AddContactItemRow overload attaches a row the caller has already built, and the
 * other takes a long list of typed arguments, writes them by position into a fresh row from
 * NewRow, and then attaches it. Clone and CreateInstance work together so that a copy of the table
 * is again a ContactItemDataTable before its own setup runs.
 */
namespace OutlookLibraries {
    using System;
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class OutlookSchema : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class ContactItemDataTable : global::System.Data.DataTable, global::System.Collections.IEnumerable {
            
            /// <summary>
            /// Returns the DataColumn kept in a field instead of looking one up by name in Columns.
            /// A caller can pass the result straight to a row's indexer, with no string search and
            /// no dependence on the column's ColumnName. The getter does nothing but read the field
            /// and returns whatever the field holds. Being internal, it is reachable only from
            /// inside the assembly.
            /// </summary>
            internal global::System.Data.DataColumn BusinessHomePageColumn {
                get {
                    return this.columnBusinessHomePage;
                }
            }
            
            /// <summary>
            /// Every getter from here down to StoreIdColumn follows the same pattern: one field
            /// read, with no validation and no lookup. A column taken from this table belongs to
            /// this instance only. Passing it to the indexer of a row that lives in another table
            /// instance, such as a clone, makes DataRow throw ArgumentException, because the column
            /// is not part of that row's table.
            /// </summary>
            internal global::System.Data.DataColumn BusinessTelephoneNumberColumn {
                get {
                    return this.columnBusinessTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn CallbackTelephoneNumberColumn {
                get {
                    return this.columnCallbackTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn CarTelephoneNumberColumn {
                get {
                    return this.columnCarTelephoneNumber;
                }
            }
            
            /// <summary>
            /// AddContactItemRow receives the Children value as a string and writes it into this
            /// column unchanged.
            /// </summary>
            internal global::System.Data.DataColumn ChildrenColumn {
                get {
                    return this.columnChildren;
                }
            }
            
            /// <summary>
            /// AddContactItemRow takes this value and the two CompanyLastFirst values below as
            /// separate string arguments. They sit apart from CompanyName and FullName, and the
            /// shown code stores each one exactly as given rather than building it from other
            /// arguments. Keeping them consistent with the name columns is therefore up to whoever
            /// supplies the arguments.
            /// </summary>
            internal global::System.Data.DataColumn CompanyAndFullNameColumn {
                get {
                    return this.columnCompanyAndFullName;
                }
            }
            
            internal global::System.Data.DataColumn CompanyLastFirstNoSpaceColumn {
                get {
                    return this.columnCompanyLastFirstNoSpace;
                }
            }
            
            internal global::System.Data.DataColumn CompanyLastFirstSpaceOnlyColumn {
                get {
                    return this.columnCompanyLastFirstSpaceOnly;
                }
            }
            
            internal global::System.Data.DataColumn CompanyMainTelephoneNumberColumn {
                get {
                    return this.columnCompanyMainTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn CompanyNameColumn {
                get {
                    return this.columnCompanyName;
                }
            }
            
            internal global::System.Data.DataColumn ComputerNetworkNameColumn {
                get {
                    return this.columnComputerNetworkName;
                }
            }
            
            internal global::System.Data.DataColumn CustomerIDColumn {
                get {
                    return this.columnCustomerID;
                }
            }
            
            internal global::System.Data.DataColumn DepartmentColumn {
                get {
                    return this.columnDepartment;
                }
            }
            
            /// <summary>
            /// Email1, Email2 and Email3 each have four parallel columns: Address, AddressType,
            /// DisplayName and EntryID. All twelve matching AddContactItemRow arguments are strings
            /// listed in this same order. A slip that moves one of them puts its value into a
            /// neighbouring column of the same type, and no conversion error will flag it.
            /// </summary>
            internal global::System.Data.DataColumn Email1AddressColumn {
                get {
                    return this.columnEmail1Address;
                }
            }
            
            internal global::System.Data.DataColumn Email1AddressTypeColumn {
                get {
                    return this.columnEmail1AddressType;
                }
            }
            
            internal global::System.Data.DataColumn Email1DisplayNameColumn {
                get {
                    return this.columnEmail1DisplayName;
                }
            }
            
            /// <summary>
            /// The EntryID of each email slot is stored as an ordinary string. Nothing in this
            /// table ties it to the Address or DisplayName of the same slot, so the three values
            /// can disagree.
            /// </summary>
            internal global::System.Data.DataColumn Email1EntryIDColumn {
                get {
                    return this.columnEmail1EntryID;
                }
            }
            
            internal global::System.Data.DataColumn Email2AddressColumn {
                get {
                    return this.columnEmail2Address;
                }
            }
            
            internal global::System.Data.DataColumn Email2AddressTypeColumn {
                get {
                    return this.columnEmail2AddressType;
                }
            }
            
            internal global::System.Data.DataColumn Email2DisplayNameColumn {
                get {
                    return this.columnEmail2DisplayName;
                }
            }
            
            internal global::System.Data.DataColumn Email2EntryIDColumn {
                get {
                    return this.columnEmail2EntryID;
                }
            }
            
            internal global::System.Data.DataColumn Email3AddressColumn {
                get {
                    return this.columnEmail3Address;
                }
            }
            
            internal global::System.Data.DataColumn Email3AddressTypeColumn {
                get {
                    return this.columnEmail3AddressType;
                }
            }
            
            internal global::System.Data.DataColumn Email3DisplayNameColumn {
                get {
                    return this.columnEmail3DisplayName;
                }
            }
            
            internal global::System.Data.DataColumn Email3EntryIDColumn {
                get {
                    return this.columnEmail3EntryID;
                }
            }
            
            /// <summary>
            /// FileAs, FirstName, FullName and FullNameAndCompany are independent string arguments
            /// to AddContactItemRow. The shown code doesn't compute any of them from the others.
            /// </summary>
            internal global::System.Data.DataColumn FileAsColumn {
                get {
                    return this.columnFileAs;
                }
            }
            
            internal global::System.Data.DataColumn FirstNameColumn {
                get {
                    return this.columnFirstName;
                }
            }
            
            internal global::System.Data.DataColumn FTPSiteColumn {
                get {
                    return this.columnFTPSite;
                }
            }
            
            internal global::System.Data.DataColumn FullNameColumn {
                get {
                    return this.columnFullName;
                }
            }
            
            internal global::System.Data.DataColumn FullNameAndCompanyColumn {
                get {
                    return this.columnFullNameAndCompany;
                }
            }
            
            /// <summary>
            /// The Gender argument of AddContactItemRow is an int, so this column receives a boxed
            /// Int32 through ItemArray. If the column's DataType is something else, the assignment
            /// has to convert the value and throws ArgumentException when it can't.
            /// </summary>
            internal global::System.Data.DataColumn GenderColumn {
                get {
                    return this.columnGender;
                }
            }
            
            internal global::System.Data.DataColumn GovernmentIDNumberColumn {
                get {
                    return this.columnGovernmentIDNumber;
                }
            }
            
            internal global::System.Data.DataColumn HobbyColumn {
                get {
                    return this.columnHobby;
                }
            }
            
            internal global::System.Data.DataColumn Home2TelephoneNumberColumn {
                get {
                    return this.columnHome2TelephoneNumber;
                }
            }
            
            /// <summary>
            /// HomeAddress is passed separately from the six part columns that follow it: City,
            /// Country, PostalCode, PostOfficeBox, State and Street. The same seven-column layout
            /// appears again for the mailing and other address groups, and AddContactItemRow writes
            /// each value as given.
            /// </summary>
            internal global::System.Data.DataColumn HomeAddressColumn {
                get {
                    return this.columnHomeAddress;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressCityColumn {
                get {
                    return this.columnHomeAddressCity;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressCountryColumn {
                get {
                    return this.columnHomeAddressCountry;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressPostalCodeColumn {
                get {
                    return this.columnHomeAddressPostalCode;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressPostOfficeBoxColumn {
                get {
                    return this.columnHomeAddressPostOfficeBox;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressStateColumn {
                get {
                    return this.columnHomeAddressState;
                }
            }
            
            internal global::System.Data.DataColumn HomeAddressStreetColumn {
                get {
                    return this.columnHomeAddressStreet;
                }
            }
            
            internal global::System.Data.DataColumn HomeFaxNumberColumn {
                get {
                    return this.columnHomeFaxNumber;
                }
            }
            
            internal global::System.Data.DataColumn HomeTelephoneNumberColumn {
                get {
                    return this.columnHomeTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn InitialsColumn {
                get {
                    return this.columnInitials;
                }
            }
            
            internal global::System.Data.DataColumn InternetFreeBusyAddressColumn {
                get {
                    return this.columnInternetFreeBusyAddress;
                }
            }
            
            internal global::System.Data.DataColumn ISDNNumberColumn {
                get {
                    return this.columnISDNNumber;
                }
            }
            
            internal global::System.Data.DataColumn JobTitleColumn {
                get {
                    return this.columnJobTitle;
                }
            }
            
            /// <summary>
            /// Journal is one of three columns reached through these accessors whose
            /// AddContactItemRow argument isn't a string; the others are Gender and
            /// SelectedMailingAddress. Here the argument is a bool, so a caller can't leave it
            /// unset in that overload.
            /// </summary>
            internal global::System.Data.DataColumn JournalColumn {
                get {
                    return this.columnJournal;
                }
            }
            
            internal global::System.Data.DataColumn LanguageColumn {
                get {
                    return this.columnLanguage;
                }
            }
            
            internal global::System.Data.DataColumn LastFirstAndSuffixColumn {
                get {
                    return this.columnLastFirstAndSuffix;
                }
            }
            
            internal global::System.Data.DataColumn LastFirstNoSpaceColumn {
                get {
                    return this.columnLastFirstNoSpace;
                }
            }
            
            internal global::System.Data.DataColumn LastFirstNoSpaceCompanyColumn {
                get {
                    return this.columnLastFirstNoSpaceCompany;
                }
            }
            
            internal global::System.Data.DataColumn LastFirstSpaceOnlyColumn {
                get {
                    return this.columnLastFirstSpaceOnly;
                }
            }
            
            internal global::System.Data.DataColumn LastFirstSpaceOnlyCompanyColumn {
                get {
                    return this.columnLastFirstSpaceOnlyCompany;
                }
            }
            
            internal global::System.Data.DataColumn LastNameColumn {
                get {
                    return this.columnLastName;
                }
            }
            
            internal global::System.Data.DataColumn LastNameAndFirstNameColumn {
                get {
                    return this.columnLastNameAndFirstName;
                }
            }
            
            /// <summary>
            /// The mailing address group mirrors the home group: one whole-address string followed
            /// by its part columns. Their arguments in AddContactItemRow run MailingAddress, City,
            /// Country, PostalCode, PostOfficeBox, State, Street, and swapping any two of them goes
            /// undetected because all are strings.
            /// </summary>
            internal global::System.Data.DataColumn MailingAddressColumn {
                get {
                    return this.columnMailingAddress;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressCityColumn {
                get {
                    return this.columnMailingAddressCity;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressCountryColumn {
                get {
                    return this.columnMailingAddressCountry;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressPostalCodeColumn {
                get {
                    return this.columnMailingAddressPostalCode;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressPostOfficeBoxColumn {
                get {
                    return this.columnMailingAddressPostOfficeBox;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressStateColumn {
                get {
                    return this.columnMailingAddressState;
                }
            }
            
            internal global::System.Data.DataColumn MailingAddressStreetColumn {
                get {
                    return this.columnMailingAddressStreet;
                }
            }
            
            internal global::System.Data.DataColumn ManagerNameColumn {
                get {
                    return this.columnManagerName;
                }
            }
            
            internal global::System.Data.DataColumn MiddleNameColumn {
                get {
                    return this.columnMiddleName;
                }
            }
            
            internal global::System.Data.DataColumn MobileTelephoneNumberColumn {
                get {
                    return this.columnMobileTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn NetMeetingAliasColumn {
                get {
                    return this.columnNetMeetingAlias;
                }
            }
            
            internal global::System.Data.DataColumn NetMeetingServerColumn {
                get {
                    return this.columnNetMeetingServer;
                }
            }
            
            internal global::System.Data.DataColumn NickNameColumn {
                get {
                    return this.columnNickName;
                }
            }
            
            internal global::System.Data.DataColumn OfficeLocationColumn {
                get {
                    return this.columnOfficeLocation;
                }
            }
            
            internal global::System.Data.DataColumn OrganizationalIDNumberColumn {
                get {
                    return this.columnOrganizationalIDNumber;
                }
            }
            
            /// <summary>
            /// The other address group completes the three parallel address sets. It uses the same
            /// seven-column order as the home and mailing groups, both in these accessors and in
            /// the AddContactItemRow argument list.
            /// </summary>
            internal global::System.Data.DataColumn OtherAddressColumn {
                get {
                    return this.columnOtherAddress;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressCityColumn {
                get {
                    return this.columnOtherAddressCity;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressCountryColumn {
                get {
                    return this.columnOtherAddressCountry;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressPostalCodeColumn {
                get {
                    return this.columnOtherAddressPostalCode;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressPostOfficeBoxColumn {
                get {
                    return this.columnOtherAddressPostOfficeBox;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressStateColumn {
                get {
                    return this.columnOtherAddressState;
                }
            }
            
            internal global::System.Data.DataColumn OtherAddressStreetColumn {
                get {
                    return this.columnOtherAddressStreet;
                }
            }
            
            internal global::System.Data.DataColumn OtherFaxNumberColumn {
                get {
                    return this.columnOtherFaxNumber;
                }
            }
            
            internal global::System.Data.DataColumn OtherTelephoneNumberColumn {
                get {
                    return this.columnOtherTelephoneNumber;
                }
            }

            internal global::System.Data.DataColumn PagerNumberColumn {
                get {
                    return this.columnPagerNumber;
                }
            }
            
            internal global::System.Data.DataColumn PersonalHomePageColumn {
                get {
                    return this.columnPersonalHomePage;
                }
            }
            
            internal global::System.Data.DataColumn PrimaryTelephoneNumberColumn {
                get {
                    return this.columnPrimaryTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn ProfessionColumn {
                get {
                    return this.columnProfession;
                }
            }
            
            internal global::System.Data.DataColumn RadioTelephoneNumberColumn {
                get {
                    return this.columnRadioTelephoneNumber;
                }
            }
            
            internal global::System.Data.DataColumn ReferredByColumn {
                get {
                    return this.columnReferredBy;
                }
            }
            
            /// <summary>
            /// The matching AddContactItemRow argument is an int, not a string. The column
            /// therefore gets a boxed Int32 rather than an address text, even though it sits among
            /// the address and contact columns.
            /// </summary>
            internal global::System.Data.DataColumn SelectedMailingAddressColumn {
                get {
                    return this.columnSelectedMailingAddress;
                }
            }
            
            internal global::System.Data.DataColumn SpouseColumn {
                get {
                    return this.columnSpouse;
                }
            }
            
            internal global::System.Data.DataColumn SuffixColumn {
                get {
                    return this.columnSuffix;
                }
            }
            
            internal global::System.Data.DataColumn TelexNumberColumn {
                get {
                    return this.columnTelexNumber;
                }
            }
            
            internal global::System.Data.DataColumn TitleColumn {
                get {
                    return this.columnTitle;
                }
            }
            
            internal global::System.Data.DataColumn TTYTDDTelephoneNumberColumn {
                get {
                    return this.columnTTYTDDTelephoneNumber;
                }
            }
            
            /// <summary>
            /// User1 through User4 are four free string columns. AddContactItemRow writes them by
            /// position in that order, so reordering the arguments moves the text between columns
            /// without any error.
            /// </summary>
            internal global::System.Data.DataColumn User1Column {
                get {
                    return this.columnUser1;
                }
            }
            
            internal global::System.Data.DataColumn User2Column {
                get {
                    return this.columnUser2;
                }
            }
            
            internal global::System.Data.DataColumn User3Column {
                get {
                    return this.columnUser3;
                }
            }
            
            internal global::System.Data.DataColumn User4Column {
                get {
                    return this.columnUser4;
                }
            }
            
            /// <summary>
            /// UserCertificate arrives as a string in AddContactItemRow and is stored as that
            /// string. No parsing or checking happens in this table.
            /// </summary>
            internal global::System.Data.DataColumn UserCertificateColumn {
                get {
                    return this.columnUserCertificate;
                }
            }
            
            internal global::System.Data.DataColumn WebPageColumn {
                get {
                    return this.columnWebPage;
                }
            }
            
            /// <summary>
            /// The three Yomi columns come near the end of the AddContactItemRow argument list,
            /// directly after WebPage. They are not placed beside CompanyName, FirstName and
            /// LastName, so building the arguments by grouping related fields will misplace them.
            /// </summary>
            internal global::System.Data.DataColumn YomiCompanyNameColumn {
                get {
                    return this.columnYomiCompanyName;
                }
            }
            
            internal global::System.Data.DataColumn YomiFirstNameColumn {
                get {
                    return this.columnYomiFirstName;
                }
            }
            
            internal global::System.Data.DataColumn YomiLastNameColumn {
                get {
                    return this.columnYomiLastName;
                }
            }
            
            /// <summary>
            /// LastFirstNoSpaceAndSuffix is placed after the Yomi columns in the argument order,
            /// not next to the other LastFirst variants. Code that fills the ItemArray must follow
            /// the positional order of AddContactItemRow rather than grouping by name.
            /// </summary>
            internal global::System.Data.DataColumn LastFirstNoSpaceAndSuffixColumn {
                get {
                    return this.columnLastFirstNoSpaceAndSuffix;
                }
            }
            
            internal global::System.Data.DataColumn IMAddressColumn {
                get {
                    return this.columnIMAddress;
                }
            }
            
            /// <summary>
            /// StoreId is the last value written into the ItemArray by AddContactItemRow, so it
            /// takes the final position of that array.
            /// </summary>
            internal global::System.Data.DataColumn StoreIdColumn {
                get {
                    return this.columnStoreId;
                }
            }
            
            /// <summary>
            /// Gives typed positional access to rows. For example, table[0] is the first row in
            /// Rows, already cast to ContactItemRow.
            /// </summary>
            public ContactItemRow this[int index] {
                get {
                    // Rows[index] throws IndexOutOfRangeException when index is negative or not
                    // below Rows.Count; for example, index 3 fails on a table of three rows. The
                    // cast throws InvalidCastException for any row that isn't a ContactItemRow.
                    // Rows marked Deleted stay in Rows until changes are accepted, so a valid
                    // index can still return a row whose current values can't be read.
                    return ((ContactItemRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// Each of the four events keeps its handlers in a separate field, so subscribing to
            /// one never affects the other three. The accessors only add and remove handlers;
            /// nothing in them raises the event.
            /// </summary>
            public event ContactItemRowChangeEventHandler ContactItemRowChanged {
                // MethodImplOptions.Synchronized on an instance accessor locks on this table
                // object for the duration of the call. Concurrent add and remove calls are
                // therefore serialized, but any other code that locks on the same table instance
                // competes for that lock.
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                add {
                    this.ac += value;
                }
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                remove {
                    this.ac -= value;
                }
            }
            
            /// <summary>
            /// Declared exactly like ContactItemRowChanged, with its own synchronized add and
            /// remove. Handlers registered here are kept apart from those of the Changed, Deleted
            /// and Deleting events.
            /// </summary>
            public event ContactItemRowChangeEventHandler ContactItemRowChanging {
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                add {
                    this.ad += value;
                }
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                remove {
                    this.ad -= value;
                }
            }
            
            /// <summary>
            /// Follows the same synchronized add and remove pattern as the two events above. Its
            /// handler storage is separate, so subscribing here does not subscribe to
            /// ContactItemRowDeleting.
            /// </summary>
            public event ContactItemRowChangeEventHandler ContactItemRowDeleted {
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                add {
                    this.ae += value;
                }
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                remove {
                    this.ae -= value;
                }
            }
            
            /// <summary>
            /// The last of the four events, built the same way. Removing a handler from it leaves
            /// any subscription of the same delegate to the other three events untouched.
            /// </summary>
            public event ContactItemRowChangeEventHandler ContactItemRowDeleting {
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                add {
                    this.af += value;
                }
                [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
                remove {
                    this.af -= value;
                }
            }
            
            /// <summary>
            /// Attaches a row the caller built earlier, typically one obtained from this table's
            /// NewRow and filled in afterwards.
            /// </summary>
            public void AddContactItemRow(ContactItemRow row) {
                // DataRowCollection.Add throws ArgumentNullException for null. It throws
                // ArgumentException if the row already belongs to this or another table. A unique
                // or not-null constraint broken by the row's values also makes it throw, and in
                // every such case the row is not added.
                this.Rows.Add(row);
            }

            /// <summary>
            /// Creates, fills and attaches a row in one call and returns the attached row. Every
            /// parameter is required. The DateTime, int and bool parameters can't carry null, so a
            /// row that needs DBNull in, say, Birthday must be given some value here and changed
            /// after it is added.
            /// </summary>
            public ContactItemRow AddContactItemRow(int Class, string BillingInformation, string Body, string Categories, string Companies, string ConversationIndex, string ConversationTopic, System.DateTime CreationTime, string EntryID, int Importance, System.DateTime LastModificationTime, string MessageClass, string Mileage, bool NoAging, int OutlookInternalVersion, string OutlookVersion, bool Saved, int Sensitivity, int Size, string Subject, bool UnRead, string Account, System.DateTime Anniversary, string AssistantName, string AssistantTelephoneNumber, System.DateTime Birthday, string Business2TelephoneNumber, string BusinessAddress, string BusinessAddressCity, string BusinessAddressCountry, string BusinessAddressPostalCode, string BusinessAddressPostOfficeBox, string BusinessAddressState, string BusinessAddressStreet, string BusinessFaxNumber, string BusinessHomePage, string BusinessTelephoneNumber, string CallbackTelephoneNumber, string CarTelephoneNumber, string Children, string CompanyAndFullName, string CompanyLastFirstNoSpace, string CompanyLastFirstSpaceOnly, string CompanyMainTelephoneNumber, string CompanyName, string ComputerNetworkName, string CustomerID, string Department, string Email1Address, string Email1AddressType, string Email1DisplayName, string Email1EntryID, string Email2Address, string Email2AddressType, string Email2DisplayName, string Email2EntryID, string Email3Address, string Email3AddressType, string Email3DisplayName, string Email3EntryID, string FileAs, string FirstName, string FTPSite, string FullName, string FullNameAndCompany, int Gender, string GovernmentIDNumber, string Hobby, string Home2TelephoneNumber, string HomeAddress, string HomeAddressCity, string HomeAddressCountry, string HomeAddressPostalCode, string HomeAddressPostOfficeBox, string HomeAddressState, string HomeAddressStreet, string HomeFaxNumber, string HomeTelephoneNumber, string Initials, string InternetFreeBusyAddress, string ISDNNumber, string JobTitle, bool Journal, string Language, string LastFirstAndSuffix, string LastFirstNoSpace, string LastFirstNoSpaceCompany, string LastFirstSpaceOnly, string LastFirstSpaceOnlyCompany, string LastName, string LastNameAndFirstName, string MailingAddress, string MailingAddressCity, string MailingAddressCountry, string MailingAddressPostalCode, string MailingAddressPostOfficeBox, string MailingAddressState, string MailingAddressStreet, string ManagerName, string MiddleName, string MobileTelephoneNumber, string NetMeetingAlias, string NetMeetingServer, string NickName, string OfficeLocation, string OrganizationalIDNumber, string OtherAddress, string OtherAddressCity, string OtherAddressCountry, string OtherAddressPostalCode, string OtherAddressPostOfficeBox, string OtherAddressState, string OtherAddressStreet, string OtherFaxNumber, string OtherTelephoneNumber, string PagerNumber, string PersonalHomePage, string PrimaryTelephoneNumber, string Profession, string RadioTelephoneNumber, string ReferredBy, int SelectedMailingAddress, string Spouse, string Suffix, string TelexNumber, string Title, string TTYTDDTelephoneNumber, string User1, string User2, string User3, string User4, string UserCertificate, string WebPage, string YomiCompanyName, string YomiFirstName, string YomiLastName, string LastFirstNoSpaceAndSuffix, string IMAddress, string StoreId) {
                // NewRow makes a detached row with this table's schema, and the cast assumes it
                // comes back as a ContactItemRow. The row stays outside Rows until the Add call
                // below. If filling the ItemArray throws, the table itself is left unchanged.
                ContactItemRow rowContactItemRow = ((ContactItemRow)(this.NewRow()));
                // ItemArray assigns element i of the array to the column at ordinal i. Class, the
                // first argument, goes into Columns[0]; the second, BillingInformation, into
                // Columns[1]; StoreId, the last, into the final slot. The array order must
                // therefore match the table's column order exactly. An array longer than the
                // column count throws ArgumentException, as does a value that can't convert to its
                // column's DataType.
                rowContactItemRow.ItemArray = new object[] {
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
                        Account,
                        Anniversary,
                        AssistantName,
                        AssistantTelephoneNumber,
                        Birthday,
                        Business2TelephoneNumber,
                        BusinessAddress,
                        BusinessAddressCity,
                        BusinessAddressCountry,
                        BusinessAddressPostalCode,
                        BusinessAddressPostOfficeBox,
                        BusinessAddressState,
                        BusinessAddressStreet,
                        BusinessFaxNumber,
                        BusinessHomePage,
                        BusinessTelephoneNumber,
                        CallbackTelephoneNumber,
                        CarTelephoneNumber,
                        Children,
                        CompanyAndFullName,
                        CompanyLastFirstNoSpace,
                        CompanyLastFirstSpaceOnly,
                        CompanyMainTelephoneNumber,
                        CompanyName,
                        ComputerNetworkName,
                        CustomerID,
                        Department,
                        Email1Address,
                        Email1AddressType,
                        Email1DisplayName,
                        Email1EntryID,
                        Email2Address,
                        Email2AddressType,
                        Email2DisplayName,
                        Email2EntryID,
                        Email3Address,
                        Email3AddressType,
                        Email3DisplayName,
                        Email3EntryID,
                        FileAs,
                        FirstName,
                        FTPSite,
                        FullName,
                        FullNameAndCompany,
                        Gender,
                        GovernmentIDNumber,
                        Hobby,
                        Home2TelephoneNumber,
                        HomeAddress,
                        HomeAddressCity,
                        HomeAddressCountry,
                        HomeAddressPostalCode,
                        HomeAddressPostOfficeBox,
                        HomeAddressState,
                        HomeAddressStreet,
                        HomeFaxNumber,
                        HomeTelephoneNumber,
                        Initials,
                        InternetFreeBusyAddress,
                        ISDNNumber,
                        JobTitle,
                        Journal,
                        Language,
                        LastFirstAndSuffix,
                        LastFirstNoSpace,
                        LastFirstNoSpaceCompany,
                        LastFirstSpaceOnly,
                        LastFirstSpaceOnlyCompany,
                        LastName,
                        LastNameAndFirstName,
                        MailingAddress,
                        MailingAddressCity,
                        MailingAddressCountry,
                        MailingAddressPostalCode,
                        MailingAddressPostOfficeBox,
                        MailingAddressState,
                        MailingAddressStreet,
                        ManagerName,
                        MiddleName,
                        MobileTelephoneNumber,
                        NetMeetingAlias,
                        NetMeetingServer,
                        NickName,
                        OfficeLocation,
                        OrganizationalIDNumber,
                        OtherAddress,
                        OtherAddressCity,
                        OtherAddressCountry,
                        OtherAddressPostalCode,
                        OtherAddressPostOfficeBox,
                        OtherAddressState,
                        OtherAddressStreet,
                        OtherFaxNumber,
                        OtherTelephoneNumber,
                        PagerNumber,
                        PersonalHomePage,
                        PrimaryTelephoneNumber,
                        Profession,
                        RadioTelephoneNumber,
                        ReferredBy,
                        SelectedMailingAddress,
                        Spouse,
                        Suffix,
                        TelexNumber,
                        Title,
                        TTYTDDTelephoneNumber,
                        User1,
                        User2,
                        User3,
                        User4,
                        UserCertificate,
                        WebPage,
                        YomiCompanyName,
                        YomiFirstName,
                        YomiLastName,
                        LastFirstNoSpaceAndSuffix,
                        IMAddress,
                        StoreId};
                // Attaching the row is the point where the table's constraints are checked against
                // the values just written. If Add throws, the method exits without returning the
                // row and the row remains detached.
                this.Rows.Add(rowContactItemRow);
                // The returned instance is the same object now held in Rows. Its RowState is Added
                // until AcceptChanges is called on the table or its DataSet.
                return rowContactItemRow;
            }

            /// <summary>
            /// Lets foreach run over the table itself, yielding the same DataRow objects that Rows
            /// holds.
            /// </summary>
            public System.Collections.IEnumerator GetEnumerator() {
                // The enumerator is non-generic and returns objects, so a foreach variable typed
                // as ContactItemRow casts each item. Rows marked Deleted are included, and reading
                // their current values throws DeletedRowInaccessibleException.
                return this.Rows.GetEnumerator();
            }
            
            /// <summary>
            /// DataTable.Clone copies the schema into a new empty table obtained from
            /// CreateInstance; no rows are copied. That is why the cast on the base result succeeds
            /// here.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                // Without the CreateInstance override below, base.Clone would produce a plain
                // DataTable, and this cast would throw InvalidCastException.
                ContactItemDataTable cln = ((ContactItemDataTable)(base.Clone()));
                // InitVars runs only after base.Clone has finished copying the columns into the
                // clone, so it sees the clone's complete schema rather than an empty one.
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// DataTable calls CreateInstance when it needs a fresh empty table of the same type,
            /// as in Clone. Returning a ContactItemDataTable keeps copies strongly typed.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                // The parameterless constructor builds a new, separate table. It shares no rows,
                // columns or event subscribers with this instance.
                return new ContactItemDataTable();
            }
        }
    }
}

#pragma warning restore 1591
