' The parts of the typed DataSet ACT_Schema that its eight ACT_Schema files lack: the row-changed
' delegates, the heads of the Contact and Activity tables, the NoteHistory table and its row
' constructor, the rest of the ListTable table and row, and the missing row-change event classes.
Partial Public Class ACT_Schema
    Inherits DataSet
    Public Delegate Sub ACT_ContactRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_ContactRowChangeEvent)
    Public Delegate Sub ACT_ActivityRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_ActivityRowChangeEvent)
    Public Delegate Sub ACT_SalesRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_SalesRowChangeEvent)
    Public Delegate Sub ACT_NoteHistoryRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_NoteHistoryRowChangeEvent)
    Public Delegate Sub ACT_EmailRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_EmailRowChangeEvent)
    Public Delegate Sub ACT_GroupRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_GroupRowChangeEvent)
    Public Delegate Sub ACT_GroupMembersRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_GroupMembersRowChangeEvent)
    Public Delegate Sub ACT_ListTableRowChangeEventHandler(ByVal sender As Object, ByVal e As ACT_ListTableRowChangeEvent)

    Partial Public Class ACT_ContactDataTable
        Private columnUnique_Id As DataColumn
        Private columnCreate_Timestamp As DataColumn
        Private columnEdit_Timestamp As DataColumn
        Private columnMerge_Timestamp As DataColumn
        Private column_Public_Private As DataColumn
        Private columnRecord_Manager As DataColumn
        Private columnCompany As DataColumn
        Private columnContact As DataColumn
        Private columnAddress_1 As DataColumn
        Private columnAddress_2 As DataColumn
        Private columnAddress_3 As DataColumn
        Private columnCity As DataColumn
        Private columnState As DataColumn
        Private columnZip As DataColumn
        Private columnCountry As DataColumn
        Private column_ID_Status As DataColumn
        Private columnPhone As DataColumn
        Private columnFax As DataColumn
        Private columnHome_Phone As DataColumn
        Private columnMobile_Phone As DataColumn
        Private columnPager As DataColumn
        Private columnSalutation As DataColumn
        Private columnLast_Meeting As DataColumn
        Private columnLast_Reach As DataColumn
        Private columnLast_Attempt As DataColumn
        Private columnLetter_Date As DataColumn
        Private columnTitle As DataColumn
        Private columnAssistant As DataColumn
        Private columnLast_Results As DataColumn
        Private columnReferred_By As DataColumn
        Private columnUser_1 As DataColumn
        Private columnUser_2 As DataColumn
        Private columnUser_3 As DataColumn
        Private columnUser_4 As DataColumn
        Private columnUser_5 As DataColumn
        Private columnUser_6 As DataColumn
        Private columnUser_7 As DataColumn
        Private columnUser_8 As DataColumn
        Private columnUser_9 As DataColumn
        Private columnUser_10 As DataColumn
        Private columnUser_11 As DataColumn
        Private columnUser_12 As DataColumn
        Private columnUser_13 As DataColumn
        Private columnUser_14 As DataColumn
        Private columnUser_15 As DataColumn
        Private columnHome_Address_1 As DataColumn
        Private columnHome_Address_2 As DataColumn
        Private columnHome_City As DataColumn
        Private columnHome_State As DataColumn
        Private columnHome_Zip As DataColumn
        Private columnHome_Country As DataColumn
        Private columnAlt_Phone As DataColumn
        Private column_2nd_Contact As DataColumn
        Private column_2nd_Title As DataColumn
        Private column_2nd_Phone As DataColumn
        Private column_3rd_Contact As DataColumn
        Private column_3rd_Title As DataColumn
        Private column_3rd_Phone As DataColumn
        Private columnFirst_Name As DataColumn
        Private columnLast_Name As DataColumn
        Private column_Phone_Ext_ As DataColumn
        Private column_Fax_Ext_ As DataColumn
        Private column_Alt_Phone_Ext_ As DataColumn
        Private column_2nd_Phone_Ext_ As DataColumn
        Private column_3rd_Phone_Ext_ As DataColumn
        Private column_Asst__Title As DataColumn
        Private column_Asst__Phone As DataColumn
        Private column_Asst__Phone_Ext_ As DataColumn
        Private columnDepartment As DataColumn
        Private columnSpouse As DataColumn
        Private columnRecord_Creator As DataColumn
        Private columnOwner As DataColumn
        Private column_2nd_Last_Reach As DataColumn
        Private column_3rd_Last_Reach As DataColumn
        Private columnWeb_Site As DataColumn
        Private columnTicker_Symbol As DataColumn
        Private columnContact_Type As DataColumn
        Private column_E_mail_Address As DataColumn

        Public Event ACT_ContactRowChanging As ACT_ContactRowChangeEventHandler
        Public Event ACT_ContactRowChanged As ACT_ContactRowChangeEventHandler
        Public Event ACT_ContactRowDeleting As ACT_ContactRowChangeEventHandler
        Public Event ACT_ContactRowDeleted As ACT_ContactRowChangeEventHandler

        Friend Sub New()
            MyBase.New("ACT_Contact")
            Me.InitClass()
        End Sub

        Friend ReadOnly Property Unique_IdColumn() As DataColumn
            Get
                Return Me.columnUnique_Id
            End Get
        End Property

        Friend ReadOnly Property Create_TimestampColumn() As DataColumn
            Get
                Return Me.columnCreate_Timestamp
            End Get
        End Property

        Friend ReadOnly Property Edit_TimestampColumn() As DataColumn
            Get
                Return Me.columnEdit_Timestamp
            End Get
        End Property

        Friend ReadOnly Property Merge_TimestampColumn() As DataColumn
            Get
                Return Me.columnMerge_Timestamp
            End Get
        End Property

        Friend ReadOnly Property _Public_PrivateColumn() As DataColumn
            Get
                Return Me.column_Public_Private
            End Get
        End Property

        Friend ReadOnly Property Record_ManagerColumn() As DataColumn
            Get
                Return Me.columnRecord_Manager
            End Get
        End Property

        Friend ReadOnly Property CompanyColumn() As DataColumn
            Get
                Return Me.columnCompany
            End Get
        End Property

        Friend ReadOnly Property ContactColumn() As DataColumn
            Get
                Return Me.columnContact
            End Get
        End Property

        Friend ReadOnly Property Address_1Column() As DataColumn
            Get
                Return Me.columnAddress_1
            End Get
        End Property

        Friend ReadOnly Property Address_2Column() As DataColumn
            Get
                Return Me.columnAddress_2
            End Get
        End Property

        Friend ReadOnly Property Address_3Column() As DataColumn
            Get
                Return Me.columnAddress_3
            End Get
        End Property

        Friend ReadOnly Property CityColumn() As DataColumn
            Get
                Return Me.columnCity
            End Get
        End Property

        Friend ReadOnly Property StateColumn() As DataColumn
            Get
                Return Me.columnState
            End Get
        End Property

        Friend ReadOnly Property ZipColumn() As DataColumn
            Get
                Return Me.columnZip
            End Get
        End Property

        Friend ReadOnly Property CountryColumn() As DataColumn
            Get
                Return Me.columnCountry
            End Get
        End Property

        Friend ReadOnly Property _ID_StatusColumn() As DataColumn
            Get
                Return Me.column_ID_Status
            End Get
        End Property

        Friend ReadOnly Property PhoneColumn() As DataColumn
            Get
                Return Me.columnPhone
            End Get
        End Property

        Friend ReadOnly Property FaxColumn() As DataColumn
            Get
                Return Me.columnFax
            End Get
        End Property

        Friend ReadOnly Property Home_PhoneColumn() As DataColumn
            Get
                Return Me.columnHome_Phone
            End Get
        End Property

        Friend ReadOnly Property Mobile_PhoneColumn() As DataColumn
            Get
                Return Me.columnMobile_Phone
            End Get
        End Property

        Friend ReadOnly Property PagerColumn() As DataColumn
            Get
                Return Me.columnPager
            End Get
        End Property

        Friend ReadOnly Property SalutationColumn() As DataColumn
            Get
                Return Me.columnSalutation
            End Get
        End Property

        Friend ReadOnly Property Last_MeetingColumn() As DataColumn
            Get
                Return Me.columnLast_Meeting
            End Get
        End Property

        Friend ReadOnly Property Last_ReachColumn() As DataColumn
            Get
                Return Me.columnLast_Reach
            End Get
        End Property

        Friend ReadOnly Property Last_AttemptColumn() As DataColumn
            Get
                Return Me.columnLast_Attempt
            End Get
        End Property

        Friend ReadOnly Property Letter_DateColumn() As DataColumn
            Get
                Return Me.columnLetter_Date
            End Get
        End Property

        Friend ReadOnly Property TitleColumn() As DataColumn
            Get
                Return Me.columnTitle
            End Get
        End Property

        Friend ReadOnly Property AssistantColumn() As DataColumn
            Get
                Return Me.columnAssistant
            End Get
        End Property

        Friend ReadOnly Property Last_ResultsColumn() As DataColumn
            Get
                Return Me.columnLast_Results
            End Get
        End Property

        Friend ReadOnly Property Referred_ByColumn() As DataColumn
            Get
                Return Me.columnReferred_By
            End Get
        End Property

        Friend ReadOnly Property User_1Column() As DataColumn
            Get
                Return Me.columnUser_1
            End Get
        End Property

        Friend ReadOnly Property User_2Column() As DataColumn
            Get
                Return Me.columnUser_2
            End Get
        End Property

        Friend ReadOnly Property User_3Column() As DataColumn
            Get
                Return Me.columnUser_3
            End Get
        End Property

        Friend ReadOnly Property User_4Column() As DataColumn
            Get
                Return Me.columnUser_4
            End Get
        End Property

        Friend ReadOnly Property User_5Column() As DataColumn
            Get
                Return Me.columnUser_5
            End Get
        End Property

        Friend ReadOnly Property User_6Column() As DataColumn
            Get
                Return Me.columnUser_6
            End Get
        End Property

        Friend ReadOnly Property User_7Column() As DataColumn
            Get
                Return Me.columnUser_7
            End Get
        End Property

        Friend ReadOnly Property User_8Column() As DataColumn
            Get
                Return Me.columnUser_8
            End Get
        End Property

        Friend ReadOnly Property User_9Column() As DataColumn
            Get
                Return Me.columnUser_9
            End Get
        End Property

        Friend ReadOnly Property User_10Column() As DataColumn
            Get
                Return Me.columnUser_10
            End Get
        End Property

        Friend ReadOnly Property User_11Column() As DataColumn
            Get
                Return Me.columnUser_11
            End Get
        End Property

        Friend ReadOnly Property User_12Column() As DataColumn
            Get
                Return Me.columnUser_12
            End Get
        End Property

        Friend ReadOnly Property User_13Column() As DataColumn
            Get
                Return Me.columnUser_13
            End Get
        End Property

        Friend ReadOnly Property User_14Column() As DataColumn
            Get
                Return Me.columnUser_14
            End Get
        End Property

        Friend ReadOnly Property User_15Column() As DataColumn
            Get
                Return Me.columnUser_15
            End Get
        End Property

        Friend ReadOnly Property Home_Address_1Column() As DataColumn
            Get
                Return Me.columnHome_Address_1
            End Get
        End Property

        Friend ReadOnly Property Home_Address_2Column() As DataColumn
            Get
                Return Me.columnHome_Address_2
            End Get
        End Property

        Friend ReadOnly Property Home_CityColumn() As DataColumn
            Get
                Return Me.columnHome_City
            End Get
        End Property

        Friend ReadOnly Property Home_StateColumn() As DataColumn
            Get
                Return Me.columnHome_State
            End Get
        End Property

        Friend ReadOnly Property Home_ZipColumn() As DataColumn
            Get
                Return Me.columnHome_Zip
            End Get
        End Property

        Friend ReadOnly Property Home_CountryColumn() As DataColumn
            Get
                Return Me.columnHome_Country
            End Get
        End Property

        Friend ReadOnly Property Alt_PhoneColumn() As DataColumn
            Get
                Return Me.columnAlt_Phone
            End Get
        End Property

        Friend ReadOnly Property _2nd_ContactColumn() As DataColumn
            Get
                Return Me.column_2nd_Contact
            End Get
        End Property

        Friend ReadOnly Property _2nd_TitleColumn() As DataColumn
            Get
                Return Me.column_2nd_Title
            End Get
        End Property

        Friend ReadOnly Property _2nd_PhoneColumn() As DataColumn
            Get
                Return Me.column_2nd_Phone
            End Get
        End Property

        Friend ReadOnly Property _3rd_ContactColumn() As DataColumn
            Get
                Return Me.column_3rd_Contact
            End Get
        End Property
    End Class

    Partial Public Class ACT_ActivityDataTable
        Private columnUnique_Id As DataColumn
        Private columnCreate_Timestamp As DataColumn
        Private columnEdit_Timestamp As DataColumn
        Private columnMerge_Timestamp As DataColumn
        Private column_Public_Private As DataColumn
        Private columnType As DataColumn
        Private columnPriority As DataColumn
        Private columnRegarding As DataColumn
        Private column_Date_Time As DataColumn
        Private columnEnd_Time As DataColumn
        Private columnDuration As DataColumn
        Private columnTimeless_Status As DataColumn
        Private columnLead_Time As DataColumn
        Private columnAlarm_Status As DataColumn
        Private columnBanner_Color As DataColumn
        Private column_E_mail_Status As DataColumn
        Private columnRecurring_Map As DataColumn
        Private columnScheduled_For As DataColumn
        Private columnScheduled_By As DataColumn
        Private columnGroup As DataColumn
        Private columnScheduled_With As DataColumn
        Private columnCleared_Status As DataColumn
        Private columnRecurring_Identifier As DataColumn
        Private columnRecurring_Exceptions As DataColumn
        Private columnException_Date As DataColumn
        Private columnDetails As DataColumn
        Private columnContact_Count As DataColumn
        Private columnTotal_Duration As DataColumn

        Public Event ACT_ActivityRowChanging As ACT_ActivityRowChangeEventHandler
        Public Event ACT_ActivityRowChanged As ACT_ActivityRowChangeEventHandler
        Public Event ACT_ActivityRowDeleting As ACT_ActivityRowChangeEventHandler
        Public Event ACT_ActivityRowDeleted As ACT_ActivityRowChangeEventHandler

        Friend Sub New()
            MyBase.New("ACT_Activity")
            Me.InitClass()
        End Sub

        Friend ReadOnly Property Unique_IdColumn() As DataColumn
            Get
                Return Me.columnUnique_Id
            End Get
        End Property

        Friend ReadOnly Property Create_TimestampColumn() As DataColumn
            Get
                Return Me.columnCreate_Timestamp
            End Get
        End Property

        Friend ReadOnly Property Edit_TimestampColumn() As DataColumn
            Get
                Return Me.columnEdit_Timestamp
            End Get
        End Property

        Friend ReadOnly Property Merge_TimestampColumn() As DataColumn
            Get
                Return Me.columnMerge_Timestamp
            End Get
        End Property

        Friend ReadOnly Property _Public_PrivateColumn() As DataColumn
            Get
                Return Me.column_Public_Private
            End Get
        End Property

        Friend ReadOnly Property TypeColumn() As DataColumn
            Get
                Return Me.columnType
            End Get
        End Property

        Friend ReadOnly Property PriorityColumn() As DataColumn
            Get
                Return Me.columnPriority
            End Get
        End Property

        Friend ReadOnly Property RegardingColumn() As DataColumn
            Get
                Return Me.columnRegarding
            End Get
        End Property

        Friend ReadOnly Property _Date_TimeColumn() As DataColumn
            Get
                Return Me.column_Date_Time
            End Get
        End Property

        Friend ReadOnly Property End_TimeColumn() As DataColumn
            Get
                Return Me.columnEnd_Time
            End Get
        End Property

        Friend ReadOnly Property DurationColumn() As DataColumn
            Get
                Return Me.columnDuration
            End Get
        End Property

        Friend ReadOnly Property Timeless_StatusColumn() As DataColumn
            Get
                Return Me.columnTimeless_Status
            End Get
        End Property

        Friend ReadOnly Property Lead_TimeColumn() As DataColumn
            Get
                Return Me.columnLead_Time
            End Get
        End Property

        Friend ReadOnly Property Alarm_StatusColumn() As DataColumn
            Get
                Return Me.columnAlarm_Status
            End Get
        End Property

        Friend ReadOnly Property Banner_ColorColumn() As DataColumn
            Get
                Return Me.columnBanner_Color
            End Get
        End Property

        Friend ReadOnly Property _E_mail_StatusColumn() As DataColumn
            Get
                Return Me.column_E_mail_Status
            End Get
        End Property

        Friend ReadOnly Property Recurring_MapColumn() As DataColumn
            Get
                Return Me.columnRecurring_Map
            End Get
        End Property

        Friend ReadOnly Property Scheduled_ForColumn() As DataColumn
            Get
                Return Me.columnScheduled_For
            End Get
        End Property

        Friend ReadOnly Property Scheduled_ByColumn() As DataColumn
            Get
                Return Me.columnScheduled_By
            End Get
        End Property

        Friend ReadOnly Property GroupColumn() As DataColumn
            Get
                Return Me.columnGroup
            End Get
        End Property

        Friend ReadOnly Property Scheduled_WithColumn() As DataColumn
            Get
                Return Me.columnScheduled_With
            End Get
        End Property

        Friend ReadOnly Property Cleared_StatusColumn() As DataColumn
            Get
                Return Me.columnCleared_Status
            End Get
        End Property

        Friend ReadOnly Property Recurring_IdentifierColumn() As DataColumn
            Get
                Return Me.columnRecurring_Identifier
            End Get
        End Property

        Friend ReadOnly Property Recurring_ExceptionsColumn() As DataColumn
            Get
                Return Me.columnRecurring_Exceptions
            End Get
        End Property

        Friend ReadOnly Property Exception_DateColumn() As DataColumn
            Get
                Return Me.columnException_Date
            End Get
        End Property

        Friend ReadOnly Property DetailsColumn() As DataColumn
            Get
                Return Me.columnDetails
            End Get
        End Property

        Friend ReadOnly Property Contact_CountColumn() As DataColumn
            Get
                Return Me.columnContact_Count
            End Get
        End Property

        Friend ReadOnly Property Total_DurationColumn() As DataColumn
            Get
                Return Me.columnTotal_Duration
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
    End Class

    <DebuggerStepThrough()> _
    Public Class ACT_ContactRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_ContactRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ACT_ContactRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_ContactRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    <DebuggerStepThrough()> _
    Public Class ACT_SalesRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_SalesRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ACT_SalesRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_SalesRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    <DebuggerStepThrough()> _
    Public Class ACT_ListTableRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_ListTableRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ACT_ListTableRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_ListTableRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Public Class ACT_NoteHistoryDataTable
        Inherits DataTable
        Implements IEnumerable

        Private columnUnique_Id As DataColumn
        Private columnCreate_Timestamp As DataColumn
        Private columnEdit_Timestamp As DataColumn
        Private columnMerge_Timestamp As DataColumn
        Private columnType As DataColumn
        Private columnRegarding As DataColumn
        Private column_Date_Time As DataColumn
        Private columnAttachment As DataColumn
        Private columnContact As DataColumn
        Private columnGroup As DataColumn

        Friend Sub New()
            MyBase.New("ACT_NoteHistory")
            Me.InitClass()
        End Sub

        Friend ReadOnly Property Merge_TimestampColumn() As DataColumn
            Get
                Return Me.columnMerge_Timestamp
            End Get
        End Property

        Friend ReadOnly Property TypeColumn() As DataColumn
            Get
                Return Me.columnType
            End Get
        End Property

        Friend ReadOnly Property RegardingColumn() As DataColumn
            Get
                Return Me.columnRegarding
            End Get
        End Property

        Friend ReadOnly Property _Date_TimeColumn() As DataColumn
            Get
                Return Me.column_Date_Time
            End Get
        End Property

        Friend ReadOnly Property AttachmentColumn() As DataColumn
            Get
                Return Me.columnAttachment
            End Get
        End Property

        Friend ReadOnly Property ContactColumn() As DataColumn
            Get
                Return Me.columnContact
            End Get
        End Property

        Friend ReadOnly Property GroupColumn() As DataColumn
            Get
                Return Me.columnGroup
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        Private Sub InitClass()
            Me.columnUnique_Id = New DataColumn("Unique Id", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnUnique_Id)
            Me.columnCreate_Timestamp = New DataColumn("Create Timestamp", GetType(System.DateTime), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnCreate_Timestamp)
            Me.columnEdit_Timestamp = New DataColumn("Edit Timestamp", GetType(System.DateTime), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnEdit_Timestamp)
            Me.columnMerge_Timestamp = New DataColumn("Merge Timestamp", GetType(System.DateTime), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnMerge_Timestamp)
            Me.columnType = New DataColumn("Type", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnType)
            Me.columnRegarding = New DataColumn("Regarding", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnRegarding)
            Me.column_Date_Time = New DataColumn("Date/Time", GetType(System.DateTime), Nothing, MappingType.Element)
            Me.Columns.Add(Me.column_Date_Time)
            Me.columnAttachment = New DataColumn("Attachment", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnAttachment)
            Me.columnContact = New DataColumn("Contact", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnContact)
            Me.columnGroup = New DataColumn("Group", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnGroup)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_NoteHistoryRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_NoteHistoryRow)
        End Function
    End Class

    Partial Public Class ACT_NoteHistoryRow
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableACT_NoteHistory = CType(Me.Table, ACT_NoteHistoryDataTable)
        End Sub
    End Class

    Partial Public Class ACT_ListTableDataTable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        Private Sub InitClass()
            Me.columnUnique_Id = New DataColumn("Unique Id", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnUnique_Id)
            Me.columnDirectory_Type = New DataColumn("Directory Type", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnDirectory_Type)
            Me.columnDirectory_Name = New DataColumn("Directory Name", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnDirectory_Name)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_ListTableRow(builder)
        End Function
    End Class

    Public Class ACT_ListTableRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
    End Class
End Class
