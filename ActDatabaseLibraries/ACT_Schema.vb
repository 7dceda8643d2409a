' Models contact records as a strongly typed ADO.NET DataSet. A DataTable subclass holds 78 named
' columns: 69 of them strings and 9 of them dates. A DataRow subclass reads and writes those
' columns through typed properties. InitClass builds the columns in a fixed order and caches each
' one in a field, and InitVars rebinds the same fields by column name, which Clone relies on. Rows
' produced through NewRow are ACT_ContactRow instances that keep their table and reach every
' column through its cached column properties. The positional add overload depends on InitClass's
' column order, and row change and delete notifications are re-raised as typed events carrying the
' row already cast.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data

Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_ContactDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Each Friend column property returns the DataColumn cached in a field rather than
        ''' searching Columns by name, so access is a plain field read. The field holds whatever
        ''' InitClass created or InitVars found. If InitVars ran on a table with no column of the
        ''' expected name, the field is Nothing and any row property that indexes with it fails.
        ''' </summary>
        Friend ReadOnly Property _3rd_TitleColumn() As DataColumn
            Get
                Return Me.column_3rd_Title
            End Get
        End Property

        ''' <summary>
        ''' Row code indexes a row with this column object, and DataRow rejects a column that
        ''' belongs to a different table, so this field must point at the row's own table's column;
        ''' that is why Clone rebinds it.
        ''' </summary>
        Friend ReadOnly Property _3rd_PhoneColumn() As DataColumn
            Get
                Return Me.column_3rd_Phone
            End Get
        End Property

        ''' <summary>
        ''' First Name and Last Name are separate String columns next to the single "Contact"
        ''' column, and nothing in this table keeps the three consistent with one another.
        ''' </summary>
        Friend ReadOnly Property First_NameColumn() As DataColumn
            Get
                Return Me.columnFirst_Name
            End Get
        End Property

        Friend ReadOnly Property Last_NameColumn() As DataColumn
            Get
                Return Me.columnLast_Name
            End Get
        End Property

        ''' <summary>
        ''' InitVars finds this column by the exact text "Phone Ext.", trailing period included, so
        ''' renaming it in InitClass without changing InitVars would leave this field Nothing after
        ''' a Clone.
        ''' </summary>
        Friend ReadOnly Property _Phone_Ext_Column() As DataColumn
            Get
                Return Me.column_Phone_Ext_
            End Get
        End Property

        Friend ReadOnly Property _Fax_Ext_Column() As DataColumn
            Get
                Return Me.column_Fax_Ext_
            End Get
        End Property

        Friend ReadOnly Property _Alt_Phone_Ext_Column() As DataColumn
            Get
                Return Me.column_Alt_Phone_Ext_
            End Get
        End Property

        ''' <summary>
        ''' The extension columns are independent strings, with no constraint or expression tying an
        ''' extension to its phone number column.
        ''' </summary>
        Friend ReadOnly Property _2nd_Phone_Ext_Column() As DataColumn
            Get
                Return Me.column_2nd_Phone_Ext_
            End Get
        End Property

        Friend ReadOnly Property _3rd_Phone_Ext_Column() As DataColumn
            Get
                Return Me.column_3rd_Phone_Ext_
            End Get
        End Property

        ''' <summary>
        ''' Returns the column named "Asst. Title", which sits in the "Asst." group with the phone
        ''' and extension columns below.
        ''' </summary>
        Friend ReadOnly Property _Asst__TitleColumn() As DataColumn
            Get
                Return Me.column_Asst__Title
            End Get
        End Property

        Friend ReadOnly Property _Asst__PhoneColumn() As DataColumn
            Get
                Return Me.column_Asst__Phone
            End Get
        End Property

        Friend ReadOnly Property _Asst__Phone_Ext_Column() As DataColumn
            Get
                Return Me.column_Asst__Phone_Ext_
            End Get
        End Property

        Friend ReadOnly Property DepartmentColumn() As DataColumn
            Get
                Return Me.columnDepartment
            End Get
        End Property

        Friend ReadOnly Property SpouseColumn() As DataColumn
            Get
                Return Me.columnSpouse
            End Get
        End Property

        ''' <summary>
        ''' Record Creator and Owner are plain String columns; no relation or key constraint is
        ''' declared for them here.
        ''' </summary>
        Friend ReadOnly Property Record_CreatorColumn() As DataColumn
            Get
                Return Me.columnRecord_Creator
            End Get
        End Property

        Friend ReadOnly Property OwnerColumn() As DataColumn
            Get
                Return Me.columnOwner
            End Get
        End Property

        ''' <summary>
        ''' This and the "3rd Last Reach" column are typed DateTime, so a row may hold DBNull in
        ''' them, and typed readers must allow for that.
        ''' </summary>
        Friend ReadOnly Property _2nd_Last_ReachColumn() As DataColumn
            Get
                Return Me.column_2nd_Last_Reach
            End Get
        End Property

        Friend ReadOnly Property _3rd_Last_ReachColumn() As DataColumn
            Get
                Return Me.column_3rd_Last_Reach
            End Get
        End Property

        Friend ReadOnly Property Web_SiteColumn() As DataColumn
            Get
                Return Me.columnWeb_Site
            End Get
        End Property

        Friend ReadOnly Property Ticker_SymbolColumn() As DataColumn
            Get
                Return Me.columnTicker_Symbol
            End Get
        End Property

        Friend ReadOnly Property Contact_TypeColumn() As DataColumn
            Get
                Return Me.columnContact_Type
            End Get
        End Property

        ''' <summary>
        ''' "E-mail Address" is the last column InitClass adds (ordinal 77), so its value is the
        ''' final element of the positional overload's ItemArray.
        ''' </summary>
        Friend ReadOnly Property _E_mail_AddressColumn() As DataColumn
            Get
                Return Me.column_E_mail_Address
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the given position. The cast succeeds because NewRowFromBuilder makes
        ''' every row created by NewRow an ACT_ContactRow. An index outside 0 to Rows.Count - 1
        ''' throws from the Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ACT_ContactRow
            Get
                Return CType(Me.Rows(index), ACT_ContactRow)
            End Get
        End Property

        ''' <summary>
        ''' Adds a row obtained from NewACT_ContactRow. Rows.Add throws if the row is already in
        ''' this table or belongs to another one, and it raises the changing and changed events with
        ''' the Add action.
        ''' </summary>
        Public Overloads Sub AddACT_ContactRow(ByVal row As ACT_ContactRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and adds a row from one argument per column, in exactly the order InitClass adds
        ''' the columns. Date parameters cannot carry DBNull, so every date column receives a value;
        ''' a Date argument left as Nothing stores DateTime.MinValue rather than a missing value.
        ''' </summary>
        Public Overloads Function AddACT_ContactRow( _
         ByVal Unique_Id As String, _
         ByVal Create_Timestamp As Date, _
         ByVal Edit_Timestamp As Date, _
         ByVal Merge_Timestamp As Date, _
         ByVal _Public_Private As String, _
         ByVal Record_Manager As String, _
         ByVal Company As String, _
         ByVal Contact As String, _
         ByVal Address_1 As String, _
         ByVal Address_2 As String, _
         ByVal Address_3 As String, _
         ByVal City As String, _
         ByVal State As String, _
         ByVal Zip As String, _
         ByVal Country As String, _
         ByVal _ID_Status As String, _
         ByVal Phone As String, _
         ByVal Fax As String, _
         ByVal Home_Phone As String, _
         ByVal Mobile_Phone As String, _
         ByVal Pager As String, _
         ByVal Salutation As String, _
         ByVal Last_Meeting As Date, _
         ByVal Last_Reach As Date, _
         ByVal Last_Attempt As Date, _
         ByVal Letter_Date As Date, _
         ByVal Title As String, _
         ByVal Assistant As String, _
         ByVal Last_Results As String, _
         ByVal Referred_By As String, _
         ByVal User_1 As String, _
         ByVal User_2 As String, _
         ByVal User_3 As String, _
         ByVal User_4 As String, _
         ByVal User_5 As String, _
         ByVal User_6 As String, _
         ByVal User_7 As String, _
         ByVal User_8 As String, _
         ByVal User_9 As String, _
         ByVal User_10 As String, _
         ByVal User_11 As String, _
         ByVal User_12 As String, _
         ByVal User_13 As String, _
         ByVal User_14 As String, _
         ByVal User_15 As String, _
         ByVal Home_Address_1 As String, _
         ByVal Home_Address_2 As String, _
         ByVal Home_City As String, _
         ByVal Home_State As String, _
         ByVal Home_Zip As String, _
         ByVal Home_Country As String, _
         ByVal Alt_Phone As String, _
         ByVal _2nd_Contact As String, _
         ByVal _2nd_Title As String, _
         ByVal _2nd_Phone As String, _
         ByVal _3rd_Contact As String, _
         ByVal _3rd_Title As String, _
         ByVal _3rd_Phone As String, _
         ByVal First_Name As String, _
         ByVal Last_Name As String, _
         ByVal _Phone_Ext_ As String, _
         ByVal _Fax_Ext_ As String, _
         ByVal _Alt_Phone_Ext_ As String, _
         ByVal _2nd_Phone_Ext_ As String, _
         ByVal _3rd_Phone_Ext_ As String, _
         ByVal _Asst__Title As String, _
         ByVal _Asst__Phone As String, _
         ByVal _Asst__Phone_Ext_ As String, _
         ByVal Department As String, _
         ByVal Spouse As String, _
         ByVal Record_Creator As String, _
         ByVal Owner As String, _
         ByVal _2nd_Last_Reach As Date, _
         ByVal _3rd_Last_Reach As Date, _
         ByVal Web_Site As String, _
         ByVal Ticker_Symbol As String, _
         ByVal Contact_Type As String, _
         ByVal _E_mail_Address As String) As ACT_ContactRow
            ' NewRow goes through NewRowFromBuilder, so the cast cannot fail; the new row is
            ' detached until it is added below.
            Dim rowACT_ContactRow As ACT_ContactRow = CType(Me.NewRow, ACT_ContactRow)
            ' Assigning ItemArray fills the columns by ordinal, not by name. For example,
            ' Last_Meeting is the 23rd argument, index 22, and lands in "Last Meeting" because
            ' that is the 23rd column InitClass adds. Swapping two parameters or reordering
            ' InitClass silently shifts values into the wrong columns, or fails conversion when a
            ' string meets a DateTime column.
            rowACT_ContactRow.ItemArray = New Object() {Unique_Id, Create_Timestamp, Edit_Timestamp, Merge_Timestamp, _Public_Private, Record_Manager, Company, Contact, Address_1, Address_2, Address_3, City, State, Zip, Country, _ID_Status, Phone, Fax, Home_Phone, Mobile_Phone, Pager, Salutation, Last_Meeting, Last_Reach, Last_Attempt, Letter_Date, Title, Assistant, Last_Results, Referred_By, User_1, User_2, User_3, User_4, User_5, User_6, User_7, User_8, User_9, User_10, User_11, User_12, User_13, User_14, User_15, Home_Address_1, Home_Address_2, Home_City, Home_State, Home_Zip, Home_Country, Alt_Phone, _2nd_Contact, _2nd_Title, _2nd_Phone, _3rd_Contact, _3rd_Title, _3rd_Phone, First_Name, Last_Name, _Phone_Ext_, _Fax_Ext_, _Alt_Phone_Ext_, _2nd_Phone_Ext_, _3rd_Phone_Ext_, _Asst__Title, _Asst__Phone, _Asst__Phone_Ext_, Department, Spouse, Record_Creator, Owner, _2nd_Last_Reach, _3rd_Last_Reach, Web_Site, Ticker_Symbol, Contact_Type, _E_mail_Address}
            ' Adding after the ItemArray assignment means the row is validated and the Add events
            ' fire with every value already set.
            Me.Rows.Add(rowACT_ContactRow)
            Return rowACT_ContactRow
        End Function

        ''' <summary>
        ''' Enumerates the Rows collection in its current order. That collection still holds rows
        ''' marked Deleted until AcceptChanges, and reading fields of those rows through the typed
        ''' properties throws.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema (columns and constraints, no rows) into a new instance
        ''' obtained from CreateInstance.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ACT_ContactDataTable = CType(MyBase.Clone, ACT_ContactDataTable)
            ' InitVars rebinds the cached column fields to the clone's own columns, so rows of the
            ' clone index with columns that belong to the clone.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Makes the base class's Clone and Copy produce this subclass instead of a plain
        ''' DataTable, which the cast in Clone depends on.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New ACT_ContactDataTable()
        End Function

        ''' <summary>
        ''' Re-reads each cached column field by name from the existing Columns collection instead
        ''' of creating columns. Each name must match the text used in InitClass;
        ''' DataColumnCollection returns Nothing for a name it cannot find, which leaves that field
        ''' Nothing without any error here.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnUnique_Id = Me.Columns("Unique Id")
            Me.columnCreate_Timestamp = Me.Columns("Create Timestamp")
            Me.columnEdit_Timestamp = Me.Columns("Edit Timestamp")
            Me.columnMerge_Timestamp = Me.Columns("Merge Timestamp")
            ' Names with slashes, periods and spaces such as "Public/Private" are valid DataColumn
            ' names; they only need to match InitClass text for text.
            Me.column_Public_Private = Me.Columns("Public/Private")
            Me.columnRecord_Manager = Me.Columns("Record Manager")
            Me.columnCompany = Me.Columns("Company")
            Me.columnContact = Me.Columns("Contact")
            Me.columnAddress_1 = Me.Columns("Address 1")
            Me.columnAddress_2 = Me.Columns("Address 2")
            Me.columnAddress_3 = Me.Columns("Address 3")
            Me.columnCity = Me.Columns("City")
            Me.columnState = Me.Columns("State")
            Me.columnZip = Me.Columns("Zip")
            Me.columnCountry = Me.Columns("Country")
            Me.column_ID_Status = Me.Columns("ID/Status")
            Me.columnPhone = Me.Columns("Phone")
            Me.columnFax = Me.Columns("Fax")
            Me.columnHome_Phone = Me.Columns("Home Phone")
            Me.columnMobile_Phone = Me.Columns("Mobile Phone")
            Me.columnPager = Me.Columns("Pager")
            Me.columnSalutation = Me.Columns("Salutation")
            Me.columnLast_Meeting = Me.Columns("Last Meeting")
            Me.columnLast_Reach = Me.Columns("Last Reach")
            Me.columnLast_Attempt = Me.Columns("Last Attempt")
            Me.columnLetter_Date = Me.Columns("Letter Date")
            Me.columnTitle = Me.Columns("Title")
            Me.columnAssistant = Me.Columns("Assistant")
            Me.columnLast_Results = Me.Columns("Last Results")
            Me.columnReferred_By = Me.Columns("Referred By")
            Me.columnUser_1 = Me.Columns("User 1")
            Me.columnUser_2 = Me.Columns("User 2")
            Me.columnUser_3 = Me.Columns("User 3")
            Me.columnUser_4 = Me.Columns("User 4")
            Me.columnUser_5 = Me.Columns("User 5")
            Me.columnUser_6 = Me.Columns("User 6")
            Me.columnUser_7 = Me.Columns("User 7")
            Me.columnUser_8 = Me.Columns("User 8")
            Me.columnUser_9 = Me.Columns("User 9")
            Me.columnUser_10 = Me.Columns("User 10")
            Me.columnUser_11 = Me.Columns("User 11")
            Me.columnUser_12 = Me.Columns("User 12")
            Me.columnUser_13 = Me.Columns("User 13")
            Me.columnUser_14 = Me.Columns("User 14")
            Me.columnUser_15 = Me.Columns("User 15")
            Me.columnHome_Address_1 = Me.Columns("Home Address 1")
            Me.columnHome_Address_2 = Me.Columns("Home Address 2")
            Me.columnHome_City = Me.Columns("Home City")
            Me.columnHome_State = Me.Columns("Home State")
            Me.columnHome_Zip = Me.Columns("Home Zip")
            Me.columnHome_Country = Me.Columns("Home Country")
            Me.columnAlt_Phone = Me.Columns("Alt Phone")
            Me.column_2nd_Contact = Me.Columns("2nd Contact")
            Me.column_2nd_Title = Me.Columns("2nd Title")
            Me.column_2nd_Phone = Me.Columns("2nd Phone")
            Me.column_3rd_Contact = Me.Columns("3rd Contact")
            Me.column_3rd_Title = Me.Columns("3rd Title")
            Me.column_3rd_Phone = Me.Columns("3rd Phone")
            Me.columnFirst_Name = Me.Columns("First Name")
            Me.columnLast_Name = Me.Columns("Last Name")
            ' The period is part of the column name, so a lookup of "Phone Ext" without it would
            ' find nothing.
            Me.column_Phone_Ext_ = Me.Columns("Phone Ext.")
            Me.column_Fax_Ext_ = Me.Columns("Fax Ext.")
            Me.column_Alt_Phone_Ext_ = Me.Columns("Alt Phone Ext.")
            Me.column_2nd_Phone_Ext_ = Me.Columns("2nd Phone Ext.")
            Me.column_3rd_Phone_Ext_ = Me.Columns("3rd Phone Ext.")
            Me.column_Asst__Title = Me.Columns("Asst. Title")
            Me.column_Asst__Phone = Me.Columns("Asst. Phone")
            Me.column_Asst__Phone_Ext_ = Me.Columns("Asst. Phone Ext.")
            Me.columnDepartment = Me.Columns("Department")
            Me.columnSpouse = Me.Columns("Spouse")
            Me.columnRecord_Creator = Me.Columns("Record Creator")
            Me.columnOwner = Me.Columns("Owner")
            Me.column_2nd_Last_Reach = Me.Columns("2nd Last Reach")
            Me.column_3rd_Last_Reach = Me.Columns("3rd Last Reach")
            Me.columnWeb_Site = Me.Columns("Web Site")
            Me.columnTicker_Symbol = Me.Columns("Ticker Symbol")
            Me.columnContact_Type = Me.Columns("Contact Type")
            ' This is the last lookup; after it, every cached field points at a column of this
            ' table, provided each name exists.
            Me.column_E_mail_Address = Me.Columns("E-mail Address")
        End Sub

        ''' <summary>
        ''' Creates all 78 columns and adds them in sequence, so the order of the Add calls fixes
        ''' each column's ordinal. The positional AddACT_ContactRow overload and any ItemArray
        ''' reader depend on that order. Every column uses MappingType.Element, so XML written from
        ''' the DataSet puts each value in its own child element.
        ''' </summary>
        Private Sub InitClass()
            ' The four-argument constructor sets name, type, no expression (Nothing) and mapping.
            ' With no expression the column stores values rather than computing them, and it
            ' allows DBNull by default.
            Me.columnUnique_Id = New DataColumn("Unique Id", GetType(System.String), Nothing, System.Data.MappingType.Element)
            ' Assigning the field before adding keeps field and collection pointing at the same
            ' object, which the column properties return.
            Me.Columns.Add(Me.columnUnique_Id)
            ' Create, Edit and Merge Timestamp are DateTime columns, so strings written to them
            ' must convert to a date or the assignment fails.
            Me.columnCreate_Timestamp = New DataColumn("Create Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCreate_Timestamp)
            Me.columnEdit_Timestamp = New DataColumn("Edit Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnEdit_Timestamp)
            Me.columnMerge_Timestamp = New DataColumn("Merge Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMerge_Timestamp)
            Me.column_Public_Private = New DataColumn("Public/Private", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Public_Private)
            Me.columnRecord_Manager = New DataColumn("Record Manager", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRecord_Manager)
            Me.columnCompany = New DataColumn("Company", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCompany)
            Me.columnContact = New DataColumn("Contact", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnContact)
            Me.columnAddress_1 = New DataColumn("Address 1", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAddress_1)
            Me.columnAddress_2 = New DataColumn("Address 2", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAddress_2)
            Me.columnAddress_3 = New DataColumn("Address 3", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAddress_3)
            Me.columnCity = New DataColumn("City", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCity)
            Me.columnState = New DataColumn("State", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnState)
            Me.columnZip = New DataColumn("Zip", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnZip)
            Me.columnCountry = New DataColumn("Country", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCountry)
            Me.column_ID_Status = New DataColumn("ID/Status", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_ID_Status)
            Me.columnPhone = New DataColumn("Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnPhone)
            Me.columnFax = New DataColumn("Fax", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnFax)
            Me.columnHome_Phone = New DataColumn("Home Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_Phone)
            Me.columnMobile_Phone = New DataColumn("Mobile Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMobile_Phone)
            Me.columnPager = New DataColumn("Pager", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnPager)
            Me.columnSalutation = New DataColumn("Salutation", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnSalutation)
            ' Last Meeting, Last Reach, Last Attempt and Letter Date are the other DateTime
            ' columns in the first group. Together with the three timestamps and the two later
            ' "Last Reach" columns they make up the 9 date columns.
            Me.columnLast_Meeting = New DataColumn("Last Meeting", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLast_Meeting)
            Me.columnLast_Reach = New DataColumn("Last Reach", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLast_Reach)
            Me.columnLast_Attempt = New DataColumn("Last Attempt", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLast_Attempt)
            Me.columnLetter_Date = New DataColumn("Letter Date", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLetter_Date)
            Me.columnTitle = New DataColumn("Title", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnTitle)
            Me.columnAssistant = New DataColumn("Assistant", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAssistant)
            Me.columnLast_Results = New DataColumn("Last Results", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLast_Results)
            Me.columnReferred_By = New DataColumn("Referred By", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnReferred_By)
            ' The fifteen "User" columns are identical free-form strings, at ordinals 30 through
            ' 44.
            Me.columnUser_1 = New DataColumn("User 1", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_1)
            Me.columnUser_2 = New DataColumn("User 2", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_2)
            Me.columnUser_3 = New DataColumn("User 3", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_3)
            Me.columnUser_4 = New DataColumn("User 4", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_4)
            Me.columnUser_5 = New DataColumn("User 5", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_5)
            Me.columnUser_6 = New DataColumn("User 6", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_6)
            Me.columnUser_7 = New DataColumn("User 7", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_7)
            Me.columnUser_8 = New DataColumn("User 8", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_8)
            Me.columnUser_9 = New DataColumn("User 9", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_9)
            Me.columnUser_10 = New DataColumn("User 10", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_10)
            Me.columnUser_11 = New DataColumn("User 11", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_11)
            Me.columnUser_12 = New DataColumn("User 12", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_12)
            Me.columnUser_13 = New DataColumn("User 13", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_13)
            Me.columnUser_14 = New DataColumn("User 14", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_14)
            Me.columnUser_15 = New DataColumn("User 15", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUser_15)
            Me.columnHome_Address_1 = New DataColumn("Home Address 1", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_Address_1)
            Me.columnHome_Address_2 = New DataColumn("Home Address 2", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_Address_2)
            Me.columnHome_City = New DataColumn("Home City", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_City)
            Me.columnHome_State = New DataColumn("Home State", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_State)
            Me.columnHome_Zip = New DataColumn("Home Zip", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_Zip)
            Me.columnHome_Country = New DataColumn("Home Country", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnHome_Country)
            Me.columnAlt_Phone = New DataColumn("Alt Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAlt_Phone)
            Me.column_2nd_Contact = New DataColumn("2nd Contact", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_2nd_Contact)
            Me.column_2nd_Title = New DataColumn("2nd Title", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_2nd_Title)
            Me.column_2nd_Phone = New DataColumn("2nd Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_2nd_Phone)
            Me.column_3rd_Contact = New DataColumn("3rd Contact", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_3rd_Contact)
            Me.column_3rd_Title = New DataColumn("3rd Title", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_3rd_Title)
            Me.column_3rd_Phone = New DataColumn("3rd Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_3rd_Phone)
            Me.columnFirst_Name = New DataColumn("First Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnFirst_Name)
            Me.columnLast_Name = New DataColumn("Last Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLast_Name)
            Me.column_Phone_Ext_ = New DataColumn("Phone Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Phone_Ext_)
            Me.column_Fax_Ext_ = New DataColumn("Fax Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Fax_Ext_)
            Me.column_Alt_Phone_Ext_ = New DataColumn("Alt Phone Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Alt_Phone_Ext_)
            Me.column_2nd_Phone_Ext_ = New DataColumn("2nd Phone Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_2nd_Phone_Ext_)
            Me.column_3rd_Phone_Ext_ = New DataColumn("3rd Phone Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_3rd_Phone_Ext_)
            Me.column_Asst__Title = New DataColumn("Asst. Title", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Asst__Title)
            Me.column_Asst__Phone = New DataColumn("Asst. Phone", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Asst__Phone)
            Me.column_Asst__Phone_Ext_ = New DataColumn("Asst. Phone Ext.", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Asst__Phone_Ext_)
            Me.columnDepartment = New DataColumn("Department", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDepartment)
            Me.columnSpouse = New DataColumn("Spouse", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnSpouse)
            Me.columnRecord_Creator = New DataColumn("Record Creator", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRecord_Creator)
            Me.columnOwner = New DataColumn("Owner", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnOwner)
            ' "2nd Last Reach" and "3rd Last Reach" are DateTime, unlike the other "2nd" and "3rd"
            ' columns, which are all strings.
            Me.column_2nd_Last_Reach = New DataColumn("2nd Last Reach", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_2nd_Last_Reach)
            Me.column_3rd_Last_Reach = New DataColumn("3rd Last Reach", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_3rd_Last_Reach)
            Me.columnWeb_Site = New DataColumn("Web Site", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnWeb_Site)
            Me.columnTicker_Symbol = New DataColumn("Ticker Symbol", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnTicker_Symbol)
            Me.columnContact_Type = New DataColumn("Contact Type", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnContact_Type)
            ' Added last, so "E-mail Address" has ordinal 77 and the table has 78 columns in
            ' total.
            Me.column_E_mail_Address = New DataColumn("E-mail Address", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_E_mail_Address)
        End Sub

        ''' <summary>
        ''' Returns a detached row carrying the columns' default values. It is not part of Rows
        ''' until passed to AddACT_ContactRow or Rows.Add, so it is not enumerated and raises no
        ''' events before then.
        ''' </summary>
        Public Function NewACT_ContactRow() As ACT_ContactRow
            Return CType(Me.NewRow, ACT_ContactRow)
        End Function

        ''' <summary>
        ''' DataTable calls this whenever it needs a new row object, which makes every row created
        ''' by NewRow an ACT_ContactRow; the typed casts throughout this code rely on that.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_ContactRow(builder)
        End Function

        ''' <summary>
        ''' Reports the row class to the base table so that row arrays it builds, such as the result
        ''' of Select, are created as ACT_ContactRow arrays and can be cast to that type.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_ContactRow)
        End Function

        ''' <summary>
        ''' The base call runs first, so handlers of the plain RowChanged event see the change
        ''' before handlers of the typed event.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' Tests the event's hidden delegate field, so no event-args object is allocated when
            ' nothing is subscribed.
            If (Not (Me.ACT_ContactRowChangedEvent) Is Nothing) Then
                ' Passes e.Action through unchanged, so typed handlers can tell an Add from a
                ' Change, Commit or Rollback, and they get the row already cast.
                RaiseEvent ACT_ContactRowChanged(Me, New ACT_ContactRowChangeEvent(CType(e.Row, ACT_ContactRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the change is applied, so an exception thrown by a typed handler here
        ''' stops the change from being applied.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.ACT_ContactRowChangingEvent) Is Nothing) Then
                RaiseEvent ACT_ContactRowChanging(Me, New ACT_ContactRowChangeEvent(CType(e.Row, ACT_ContactRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires after a row is deleted. If the row was only marked Deleted, its current values can
        ''' no longer be read through the typed properties, so handlers should use its key or
        ''' original version.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.ACT_ContactRowDeletedEvent) Is Nothing) Then
                RaiseEvent ACT_ContactRowDeleted(Me, New ACT_ContactRowChangeEvent(CType(e.Row, ACT_ContactRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before the delete takes effect, while the row's values are still readable through
        ''' the typed properties.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ACT_ContactRowDeletingEvent) Is Nothing) Then
                RaiseEvent ACT_ContactRowDeleting(Me, New ACT_ContactRowChangeEvent(CType(e.Row, ACT_ContactRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection at once instead of marking it Deleted,
        ''' so no pending deletion remains for a later save to act on. Removing a row that is not in
        ''' this table throws.
        ''' </summary>
        Public Sub RemoveACT_ContactRow(ByVal row As ACT_ContactRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

    <System.Diagnostics.DebuggerStepThrough()> _
    Partial Public Class ACT_ContactRow
        Inherits DataRow

        ''' <summary>
        ''' Cached in the constructor so that each property reaches its column through a field
        ''' instead of re-casting Me.Table on every access.
        ''' </summary>
        Private tableACT_Contact As ACT_ContactDataTable

        ''' <summary>
        ''' Called only through the table's NewRowFromBuilder; the builder ties the new row to the
        ''' table that requested it.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The cast holds because only ACT_ContactDataTable hands a builder to this
            ' constructor. The cached table is reused by every column property below.
            Me.tableACT_Contact = CType(Me.Table, ACT_ContactDataTable)
        End Sub

        ''' <summary>
        ''' Reads through the column object rather than by name or ordinal, so it keeps working if
        ''' columns move, as long as the table's cached field is set.
        ''' </summary>
        Public Property Unique_Id() As String
            Get
                ' A stored DBNull cannot convert to String, so CType throws InvalidCastException.
                ' Callers must test for DBNull before reading if the column may be empty.
                Try
                    Return CType(Me(Me.tableACT_Contact.Unique_IdColumn), String)
                Catch e As InvalidCastException
                    ' Rethrows as StrongTypingException with the cast failure as the inner
                    ' exception, so callers catch one exception type for every empty typed column.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Writes through the row indexer, which raises the table's RowChanging and
                ' RowChanged events with the Change action, or defers them while an edit is open
                ' with BeginEdit.
                Me(Me.tableACT_Contact.Unique_IdColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' DateTime column; reading a DBNull fails the same way as the String property, and the
        ''' Date return type has no empty value to fall back on.
        ''' </summary>
        Public Property Create_Timestamp() As Date
            Get
                Try
                    ' CType from a boxed DateTime is a direct unbox, so InvalidCastException here
                    ' means the stored value was DBNull, since the column accepts only DateTime
                    ' values.
                    Return CType(Me(Me.tableACT_Contact.Create_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' The Date parameter always carries a value, so this setter cannot clear the
                ' column back to DBNull.
                Me(Me.tableACT_Contact.Create_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Same read and write pattern as Create_Timestamp, against the "Edit Timestamp" column.
        ''' </summary>
        Public Property Edit_Timestamp() As Date
            Get
                Try
                    ' Fails with InvalidCastException when the row holds DBNull, which is turned
                    ' into StrongTypingException below.
                    Return CType(Me(Me.tableACT_Contact.Edit_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Contact.Edit_TimestampColumn) = Value
            End Set
        End Property

    End Class
End Class
