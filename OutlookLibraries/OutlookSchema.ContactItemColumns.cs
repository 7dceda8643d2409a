namespace OutlookLibraries {
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class OutlookSchema : global::System.Data.DataSet {
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class ContactItemDataTable : global::System.Data.DataTable, global::System.Collections.IEnumerable {
            
            private global::System.Data.DataColumn columnClass;
            
            private global::System.Data.DataColumn columnBillingInformation;
            
            private global::System.Data.DataColumn columnBody;
            
            private global::System.Data.DataColumn columnCategories;
            
            private global::System.Data.DataColumn columnCompanies;
            
            private global::System.Data.DataColumn columnConversationIndex;
            
            private global::System.Data.DataColumn columnConversationTopic;
            
            private global::System.Data.DataColumn columnCreationTime;
            
            private global::System.Data.DataColumn columnEntryID;
            
            private global::System.Data.DataColumn columnImportance;
            
            private global::System.Data.DataColumn columnLastModificationTime;
            
            private global::System.Data.DataColumn columnMessageClass;
            
            private global::System.Data.DataColumn columnMileage;
            
            private global::System.Data.DataColumn columnNoAging;
            
            private global::System.Data.DataColumn columnOutlookInternalVersion;
            
            private global::System.Data.DataColumn columnOutlookVersion;
            
            private global::System.Data.DataColumn columnSaved;
            
            private global::System.Data.DataColumn columnSensitivity;
            
            private global::System.Data.DataColumn columnSize;
            
            private global::System.Data.DataColumn columnSubject;
            
            private global::System.Data.DataColumn columnUnRead;
            
            private global::System.Data.DataColumn columnAccount;
            
            private global::System.Data.DataColumn columnAnniversary;
            
            private global::System.Data.DataColumn columnAssistantName;
            
            private global::System.Data.DataColumn columnAssistantTelephoneNumber;
            
            private global::System.Data.DataColumn columnBirthday;
            
            private global::System.Data.DataColumn columnBusiness2TelephoneNumber;
            
            private global::System.Data.DataColumn columnBusinessAddress;
            
            private global::System.Data.DataColumn columnBusinessAddressCity;
            
            private global::System.Data.DataColumn columnBusinessAddressCountry;
            
            private global::System.Data.DataColumn columnBusinessAddressPostalCode;
            
            private global::System.Data.DataColumn columnBusinessAddressPostOfficeBox;
            
            private global::System.Data.DataColumn columnBusinessAddressState;
            
            private global::System.Data.DataColumn columnBusinessAddressStreet;
            
            private global::System.Data.DataColumn columnBusinessFaxNumber;
            
            private global::System.Data.DataColumn columnBusinessHomePage;
            
            private global::System.Data.DataColumn columnBusinessTelephoneNumber;
            
            private global::System.Data.DataColumn columnCallbackTelephoneNumber;
            
            private global::System.Data.DataColumn columnCarTelephoneNumber;
            
            private global::System.Data.DataColumn columnChildren;
            
            private global::System.Data.DataColumn columnCompanyAndFullName;
            
            private global::System.Data.DataColumn columnCompanyLastFirstNoSpace;
            
            private global::System.Data.DataColumn columnCompanyLastFirstSpaceOnly;
            
            private global::System.Data.DataColumn columnCompanyMainTelephoneNumber;
            
            private global::System.Data.DataColumn columnCompanyName;
            
            private global::System.Data.DataColumn columnComputerNetworkName;
            
            private global::System.Data.DataColumn columnCustomerID;
            
            private global::System.Data.DataColumn columnDepartment;
            
            private global::System.Data.DataColumn columnEmail1Address;
            
            private global::System.Data.DataColumn columnEmail1AddressType;
            
            private global::System.Data.DataColumn columnEmail1DisplayName;
            
            private global::System.Data.DataColumn columnEmail1EntryID;
            
            private global::System.Data.DataColumn columnEmail2Address;
            
            private global::System.Data.DataColumn columnEmail2AddressType;
            
            private global::System.Data.DataColumn columnEmail2DisplayName;
            
            private global::System.Data.DataColumn columnEmail2EntryID;
            
            private global::System.Data.DataColumn columnEmail3Address;
            
            private global::System.Data.DataColumn columnEmail3AddressType;
            
            private global::System.Data.DataColumn columnEmail3DisplayName;
            
            private global::System.Data.DataColumn columnEmail3EntryID;
            
            private global::System.Data.DataColumn columnFileAs;
            
            private global::System.Data.DataColumn columnFirstName;
            
            private global::System.Data.DataColumn columnFTPSite;
            
            private global::System.Data.DataColumn columnFullName;
            
            private global::System.Data.DataColumn columnFullNameAndCompany;
            
            private global::System.Data.DataColumn columnGender;
            
            private global::System.Data.DataColumn columnGovernmentIDNumber;
            
            private global::System.Data.DataColumn columnHobby;
            
            private global::System.Data.DataColumn columnHome2TelephoneNumber;
            
            private global::System.Data.DataColumn columnHomeAddress;
            
            private global::System.Data.DataColumn columnHomeAddressCity;
            
            private global::System.Data.DataColumn columnHomeAddressCountry;
            
            private global::System.Data.DataColumn columnHomeAddressPostalCode;
            
            private global::System.Data.DataColumn columnHomeAddressPostOfficeBox;
            
            private global::System.Data.DataColumn columnHomeAddressState;
            
            private global::System.Data.DataColumn columnHomeAddressStreet;
            
            private global::System.Data.DataColumn columnHomeFaxNumber;
            
            private global::System.Data.DataColumn columnHomeTelephoneNumber;
            
            private global::System.Data.DataColumn columnInitials;
            
            private global::System.Data.DataColumn columnInternetFreeBusyAddress;
            
            private global::System.Data.DataColumn columnISDNNumber;
            
            private global::System.Data.DataColumn columnJobTitle;
            
            private global::System.Data.DataColumn columnJournal;
            
            private global::System.Data.DataColumn columnLanguage;
            
            private global::System.Data.DataColumn columnLastFirstAndSuffix;
            
            private global::System.Data.DataColumn columnLastFirstNoSpace;
            
            private global::System.Data.DataColumn columnLastFirstNoSpaceCompany;
            
            private global::System.Data.DataColumn columnLastFirstSpaceOnly;
            
            private global::System.Data.DataColumn columnLastFirstSpaceOnlyCompany;
            
            private global::System.Data.DataColumn columnLastName;
            
            private global::System.Data.DataColumn columnLastNameAndFirstName;
            
            private global::System.Data.DataColumn columnMailingAddress;
            
            private global::System.Data.DataColumn columnMailingAddressCity;
            
            private global::System.Data.DataColumn columnMailingAddressCountry;
            
            private global::System.Data.DataColumn columnMailingAddressPostalCode;
            
            private global::System.Data.DataColumn columnMailingAddressPostOfficeBox;
            
            private global::System.Data.DataColumn columnMailingAddressState;
            
            private global::System.Data.DataColumn columnMailingAddressStreet;
            
            private global::System.Data.DataColumn columnManagerName;
            
            private global::System.Data.DataColumn columnMiddleName;
            
            private global::System.Data.DataColumn columnMobileTelephoneNumber;
            
            private global::System.Data.DataColumn columnNetMeetingAlias;
            
            private global::System.Data.DataColumn columnNetMeetingServer;
            
            private global::System.Data.DataColumn columnNickName;
            
            private global::System.Data.DataColumn columnOfficeLocation;
            
            private global::System.Data.DataColumn columnOrganizationalIDNumber;
            
            private global::System.Data.DataColumn columnOtherAddress;
            
            private global::System.Data.DataColumn columnOtherAddressCity;
            
            private global::System.Data.DataColumn columnOtherAddressCountry;
            
            private global::System.Data.DataColumn columnOtherAddressPostalCode;
            
            private global::System.Data.DataColumn columnOtherAddressPostOfficeBox;
            
            private global::System.Data.DataColumn columnOtherAddressState;
            
            private global::System.Data.DataColumn columnOtherAddressStreet;
            
            private global::System.Data.DataColumn columnOtherFaxNumber;
            
            private global::System.Data.DataColumn columnOtherTelephoneNumber;
            
            private global::System.Data.DataColumn columnPagerNumber;
            
            private global::System.Data.DataColumn columnPersonalHomePage;
            
            private global::System.Data.DataColumn columnPrimaryTelephoneNumber;
            
            private global::System.Data.DataColumn columnProfession;
            
            private global::System.Data.DataColumn columnRadioTelephoneNumber;
            
            private global::System.Data.DataColumn columnReferredBy;
            
            private global::System.Data.DataColumn columnSelectedMailingAddress;
            
            private global::System.Data.DataColumn columnSpouse;
            
            private global::System.Data.DataColumn columnSuffix;
            
            private global::System.Data.DataColumn columnTelexNumber;
            
            private global::System.Data.DataColumn columnTitle;
            
            private global::System.Data.DataColumn columnTTYTDDTelephoneNumber;
            
            private global::System.Data.DataColumn columnUser1;
            
            private global::System.Data.DataColumn columnUser2;
            
            private global::System.Data.DataColumn columnUser3;
            
            private global::System.Data.DataColumn columnUser4;
            
            private global::System.Data.DataColumn columnUserCertificate;
            
            private global::System.Data.DataColumn columnWebPage;
            
            private global::System.Data.DataColumn columnYomiCompanyName;
            
            private global::System.Data.DataColumn columnYomiFirstName;
            
            private global::System.Data.DataColumn columnYomiLastName;

            private global::System.Data.DataColumn columnLastFirstNoSpaceAndSuffix;

            private global::System.Data.DataColumn columnIMAddress;
            
            private global::System.Data.DataColumn columnStoreId;
            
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
                this.columnAccount = base.Columns["Account"];
                this.columnAnniversary = base.Columns["Anniversary"];
                this.columnAssistantName = base.Columns["AssistantName"];
                this.columnAssistantTelephoneNumber = base.Columns["AssistantTelephoneNumber"];
                this.columnBirthday = base.Columns["Birthday"];
                this.columnBusiness2TelephoneNumber = base.Columns["Business2TelephoneNumber"];
                this.columnBusinessAddress = base.Columns["BusinessAddress"];
                this.columnBusinessAddressCity = base.Columns["BusinessAddressCity"];
                this.columnBusinessAddressCountry = base.Columns["BusinessAddressCountry"];
                this.columnBusinessAddressPostalCode = base.Columns["BusinessAddressPostalCode"];
                this.columnBusinessAddressPostOfficeBox = base.Columns["BusinessAddressPostOfficeBox"];
                this.columnBusinessAddressState = base.Columns["BusinessAddressState"];
                this.columnBusinessAddressStreet = base.Columns["BusinessAddressStreet"];
                this.columnBusinessFaxNumber = base.Columns["BusinessFaxNumber"];
                this.columnBusinessHomePage = base.Columns["BusinessHomePage"];
                this.columnBusinessTelephoneNumber = base.Columns["BusinessTelephoneNumber"];
                this.columnCallbackTelephoneNumber = base.Columns["CallbackTelephoneNumber"];
                this.columnCarTelephoneNumber = base.Columns["CarTelephoneNumber"];
                this.columnChildren = base.Columns["Children"];
                this.columnCompanyAndFullName = base.Columns["CompanyAndFullName"];
                this.columnCompanyLastFirstNoSpace = base.Columns["CompanyLastFirstNoSpace"];
                this.columnCompanyLastFirstSpaceOnly = base.Columns["CompanyLastFirstSpaceOnly"];
                this.columnCompanyMainTelephoneNumber = base.Columns["CompanyMainTelephoneNumber"];
                this.columnCompanyName = base.Columns["CompanyName"];
                this.columnComputerNetworkName = base.Columns["ComputerNetworkName"];
                this.columnCustomerID = base.Columns["CustomerID"];
                this.columnDepartment = base.Columns["Department"];
                this.columnEmail1Address = base.Columns["Email1Address"];
                this.columnEmail1AddressType = base.Columns["Email1AddressType"];
                this.columnEmail1DisplayName = base.Columns["Email1DisplayName"];
                this.columnEmail1EntryID = base.Columns["Email1EntryID"];
                this.columnEmail2Address = base.Columns["Email2Address"];
                this.columnEmail2AddressType = base.Columns["Email2AddressType"];
                this.columnEmail2DisplayName = base.Columns["Email2DisplayName"];
                this.columnEmail2EntryID = base.Columns["Email2EntryID"];
                this.columnEmail3Address = base.Columns["Email3Address"];
                this.columnEmail3AddressType = base.Columns["Email3AddressType"];
                this.columnEmail3DisplayName = base.Columns["Email3DisplayName"];
                this.columnEmail3EntryID = base.Columns["Email3EntryID"];
                this.columnFileAs = base.Columns["FileAs"];
                this.columnFirstName = base.Columns["FirstName"];
                this.columnFTPSite = base.Columns["FTPSite"];
                this.columnFullName = base.Columns["FullName"];
                this.columnFullNameAndCompany = base.Columns["FullNameAndCompany"];
                this.columnGender = base.Columns["Gender"];
                this.columnGovernmentIDNumber = base.Columns["GovernmentIDNumber"];
                this.columnHobby = base.Columns["Hobby"];
                this.columnHome2TelephoneNumber = base.Columns["Home2TelephoneNumber"];
                this.columnHomeAddress = base.Columns["HomeAddress"];
                this.columnHomeAddressCity = base.Columns["HomeAddressCity"];
                this.columnHomeAddressCountry = base.Columns["HomeAddressCountry"];
                this.columnHomeAddressPostalCode = base.Columns["HomeAddressPostalCode"];
                this.columnHomeAddressPostOfficeBox = base.Columns["HomeAddressPostOfficeBox"];
                this.columnHomeAddressState = base.Columns["HomeAddressState"];
                this.columnHomeAddressStreet = base.Columns["HomeAddressStreet"];
                this.columnHomeFaxNumber = base.Columns["HomeFaxNumber"];
                this.columnHomeTelephoneNumber = base.Columns["HomeTelephoneNumber"];
                this.columnInitials = base.Columns["Initials"];
                this.columnInternetFreeBusyAddress = base.Columns["InternetFreeBusyAddress"];
                this.columnISDNNumber = base.Columns["ISDNNumber"];
                this.columnJobTitle = base.Columns["JobTitle"];
                this.columnJournal = base.Columns["Journal"];
                this.columnLanguage = base.Columns["Language"];
                this.columnLastFirstAndSuffix = base.Columns["LastFirstAndSuffix"];
                this.columnLastFirstNoSpace = base.Columns["LastFirstNoSpace"];
                this.columnLastFirstNoSpaceCompany = base.Columns["LastFirstNoSpaceCompany"];
                this.columnLastFirstSpaceOnly = base.Columns["LastFirstSpaceOnly"];
                this.columnLastFirstSpaceOnlyCompany = base.Columns["LastFirstSpaceOnlyCompany"];
                this.columnLastName = base.Columns["LastName"];
                this.columnLastNameAndFirstName = base.Columns["LastNameAndFirstName"];
                this.columnMailingAddress = base.Columns["MailingAddress"];
                this.columnMailingAddressCity = base.Columns["MailingAddressCity"];
                this.columnMailingAddressCountry = base.Columns["MailingAddressCountry"];
                this.columnMailingAddressPostalCode = base.Columns["MailingAddressPostalCode"];
                this.columnMailingAddressPostOfficeBox = base.Columns["MailingAddressPostOfficeBox"];
                this.columnMailingAddressState = base.Columns["MailingAddressState"];
                this.columnMailingAddressStreet = base.Columns["MailingAddressStreet"];
                this.columnManagerName = base.Columns["ManagerName"];
                this.columnMiddleName = base.Columns["MiddleName"];
                this.columnMobileTelephoneNumber = base.Columns["MobileTelephoneNumber"];
                this.columnNetMeetingAlias = base.Columns["NetMeetingAlias"];
                this.columnNetMeetingServer = base.Columns["NetMeetingServer"];
                this.columnNickName = base.Columns["NickName"];
                this.columnOfficeLocation = base.Columns["OfficeLocation"];
                this.columnOrganizationalIDNumber = base.Columns["OrganizationalIDNumber"];
                this.columnOtherAddress = base.Columns["OtherAddress"];
                this.columnOtherAddressCity = base.Columns["OtherAddressCity"];
                this.columnOtherAddressCountry = base.Columns["OtherAddressCountry"];
                this.columnOtherAddressPostalCode = base.Columns["OtherAddressPostalCode"];
                this.columnOtherAddressPostOfficeBox = base.Columns["OtherAddressPostOfficeBox"];
                this.columnOtherAddressState = base.Columns["OtherAddressState"];
                this.columnOtherAddressStreet = base.Columns["OtherAddressStreet"];
                this.columnOtherFaxNumber = base.Columns["OtherFaxNumber"];
                this.columnOtherTelephoneNumber = base.Columns["OtherTelephoneNumber"];
                this.columnPagerNumber = base.Columns["PagerNumber"];
                this.columnPersonalHomePage = base.Columns["PersonalHomePage"];
                this.columnPrimaryTelephoneNumber = base.Columns["PrimaryTelephoneNumber"];
                this.columnProfession = base.Columns["Profession"];
                this.columnRadioTelephoneNumber = base.Columns["RadioTelephoneNumber"];
                this.columnReferredBy = base.Columns["ReferredBy"];
                this.columnSelectedMailingAddress = base.Columns["SelectedMailingAddress"];
                this.columnSpouse = base.Columns["Spouse"];
                this.columnSuffix = base.Columns["Suffix"];
                this.columnTelexNumber = base.Columns["TelexNumber"];
                this.columnTitle = base.Columns["Title"];
                this.columnTTYTDDTelephoneNumber = base.Columns["TTYTDDTelephoneNumber"];
                this.columnUser1 = base.Columns["User1"];
                this.columnUser2 = base.Columns["User2"];
                this.columnUser3 = base.Columns["User3"];
                this.columnUser4 = base.Columns["User4"];
                this.columnUserCertificate = base.Columns["UserCertificate"];
                this.columnWebPage = base.Columns["WebPage"];
                this.columnYomiCompanyName = base.Columns["YomiCompanyName"];
                this.columnYomiFirstName = base.Columns["YomiFirstName"];
                this.columnYomiLastName = base.Columns["YomiLastName"];
                this.columnLastFirstNoSpaceAndSuffix = base.Columns["LastFirstNoSpaceAndSuffix"];
                this.columnIMAddress = base.Columns["IMAddress"];
                this.columnStoreId = base.Columns["StoreId"];
            }
        }
    }
}
