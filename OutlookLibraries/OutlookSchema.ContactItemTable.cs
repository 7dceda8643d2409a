/*
 * Defines the ContactItem table of the OutlookSchema typed DataSet and its row type. InitClass
 * builds a fixed, ordered set of typed columns and makes EntryID a required, unique key;
 * ContactItemRow then exposes cells as typed properties that index through the column fields
 * InitClass assigned, so rows can only be read once InitClass has run. The row factory overrides
 * make NewRow, NewContactItemRow and row loading produce ContactItemRow objects, and the four
 * row-change overrides cast to that type without checking. Each of those overrides runs the
 * DataTable base behaviour first and then, if the matching field is set, calls it with the table
 * and a ContactItemRowChangeEvent.
 */
namespace OutlookLibraries {
    using System;
    using System.Data;
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class OutlookSchema : DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class ContactItemDataTable : DataTable, System.Collections.IEnumerable {
            /// <summary>
            /// Builds the schema by creating each column, storing it in its field and then
            /// appending it to Columns, so the order of these statements is the ordinal order of
            /// the columns. Each column gets a name, a CLR type, a null expression and
            /// MappingType.Element. The null expression makes it a plain stored column rather than
            /// a computed one. Element mapping makes WriteXml write each value as a child element
            /// of the row. Adding a name that already exists in the collection throws
            /// DuplicateNameException, so this method can only run once per table instance. Both
            /// constraints on EntryID are applied at the end, after every column exists.
            /// </summary>
            private void InitClass() {
                // Class is the first column added, so it sits at ordinal 0 when Columns starts
                // empty, and row[0] then reads the same cell as the Class property. The column is
                // typed int, and the property getter below unboxes it directly.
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
                // ConversationIndex is stored as a string column, so whatever is put in it is kept
                // as text and is never converted by this table.
                this.columnConversationIndex = new global::System.Data.DataColumn("ConversationIndex", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConversationIndex);
                this.columnConversationTopic = new global::System.Data.DataColumn("ConversationTopic", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConversationTopic);
                // CreationTime and LastModificationTime are DateTime columns. No DateTimeMode is
                // set here, so they keep the DataColumn default for how the DateTime kind is
                // handled when the data is serialized.
                this.columnCreationTime = new global::System.Data.DataColumn("CreationTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCreationTime);
                // EntryID is an ordinary string column at this point. It becomes the table's only
                // non-null, unique column through the statements at the end of this method.
                this.columnEntryID = new global::System.Data.DataColumn("EntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEntryID);
                // Importance is an int column like Class, so its getter is affected by DBNull in
                // the same way: an unset cell cannot be unboxed to int.
                this.columnImportance = new global::System.Data.DataColumn("Importance", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnImportance);
                this.columnLastModificationTime = new global::System.Data.DataColumn("LastModificationTime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastModificationTime);
                this.columnMessageClass = new global::System.Data.DataColumn("MessageClass", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMessageClass);
                this.columnMileage = new global::System.Data.DataColumn("Mileage", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMileage);
                // NoAging is the first of the bool columns, and Saved, UnRead and Journal follow
                // the same pattern. A bool cell that was never set holds DBNull, not false, so a
                // typed getter cannot default it to false.
                this.columnNoAging = new global::System.Data.DataColumn("NoAging", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNoAging);
                // OutlookInternalVersion is an int, while the OutlookVersion column below it is a
                // string. The two are independent, and nothing in this table keeps them
                // consistent.
                this.columnOutlookInternalVersion = new global::System.Data.DataColumn("OutlookInternalVersion", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOutlookInternalVersion);
                this.columnOutlookVersion = new global::System.Data.DataColumn("OutlookVersion", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOutlookVersion);
                this.columnSaved = new global::System.Data.DataColumn("Saved", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSaved);
                this.columnSensitivity = new global::System.Data.DataColumn("Sensitivity", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSensitivity);
                // Size is stored as an int. Any value set through the indexer must fit in Int32,
                // or the DataColumn conversion fails.
                this.columnSize = new global::System.Data.DataColumn("Size", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSize);
                this.columnSubject = new global::System.Data.DataColumn("Subject", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSubject);
                this.columnUnRead = new global::System.Data.DataColumn("UnRead", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUnRead);
                this.columnAccount = new global::System.Data.DataColumn("Account", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAccount);
                // Anniversary and Birthday are DateTime columns that start as DBNull. A missing
                // date therefore stays distinguishable from any real DateTime value, including
                // DateTime.MinValue.
                this.columnAnniversary = new global::System.Data.DataColumn("Anniversary", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAnniversary);
                this.columnAssistantName = new global::System.Data.DataColumn("AssistantName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAssistantName);
                this.columnAssistantTelephoneNumber = new global::System.Data.DataColumn("AssistantTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAssistantTelephoneNumber);
                this.columnBirthday = new global::System.Data.DataColumn("Birthday", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBirthday);
                this.columnBusiness2TelephoneNumber = new global::System.Data.DataColumn("Business2TelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusiness2TelephoneNumber);
                // BusinessAddress is followed by City, Country, PostalCode, PostOfficeBox, State
                // and Street parts, all strings. They are independent columns: nothing here
                // derives the combined column from the parts or the reverse. The Home, Mailing and
                // Other address groups below repeat the same layout.
                this.columnBusinessAddress = new global::System.Data.DataColumn("BusinessAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddress);
                this.columnBusinessAddressCity = new global::System.Data.DataColumn("BusinessAddressCity", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressCity);
                this.columnBusinessAddressCountry = new global::System.Data.DataColumn("BusinessAddressCountry", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressCountry);
                this.columnBusinessAddressPostalCode = new global::System.Data.DataColumn("BusinessAddressPostalCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressPostalCode);
                this.columnBusinessAddressPostOfficeBox = new global::System.Data.DataColumn("BusinessAddressPostOfficeBox", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressPostOfficeBox);
                this.columnBusinessAddressState = new global::System.Data.DataColumn("BusinessAddressState", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressState);
                this.columnBusinessAddressStreet = new global::System.Data.DataColumn("BusinessAddressStreet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessAddressStreet);
                this.columnBusinessFaxNumber = new global::System.Data.DataColumn("BusinessFaxNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessFaxNumber);
                this.columnBusinessHomePage = new global::System.Data.DataColumn("BusinessHomePage", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessHomePage);
                this.columnBusinessTelephoneNumber = new global::System.Data.DataColumn("BusinessTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBusinessTelephoneNumber);
                this.columnCallbackTelephoneNumber = new global::System.Data.DataColumn("CallbackTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCallbackTelephoneNumber);
                this.columnCarTelephoneNumber = new global::System.Data.DataColumn("CarTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCarTelephoneNumber);
                this.columnChildren = new global::System.Data.DataColumn("Children", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnChildren);
                // The several name-format columns (CompanyAndFullName, CompanyLastFirstNoSpace,
                // FullNameAndCompany, the LastFirst variants) are separate stored strings with no
                // expression. Changing FirstName or LastName does not update any of them.
                this.columnCompanyAndFullName = new global::System.Data.DataColumn("CompanyAndFullName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanyAndFullName);
                this.columnCompanyLastFirstNoSpace = new global::System.Data.DataColumn("CompanyLastFirstNoSpace", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanyLastFirstNoSpace);
                this.columnCompanyLastFirstSpaceOnly = new global::System.Data.DataColumn("CompanyLastFirstSpaceOnly", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanyLastFirstSpaceOnly);
                this.columnCompanyMainTelephoneNumber = new global::System.Data.DataColumn("CompanyMainTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanyMainTelephoneNumber);
                this.columnCompanyName = new global::System.Data.DataColumn("CompanyName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCompanyName);
                this.columnComputerNetworkName = new global::System.Data.DataColumn("ComputerNetworkName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnComputerNetworkName);
                this.columnCustomerID = new global::System.Data.DataColumn("CustomerID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCustomerID);
                this.columnDepartment = new global::System.Data.DataColumn("Department", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDepartment);
                // Email1 has four string columns: Address, AddressType, DisplayName and EntryID.
                // Email2 and Email3 repeat the same four. No constraint links them, and unlike the
                // item's own EntryID, Email1EntryID and the others may be null and may repeat.
                this.columnEmail1Address = new global::System.Data.DataColumn("Email1Address", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail1Address);
                this.columnEmail1AddressType = new global::System.Data.DataColumn("Email1AddressType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail1AddressType);
                this.columnEmail1DisplayName = new global::System.Data.DataColumn("Email1DisplayName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail1DisplayName);
                this.columnEmail1EntryID = new global::System.Data.DataColumn("Email1EntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail1EntryID);
                this.columnEmail2Address = new global::System.Data.DataColumn("Email2Address", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail2Address);
                this.columnEmail2AddressType = new global::System.Data.DataColumn("Email2AddressType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail2AddressType);
                this.columnEmail2DisplayName = new global::System.Data.DataColumn("Email2DisplayName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail2DisplayName);
                this.columnEmail2EntryID = new global::System.Data.DataColumn("Email2EntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail2EntryID);
                this.columnEmail3Address = new global::System.Data.DataColumn("Email3Address", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail3Address);
                this.columnEmail3AddressType = new global::System.Data.DataColumn("Email3AddressType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail3AddressType);
                this.columnEmail3DisplayName = new global::System.Data.DataColumn("Email3DisplayName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail3DisplayName);
                this.columnEmail3EntryID = new global::System.Data.DataColumn("Email3EntryID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEmail3EntryID);
                this.columnFileAs = new global::System.Data.DataColumn("FileAs", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFileAs);
                this.columnFirstName = new global::System.Data.DataColumn("FirstName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFirstName);
                this.columnFTPSite = new global::System.Data.DataColumn("FTPSite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFTPSite);
                this.columnFullName = new global::System.Data.DataColumn("FullName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFullName);
                this.columnFullNameAndCompany = new global::System.Data.DataColumn("FullNameAndCompany", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFullNameAndCompany);
                // Gender is an int column; the meaning of its values is not defined by this table.
                this.columnGender = new global::System.Data.DataColumn("Gender", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGender);
                this.columnGovernmentIDNumber = new global::System.Data.DataColumn("GovernmentIDNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGovernmentIDNumber);
                this.columnHobby = new global::System.Data.DataColumn("Hobby", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHobby);
                this.columnHome2TelephoneNumber = new global::System.Data.DataColumn("Home2TelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHome2TelephoneNumber);
                // The Home address group mirrors the Business group, with a combined HomeAddress
                // string plus separate part columns.
                this.columnHomeAddress = new global::System.Data.DataColumn("HomeAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddress);
                this.columnHomeAddressCity = new global::System.Data.DataColumn("HomeAddressCity", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressCity);
                this.columnHomeAddressCountry = new global::System.Data.DataColumn("HomeAddressCountry", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressCountry);
                this.columnHomeAddressPostalCode = new global::System.Data.DataColumn("HomeAddressPostalCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressPostalCode);
                this.columnHomeAddressPostOfficeBox = new global::System.Data.DataColumn("HomeAddressPostOfficeBox", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressPostOfficeBox);
                this.columnHomeAddressState = new global::System.Data.DataColumn("HomeAddressState", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressState);
                this.columnHomeAddressStreet = new global::System.Data.DataColumn("HomeAddressStreet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeAddressStreet);
                this.columnHomeFaxNumber = new global::System.Data.DataColumn("HomeFaxNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeFaxNumber);
                this.columnHomeTelephoneNumber = new global::System.Data.DataColumn("HomeTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHomeTelephoneNumber);
                this.columnInitials = new global::System.Data.DataColumn("Initials", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnInitials);
                this.columnInternetFreeBusyAddress = new global::System.Data.DataColumn("InternetFreeBusyAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnInternetFreeBusyAddress);
                this.columnISDNNumber = new global::System.Data.DataColumn("ISDNNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnISDNNumber);
                this.columnJobTitle = new global::System.Data.DataColumn("JobTitle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJobTitle);
                this.columnJournal = new global::System.Data.DataColumn("Journal", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJournal);
                this.columnLanguage = new global::System.Data.DataColumn("Language", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLanguage);
                this.columnLastFirstAndSuffix = new global::System.Data.DataColumn("LastFirstAndSuffix", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstAndSuffix);
                this.columnLastFirstNoSpace = new global::System.Data.DataColumn("LastFirstNoSpace", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstNoSpace);
                this.columnLastFirstNoSpaceCompany = new global::System.Data.DataColumn("LastFirstNoSpaceCompany", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstNoSpaceCompany);
                this.columnLastFirstSpaceOnly = new global::System.Data.DataColumn("LastFirstSpaceOnly", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstSpaceOnly);
                this.columnLastFirstSpaceOnlyCompany = new global::System.Data.DataColumn("LastFirstSpaceOnlyCompany", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstSpaceOnlyCompany);
                this.columnLastName = new global::System.Data.DataColumn("LastName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastName);
                this.columnLastNameAndFirstName = new global::System.Data.DataColumn("LastNameAndFirstName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastNameAndFirstName);
                // The Mailing address group uses the same seven-column layout as Business and
                // Home.
                this.columnMailingAddress = new global::System.Data.DataColumn("MailingAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddress);
                this.columnMailingAddressCity = new global::System.Data.DataColumn("MailingAddressCity", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressCity);
                this.columnMailingAddressCountry = new global::System.Data.DataColumn("MailingAddressCountry", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressCountry);
                this.columnMailingAddressPostalCode = new global::System.Data.DataColumn("MailingAddressPostalCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressPostalCode);
                this.columnMailingAddressPostOfficeBox = new global::System.Data.DataColumn("MailingAddressPostOfficeBox", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressPostOfficeBox);
                this.columnMailingAddressState = new global::System.Data.DataColumn("MailingAddressState", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressState);
                this.columnMailingAddressStreet = new global::System.Data.DataColumn("MailingAddressStreet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMailingAddressStreet);
                this.columnManagerName = new global::System.Data.DataColumn("ManagerName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnManagerName);
                this.columnMiddleName = new global::System.Data.DataColumn("MiddleName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMiddleName);
                this.columnMobileTelephoneNumber = new global::System.Data.DataColumn("MobileTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMobileTelephoneNumber);
                this.columnNetMeetingAlias = new global::System.Data.DataColumn("NetMeetingAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingAlias);
                this.columnNetMeetingServer = new global::System.Data.DataColumn("NetMeetingServer", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNetMeetingServer);
                this.columnNickName = new global::System.Data.DataColumn("NickName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNickName);
                this.columnOfficeLocation = new global::System.Data.DataColumn("OfficeLocation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOfficeLocation);
                this.columnOrganizationalIDNumber = new global::System.Data.DataColumn("OrganizationalIDNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOrganizationalIDNumber);
                // The Other address group is the last of the four address groups with this layout.
                this.columnOtherAddress = new global::System.Data.DataColumn("OtherAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddress);
                this.columnOtherAddressCity = new global::System.Data.DataColumn("OtherAddressCity", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressCity);
                this.columnOtherAddressCountry = new global::System.Data.DataColumn("OtherAddressCountry", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressCountry);
                this.columnOtherAddressPostalCode = new global::System.Data.DataColumn("OtherAddressPostalCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressPostalCode);
                this.columnOtherAddressPostOfficeBox = new global::System.Data.DataColumn("OtherAddressPostOfficeBox", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressPostOfficeBox);
                this.columnOtherAddressState = new global::System.Data.DataColumn("OtherAddressState", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressState);
                this.columnOtherAddressStreet = new global::System.Data.DataColumn("OtherAddressStreet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherAddressStreet);
                this.columnOtherFaxNumber = new global::System.Data.DataColumn("OtherFaxNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherFaxNumber);
                this.columnOtherTelephoneNumber = new global::System.Data.DataColumn("OtherTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOtherTelephoneNumber);
                this.columnPagerNumber = new global::System.Data.DataColumn("PagerNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPagerNumber);
                this.columnPersonalHomePage = new global::System.Data.DataColumn("PersonalHomePage", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPersonalHomePage);
                this.columnPrimaryTelephoneNumber = new global::System.Data.DataColumn("PrimaryTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPrimaryTelephoneNumber);
                this.columnProfession = new global::System.Data.DataColumn("Profession", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnProfession);
                this.columnRadioTelephoneNumber = new global::System.Data.DataColumn("RadioTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRadioTelephoneNumber);
                this.columnReferredBy = new global::System.Data.DataColumn("ReferredBy", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnReferredBy);
                // SelectedMailingAddress is an int. Nothing in this table ties its value to the
                // Business, Home, Mailing or Other address columns.
                this.columnSelectedMailingAddress = new global::System.Data.DataColumn("SelectedMailingAddress", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSelectedMailingAddress);
                this.columnSpouse = new global::System.Data.DataColumn("Spouse", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSpouse);
                this.columnSuffix = new global::System.Data.DataColumn("Suffix", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSuffix);
                this.columnTelexNumber = new global::System.Data.DataColumn("TelexNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTelexNumber);
                this.columnTitle = new global::System.Data.DataColumn("Title", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTitle);
                this.columnTTYTDDTelephoneNumber = new global::System.Data.DataColumn("TTYTDDTelephoneNumber", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTTYTDDTelephoneNumber);
                // User1 to User4 are four plain string columns with identical settings.
                this.columnUser1 = new global::System.Data.DataColumn("User1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUser1);
                this.columnUser2 = new global::System.Data.DataColumn("User2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUser2);
                this.columnUser3 = new global::System.Data.DataColumn("User3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUser3);
                this.columnUser4 = new global::System.Data.DataColumn("User4", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUser4);
                // UserCertificate is held as a string like the other text columns, so this table
                // applies no length or format rule to it.
                this.columnUserCertificate = new global::System.Data.DataColumn("UserCertificate", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnUserCertificate);
                this.columnWebPage = new global::System.Data.DataColumn("WebPage", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnWebPage);
                this.columnYomiCompanyName = new global::System.Data.DataColumn("YomiCompanyName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnYomiCompanyName);
                this.columnYomiFirstName = new global::System.Data.DataColumn("YomiFirstName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnYomiFirstName);
                this.columnYomiLastName = new global::System.Data.DataColumn("YomiLastName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnYomiLastName);
                this.columnLastFirstNoSpaceAndSuffix = new global::System.Data.DataColumn("LastFirstNoSpaceAndSuffix", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLastFirstNoSpaceAndSuffix);
                this.columnIMAddress = new global::System.Data.DataColumn("IMAddress", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIMAddress);
                // StoreId is the last column added, so a column appended after it takes the next
                // ordinal and leaves the ordinals of all earlier columns unchanged.
                this.columnStoreId = new global::System.Data.DataColumn("StoreId", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStoreId);
                // Adds a unique constraint named ContactItem_PK over EntryID alone. Its last
                // argument, isPrimaryKey, is false, so this constraint does not set the table's
                // PrimaryKey, and Rows.Find needs a primary key to be defined. With duplicate
                // EntryID values already present in the table, adding the constraint fails.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("ContactItem_PK", new global::System.Data.DataColumn[] {
                                this.columnEntryID}, false));
                // With AllowDBNull false, a row cannot be added with EntryID unset. For example, a
                // row from NewContactItemRow with only Class = 1 set throws NoNullAllowedException
                // on Rows.Add, because EntryID is still DBNull.
                this.columnEntryID.AllowDBNull = false;
                // Marks EntryID unique, matching the constraint added just above. Adding or
                // changing a row so that its EntryID equals another row's EntryID throws
                // ConstraintException while constraints are enforced.
                this.columnEntryID.Unique = true;
            }
            
            /// <summary>
            /// Returns a detached row that belongs to this table but is not yet in Rows; it must be
            /// passed to Rows.Add to become part of the table. The cast cannot fail, because NewRow
            /// builds rows through NewRowFromBuilder below. No DefaultValue is set in InitClass, so
            /// every cell starts as DBNull, and each typed getter throws until its column has been
            /// set.
            /// </summary>
            public ContactItemRow NewContactItemRow() {
                return ((ContactItemRow)(this.NewRow()));
            }
            
            /// <summary>
            /// Row factory that DataTable calls whenever it needs a new row object, including for
            /// NewRow. Returning ContactItemRow here is what makes the casts in NewContactItemRow
            /// and in the row-change overrides hold.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new ContactItemRow(builder);
            }
            
            /// <summary>
            /// Reports ContactItemRow as the row type. DataTable uses it when it creates row
            /// arrays, so arrays of rows from this table can be cast to ContactItemRow.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(ContactItemRow);
            }
            
            /// <summary>
            /// Runs after a row change has been applied. The base call comes first so that the
            /// standard RowChanged event is raised before the typed callback, and omitting it would
            /// silence plain RowChanged subscribers.
            /// </summary>
            protected override void OnRowChanged(DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                // When ac is null, only the base behaviour runs; otherwise it receives this table
                // and a ContactItemRowChangeEvent that wraps the row, cast to ContactItemRow,
                // together with e.Action.
                if ((this.ac != null)) {
                    this.ac(this, new ContactItemRowChangeEvent(((ContactItemRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs before a row change is applied, so e.Row still carries its values from before
            /// the change. The same base-first order and null check as OnRowChanged apply, with ad
            /// as the callback.
            /// </summary>
            protected override void OnRowChanging(DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.ad != null)) {
                    this.ad(this, new ContactItemRowChangeEvent(((ContactItemRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs after a row has been deleted. For a row whose values were already accepted, its
            /// current version no longer exists, so the typed getters on e.Row throw here; the
            /// original values are only reachable through the DataRowVersion.Original indexer.
            /// </summary>
            protected override void OnRowDeleted(DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.ae != null)) {
                    this.ae(this, new ContactItemRowChangeEvent(((ContactItemRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs before the delete takes effect, so e.Row's values are still readable. af is
            /// called only when it is non-null, after the base RowDeleting event.
            /// </summary>
            protected override void OnRowDeleting(DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.af != null)) {
                    this.af(this, new ContactItemRowChangeEvent(((ContactItemRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Removes the row from Rows outright instead of marking it Deleted the way
            /// DataRow.Delete does, so no deleted row is left for a later AcceptChanges or update
            /// pass to see. The row must belong to this table's Rows, or the call throws.
            /// </summary>
            public void RemoveContactItemRow(ContactItemRow row) {
                this.Rows.Remove(row);
            }
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        [global::System.Diagnostics.DebuggerStepThrough()]
        public partial class ContactItemRow : DataRow {
            
            /// <summary>
            /// Typed reference to the owning table, set once in the constructor. Every property
            /// uses it to reach its column object rather than looking the column up by name.
            /// </summary>
            private ContactItemDataTable tableContactItem;
            
            /// <summary>
            /// Internal, so rows of this type are only created inside this assembly, such as by
            /// NewRowFromBuilder.
            /// </summary>
            internal ContactItemRow(DataRowBuilder rb) : 
                    base(rb) {
                // Casts the owning table once. If this row were built for a table of any other
                // type, the cast would throw here rather than inside a property.
                this.tableContactItem = ((ContactItemDataTable)(this.Table));
            }
            
            /// <summary>
            /// Typed view of the Class cell. This property sets the pattern that every other row
            /// property follows: read through the indexer and cast, turning a DBNull read into
            /// StrongTypingException.
            /// </summary>
            public int Class {
                get {
                    try {
                        // The indexer returns object. A stored int unboxes fine, but an unset cell
                        // holds DBNull.Value, and unboxing that to int throws
                        // InvalidCastException, which the catch below handles.
                        return ((int)(this[this.tableContactItem.ClassColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        // Rethrows as StrongTypingException with the original as the inner
                        // exception. For example, reading Class on a fresh row from
                        // NewContactItemRow lands here.
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Boxes the int into the cell. Outside an explicit BeginEdit this raises the
                    // row-change events, so OnRowChanging and OnRowChanged above run. An int
                    // cannot be DBNull, so this property can never clear the cell; clearing it
                    // needs the indexer with DBNull.Value.
                    this[this.tableContactItem.ClassColumn] = value;
                }
            }
            
            /// <summary>
            /// String property following the Class pattern. Casting DBNull.Value to string throws
            /// InvalidCastException as well, so an unset BillingInformation fails the same way,
            /// while an empty string is a stored value and reads back normally.
            /// </summary>
            public string BillingInformation {
                get {
                    try {
                        // Casts the boxed cell to string; this cast fails only for a non-string
                        // object, which in this column means DBNull.
                        return ((string)(this[this.tableContactItem.BillingInformationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Writes through the same indexer as every other setter, so it is subject to
                    // the column's type conversion and raises the same row events.
                    this[this.tableContactItem.BillingInformationColumn] = value;
                }
            }
            
            /// <summary>
            /// Body follows the string-property pattern: the value is returned as stored, and only
            /// DBNull leads to an exception.
            /// </summary>
            public string Body {
                get {
                    try {
                        // Reads the Body column through the cached table's BodyColumn accessor, so
                        // the read does not depend on the column's ordinal.
                        return ((string)(this[this.tableContactItem.BodyColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.BodyColumn] = value;
                }
            }
            
            /// <summary>
            /// Categories is returned as one string exactly as stored, and this property does not
            /// split it.
            /// </summary>
            public string Categories {
                get {
                    try {
                        // Reads Categories through the typed column reference and throws
                        // StrongTypingException when the cell is DBNull.
                        return ((string)(this[this.tableContactItem.CategoriesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.CategoriesColumn] = value;
                }
            }
            
            /// <summary>
            /// Companies is also a single string, returned without any parsing.
            /// </summary>
            public string Companies {
                get {
                    try {
                        // Casts the Companies cell to string; an unset cell fails the cast and
                        // falls to the catch.
                        return ((string)(this[this.tableContactItem.CompaniesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.CompaniesColumn] = value;
                }
            }
            
            /// <summary>
            /// ConversationIndex is exposed as a string because InitClass types its column that
            /// way, and the value is returned unchanged.
            /// </summary>
            public string ConversationIndex {
                get {
                    try {
                        // Reads the ConversationIndex cell; as with every getter here, DBNull
                        // becomes a StrongTypingException.
                        return ((string)(this[this.tableContactItem.ConversationIndexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    this[this.tableContactItem.ConversationIndexColumn] = value;
                }
            }
            
            /// <summary>
            /// ConversationTopic is the last property here and follows the same string pattern as
            /// the others.
            /// </summary>
            public string ConversationTopic {
                get {
                    try {
                        // Reads ConversationTopic through the typed table reference set in the
                        // constructor.
                        return ((string)(this[this.tableContactItem.ConversationTopicColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("Cannot get value because it is DBNull.", e);
                    }
                }
                set {
                    // Setting ConversationTopic goes through the indexer, so the table's change
                    // overrides run for this column like for any other.
                    this[this.tableContactItem.ConversationTopicColumn] = value;
                }
            }
        }
    }
}

#pragma warning restore 1591
