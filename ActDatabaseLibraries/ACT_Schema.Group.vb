' Defines a typed ADO.NET table and row pair for group records. ACT_GroupDataTable builds a fixed
' set of 33 columns, creates typed rows and re-raises the base row events with typed arguments.
' ACT_GroupRow wraps each record with strongly typed getters and setters. Rows are built by NewRow
' through NewRowFromBuilder, and each ACT_GroupRow keeps its owning table so its properties can
' find their DataColumn through the table's Friend accessors. The column fields are state that
' both classes share: InitClass creates them on a new table and InitVars rebinds them by name
' after cloning, so names and order in those two methods and in AddACT_GroupRow must stay in step.
' Reading a null cell through a row property raises StrongTypingException.
Partial Public Class ACT_Schema
    Inherits System.Data.DataSet

    Partial Public Class ACT_GroupDataTable
        Inherits System.Data.DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Each Friend column accessor returns the field cached by InitClass or InitVars rather
        ''' than looking the column up by name on every call. The row properties call these
        ''' accessors on every get and set. If neither init method has run on this instance, the
        ''' field and the returned value are Nothing.
        ''' </summary>
        Friend ReadOnly Property User_2Column() As System.Data.DataColumn
            Get
                ' Returns the "User 2" column; the field name and the DataColumn name differ only
                ' in the underscore.
                Return Me.columnUser_2
            End Get
        End Property

        Friend ReadOnly Property User_3Column() As System.Data.DataColumn
            Get
                Return Me.columnUser_3
            End Get
        End Property

        ''' <summary>
        ''' Accessors appear in a different order from the columns in InitClass; only InitClass
        ''' decides column positions, which AddACT_GroupRow depends on.
        ''' </summary>
        Friend ReadOnly Property User_4Column() As System.Data.DataColumn
            Get
                Return Me.columnUser_4
            End Get
        End Property

        ''' <summary>
        ''' "Description" sits between "User 4" and "User 5" in the column order, so it must stay
        ''' there in the positional array built by AddACT_GroupRow.
        ''' </summary>
        Friend ReadOnly Property DescriptionColumn() As System.Data.DataColumn
            Get
                Return Me.columnDescription
            End Get
        End Property

        Friend ReadOnly Property User_5Column() As System.Data.DataColumn
            Get
                Return Me.columnUser_5
            End Get
        End Property

        Friend ReadOnly Property User_6Column() As System.Data.DataColumn
            Get
                Return Me.columnUser_6
            End Get
        End Property

        ''' <summary>
        ''' Record_Creator's getter on the row class reads its DataColumn through this accessor.
        ''' </summary>
        Friend ReadOnly Property Record_CreatorColumn() As System.Data.DataColumn
            Get
                Return Me.columnRecord_Creator
            End Get
        End Property

        ''' <summary>
        ''' Parent ID is stored as String like most columns here; no relation or constraint links it
        ''' to another row in this table.
        ''' </summary>
        Friend ReadOnly Property Parent_IDColumn() As System.Data.DataColumn
            Get
                Return Me.columnParent_ID
            End Get
        End Property

        ''' <summary>
        ''' Group Level is a String column, so it accepts and returns text and does no numeric range
        ''' checking.
        ''' </summary>
        Friend ReadOnly Property Group_LevelColumn() As System.Data.DataColumn
            Get
                Return Me.columnGroup_Level
            End Get
        End Property

        ''' <summary>
        ''' The field and accessor carry a leading underscore, but InitClass and InitVars name the
        ''' DataColumn plain "Region", and InitVars rebinds by that name.
        ''' </summary>
        Friend ReadOnly Property _RegionColumn() As System.Data.DataColumn
            Get
                Return Me.column_Region
            End Get
        End Property

        Friend ReadOnly Property IndustryColumn() As System.Data.DataColumn
            Get
                Return Me.columnIndustry
            End Get
        End Property

        ''' <summary>
        ''' SIC Code is kept as String, so values such as leading-zero codes are stored exactly as
        ''' given.
        ''' </summary>
        Friend ReadOnly Property SIC_CodeColumn() As System.Data.DataColumn
            Get
                Return Me.columnSIC_Code
            End Get
        End Property

        ''' <summary>
        ''' Number of Employees is a String column despite its numeric meaning; callers must parse
        ''' it themselves.
        ''' </summary>
        Friend ReadOnly Property Number_of_EmployeesColumn() As System.Data.DataColumn
            Get
                Return Me.columnNumber_of_Employees
            End Get
        End Property

        ''' <summary>
        ''' Revenue is the only Decimal column, so the typed Add overload takes it as Decimal while
        ''' every other non-date value is a String.
        ''' </summary>
        Friend ReadOnly Property RevenueColumn() As System.Data.DataColumn
            Get
                Return Me.columnRevenue
            End Get
        End Property

        ''' <summary>
        ''' Contact Count is stored as String, like Number of Employees.
        ''' </summary>
        Friend ReadOnly Property Contact_CountColumn() As System.Data.DataColumn
            Get
                Return Me.columnContact_Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the Int32 auto-increment column that InitClass makes the table's primary key.
        ''' </summary>
        Friend ReadOnly Property ACT_Group_IdColumn() As System.Data.DataColumn
            Get
                Return Me.columnACT_Group_Id
            End Get
        End Property

        ''' <summary>
        ''' Casts the base row to ACT_GroupRow. The cast holds because NewRowFromBuilder creates
        ''' every row of this table as ACT_GroupRow. An index outside 0 to Rows.Count - 1 throws
        ''' from the underlying DataRowCollection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ACT_GroupRow
            Get
                Return CType(Me.Rows(index), ACT_GroupRow)
            End Get
        End Property

        ''' <summary>
        ''' The row must come from this table, for example through NewACT_GroupRow. Adding it checks
        ''' the unique key on ACT_Group_Id and raises the changing and changed events.
        ''' </summary>
        Public Overloads Sub AddACT_GroupRow(ByVal row As ACT_GroupRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds a row from one argument per user column in InitClass order, then adds it. The
        ''' generated key column has no parameter.
        ''' </summary>
        Public Overloads Function AddACT_GroupRow(ByVal Unique_Id As String, ByVal Create_Timestamp As Date, ByVal Edit_Timestamp As Date, ByVal Merge_Timestamp As Date, ByVal _Public_Private As String, ByVal Record_Manager As String, ByVal Group_Name As String, ByVal Division As String, ByVal Address_1 As String, ByVal Address_2 As String, ByVal Address_3 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String, ByVal Priority As String, ByVal User_1 As String, ByVal User_2 As String, ByVal User_3 As String, ByVal User_4 As String, ByVal Description As String, ByVal User_5 As String, ByVal User_6 As String, ByVal Record_Creator As String, ByVal Parent_ID As String, ByVal Group_Level As String, ByVal _Region As String, ByVal Industry As String, ByVal SIC_Code As String, ByVal Number_of_Employees As String, ByVal Revenue As Decimal, ByVal Contact_Count As String) As ACT_GroupRow
            Dim rowACT_GroupRow As ACT_GroupRow = CType(Me.NewRow, ACT_GroupRow)
            ' ItemArray is positional, so the 32 arguments must match the first 32 columns in
            ' InitClass order, with Nothing for the 33rd, ACT_Group_Id. Nothing leaves that column
            ' at the value NewRow already set, which for this AutoIncrement column is the next
            ' generated number. With the default seed of 0 and step of 1, a new table gets 0 for
            ' its first row and 1 for its second. A value of the wrong type in any slot, such as
            ' text in a Date slot, throws before the row is added.
            rowACT_GroupRow.ItemArray = New Object() {Unique_Id, Create_Timestamp, Edit_Timestamp, Merge_Timestamp, _Public_Private, Record_Manager, Group_Name, Division, Address_1, Address_2, Address_3, City, State, Zip, Country, Priority, User_1, User_2, User_3, User_4, Description, User_5, User_6, Record_Creator, Parent_ID, Group_Level, _Region, Industry, SIC_Code, Number_of_Employees, Revenue, Contact_Count, Nothing}
            ' Adding the row raises the changing and changed events overridden below, so handlers
            ' see it before it is returned.
            Me.Rows.Add(rowACT_GroupRow)
            Return rowACT_GroupRow
        End Function

        ''' <summary>
        ''' Enumerates the base row collection. Each item is an ACT_GroupRow typed as Object, so For
        ''' Each callers must cast or declare the loop variable as ACT_GroupRow.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema into an instance obtained from CreateInstance, which
        ''' leaves the typed column fields of that copy unset. InitVars must run before the clone is
        ''' returned, or the clone's accessors would return Nothing.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As ACT_GroupDataTable = CType(MyBase.Clone, ACT_GroupDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Overriding this makes base operations such as Clone produce an ACT_GroupDataTable rather
        ''' than a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New ACT_GroupDataTable
        End Function

        ''' <summary>
        ''' Rebinds every column field by its DataColumn name on a table whose columns already
        ''' exist, as after Clone. Each string must equal the name used in InitClass exactly,
        ''' including spaces and the "/" in "Public/Private". A mismatched name leaves that field
        ''' Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnUnique_Id = MyBase.Columns("Unique Id")
            Me.columnCreate_Timestamp = MyBase.Columns("Create Timestamp")
            Me.columnEdit_Timestamp = MyBase.Columns("Edit Timestamp")
            Me.columnMerge_Timestamp = MyBase.Columns("Merge Timestamp")
            Me.column_Public_Private = MyBase.Columns("Public/Private")
            Me.columnRecord_Manager = MyBase.Columns("Record Manager")
            Me.columnGroup_Name = MyBase.Columns("Group Name")
            Me.columnDivision = MyBase.Columns("Division")
            Me.columnAddress_1 = MyBase.Columns("Address 1")
            Me.columnAddress_2 = MyBase.Columns("Address 2")
            Me.columnAddress_3 = MyBase.Columns("Address 3")
            Me.columnCity = MyBase.Columns("City")
            Me.columnState = MyBase.Columns("State")
            Me.columnZip = MyBase.Columns("Zip")
            Me.columnCountry = MyBase.Columns("Country")
            Me.columnPriority = MyBase.Columns("Priority")
            Me.columnUser_1 = MyBase.Columns("User 1")
            Me.columnUser_2 = MyBase.Columns("User 2")
            Me.columnUser_3 = MyBase.Columns("User 3")
            Me.columnUser_4 = MyBase.Columns("User 4")
            Me.columnDescription = MyBase.Columns("Description")
            Me.columnUser_5 = MyBase.Columns("User 5")
            Me.columnUser_6 = MyBase.Columns("User 6")
            Me.columnRecord_Creator = MyBase.Columns("Record Creator")
            Me.columnParent_ID = MyBase.Columns("Parent ID")
            Me.columnGroup_Level = MyBase.Columns("Group Level")
            Me.column_Region = MyBase.Columns("Region")
            Me.columnIndustry = MyBase.Columns("Industry")
            Me.columnSIC_Code = MyBase.Columns("SIC Code")
            Me.columnNumber_of_Employees = MyBase.Columns("Number of Employees")
            Me.columnRevenue = MyBase.Columns("Revenue")
            Me.columnContact_Count = MyBase.Columns("Contact Count")
            Me.columnACT_Group_Id = MyBase.Columns("ACT_Group_Id")
        End Sub

        ''' <summary>
        ''' Creates all 33 columns and adds them in the order that fixes ItemArray positions. It
        ''' ends by setting up the ACT_Group_Id key. Every column but Revenue and the key is String
        ''' or DateTime, and all use Element mapping except the key.
        ''' </summary>
        Private Sub InitClass()
            ' Passing Nothing as the expression makes this a stored column rather than a computed
            ' one; the same holds for every column below.
            Me.columnUnique_Id = New System.Data.DataColumn("Unique Id", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUnique_Id)
            Me.columnCreate_Timestamp = New System.Data.DataColumn("Create Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCreate_Timestamp)
            Me.columnEdit_Timestamp = New System.Data.DataColumn("Edit Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEdit_Timestamp)
            Me.columnMerge_Timestamp = New System.Data.DataColumn("Merge Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMerge_Timestamp)
            Me.column_Public_Private = New System.Data.DataColumn("Public/Private", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.column_Public_Private)
            Me.columnRecord_Manager = New System.Data.DataColumn("Record Manager", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRecord_Manager)
            Me.columnGroup_Name = New System.Data.DataColumn("Group Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroup_Name)
            Me.columnDivision = New System.Data.DataColumn("Division", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDivision)
            Me.columnAddress_1 = New System.Data.DataColumn("Address 1", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAddress_1)
            Me.columnAddress_2 = New System.Data.DataColumn("Address 2", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAddress_2)
            Me.columnAddress_3 = New System.Data.DataColumn("Address 3", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAddress_3)
            Me.columnCity = New System.Data.DataColumn("City", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCity)
            Me.columnState = New System.Data.DataColumn("State", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnState)
            Me.columnZip = New System.Data.DataColumn("Zip", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnZip)
            Me.columnCountry = New System.Data.DataColumn("Country", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCountry)
            Me.columnPriority = New System.Data.DataColumn("Priority", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPriority)
            Me.columnUser_1 = New System.Data.DataColumn("User 1", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_1)
            Me.columnUser_2 = New System.Data.DataColumn("User 2", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_2)
            Me.columnUser_3 = New System.Data.DataColumn("User 3", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_3)
            Me.columnUser_4 = New System.Data.DataColumn("User 4", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_4)
            Me.columnDescription = New System.Data.DataColumn("Description", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDescription)
            Me.columnUser_5 = New System.Data.DataColumn("User 5", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_5)
            Me.columnUser_6 = New System.Data.DataColumn("User 6", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUser_6)
            Me.columnRecord_Creator = New System.Data.DataColumn("Record Creator", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRecord_Creator)
            Me.columnParent_ID = New System.Data.DataColumn("Parent ID", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnParent_ID)
            Me.columnGroup_Level = New System.Data.DataColumn("Group Level", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroup_Level)
            Me.column_Region = New System.Data.DataColumn("Region", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.column_Region)
            Me.columnIndustry = New System.Data.DataColumn("Industry", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIndustry)
            Me.columnSIC_Code = New System.Data.DataColumn("SIC Code", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSIC_Code)
            Me.columnNumber_of_Employees = New System.Data.DataColumn("Number of Employees", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNumber_of_Employees)
            ' Revenue is the 31st column, matching the Revenue Decimal parameter that precedes
            ' Contact_Count in AddACT_GroupRow.
            Me.columnRevenue = New System.Data.DataColumn("Revenue", GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRevenue)
            Me.columnContact_Count = New System.Data.DataColumn("Contact Count", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnContact_Count)
            ' The key column is Int32 and uses MappingType.Hidden instead of Element, unlike the
            ' user columns.
            Me.columnACT_Group_Id = New System.Data.DataColumn("ACT_Group_Id", GetType(System.Int32), Nothing, System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnACT_Group_Id)
            ' The third argument True makes this unique constraint the table's primary key on
            ' ACT_Group_Id. Any add or edit that would give two rows the same key throws
            ' ConstraintException.
            Me.Constraints.Add(New System.Data.UniqueConstraint("Constraint1", New System.Data.DataColumn() {Me.columnACT_Group_Id}, True))
            ' AutoIncrement lets NewRow fill the key, which is why AddACT_GroupRow passes Nothing
            ' for it. The seed and step are left at their defaults.
            Me.columnACT_Group_Id.AutoIncrement = True
            ' Disallowing DBNull keeps every row's key present, as the primary key requires.
            Me.columnACT_Group_Id.AllowDBNull = False
            Me.columnACT_Group_Id.Unique = True
        End Sub

        ''' <summary>
        ''' Creates a detached ACT_GroupRow with the schema and a generated key. It is not in Rows
        ''' until passed to AddACT_GroupRow.
        ''' </summary>
        Public Function NewACT_GroupRow() As ACT_GroupRow
            Return CType(Me.NewRow, ACT_GroupRow)
        End Function

        ''' <summary>
        ''' The base NewRow routes through here, so every row this table creates is an ACT_GroupRow;
        ''' the Item cast and the row constructor rely on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New ACT_GroupRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base table the row type it produces, consistent with NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_GroupRow)
        End Function

        ''' <summary>
        ''' Runs the base handling first, so the untyped RowChanged event fires before the typed
        ''' ACT_GroupRowChanged event. The cast holds because every row in this table is an
        ''' ACT_GroupRow.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ACT_GroupRowChanged(Me, New ACT_GroupRowChangeEvent(CType(e.Row, ACT_GroupRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raises the typed changing event after the base one. An exception thrown by either
        ''' handler stops the pending change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ACT_GroupRowChanging(Me, New ACT_GroupRowChangeEvent(CType(e.Row, ACT_GroupRow), e.Action))
        End Sub

        ''' <summary>
        ''' Fires after a delete. The row is then in the Deleted state, so reading its column values
        ''' through the typed properties throws.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ACT_GroupRowDeleted(Me, New ACT_GroupRowChangeEvent(CType(e.Row, ACT_GroupRow), e.Action))
        End Sub

        ''' <summary>
        ''' Fires before a delete while the row's values are still readable, after the untyped
        ''' RowDeleting event.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ACT_GroupRowDeleting(Me, New ACT_GroupRowChangeEvent(CType(e.Row, ACT_GroupRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row outright instead of marking it Deleted, so no pending
        ''' delete stays in the table to be written back later. Passing a row that is not in this
        ''' table throws.
        ''' </summary>
        Public Sub RemoveACT_GroupRow(ByVal row As ACT_GroupRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

    <System.Diagnostics.DebuggerStepThrough()> _
    Partial Public Class ACT_GroupRow
        Inherits System.Data.DataRow

        ''' <summary>
        ''' The owning table, cached once at construction so each property can reach its typed
        ''' column accessor without casting Me.Table on every access.
        ''' </summary>
        Private tableACT_Group As ACT_GroupDataTable

        ''' <summary>
        ''' Called only through the table's NewRowFromBuilder, which is why the cast of Me.Table to
        ''' ACT_GroupDataTable holds.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableACT_Group = CType(Me.Table, ACT_GroupDataTable)
        End Sub

        ''' <summary>
        ''' Every typed getter follows this pattern: read the cell by its DataColumn, then convert
        ''' it with CType. A DBNull cell cannot convert, so InvalidCastException is wrapped in
        ''' StrongTypingException with the original as inner exception.
        ''' </summary>
        Public Property Unique_Id() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Unique_IdColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Setters write through the DataRow indexer, which checks the column type and
                ' raises the table's changing and changed events for rows already in the table.
                Me(Me.tableACT_Group.Unique_IdColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Date getters fail the same way on a DBNull cell, because CType cannot turn DBNull into a
        ''' Date value.
        ''' </summary>
        Public Property Create_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Create_TimestampColumn), Date)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' The Date is stored in a DateTime column, so no conversion happens on write.
                Me(Me.tableACT_Group.Create_TimestampColumn) = Value
            End Set
        End Property

        Public Property Edit_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Edit_TimestampColumn), Date)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Group.Edit_TimestampColumn) = Value
            End Set
        End Property

        Public Property Merge_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Merge_TimestampColumn), Date)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Group.Merge_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The leading underscore exists only in the member name; the underlying column is
        ''' "Public/Private".
        ''' </summary>
        Public Property _Public_Private() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group._Public_PrivateColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group._Public_PrivateColumn) = Value
            End Set
        End Property

        Public Property Record_Manager() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Record_ManagerColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Record_ManagerColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Group_Name reads the "Group Name" column and, like the other String getters, throws
        ''' StrongTypingException when the cell is null.
        ''' </summary>
        Public Property Group_Name() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Group_NameColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Group_NameColumn) = Value
            End Set
        End Property

        Public Property Division() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.DivisionColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.DivisionColumn) = Value
            End Set
        End Property

        Public Property Address_1() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Address_1Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Address_1Column) = Value
            End Set
        End Property

        Public Property Address_2() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Address_2Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Address_2Column) = Value
            End Set
        End Property

        Public Property Address_3() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Address_3Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Address_3Column) = Value
            End Set
        End Property

        ''' <summary>
        ''' City, State, Zip and Country get no format or length checks from the schema; any String
        ''' is stored as given.
        ''' </summary>
        Public Property City() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.CityColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.CityColumn) = Value
            End Set
        End Property

        Public Property State() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.StateColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.StateColumn) = Value
            End Set
        End Property

        Public Property Zip() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.ZipColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.ZipColumn) = Value
            End Set
        End Property

        Public Property Country() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.CountryColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.CountryColumn) = Value
            End Set
        End Property

        Public Property Priority() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.PriorityColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.PriorityColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' User 1 through User 6 are plain String columns with the same null behaviour as the rest.
        ''' </summary>
        Public Property User_1() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_1Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_1Column) = Value
            End Set
        End Property

        Public Property User_2() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_2Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_2Column) = Value
            End Set
        End Property

        Public Property User_3() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_3Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_3Column) = Value
            End Set
        End Property

        Public Property User_4() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_4Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_4Column) = Value
            End Set
        End Property

        ''' <summary>
        ''' Description is a String column with no length limit in the schema and the same null
        ''' behaviour as the others.
        ''' </summary>
        Public Property Description() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.DescriptionColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.DescriptionColumn) = Value
            End Set
        End Property

        Public Property User_5() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_5Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_5Column) = Value
            End Set
        End Property

        Public Property User_6() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.User_6Column), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.User_6Column) = Value
            End Set
        End Property

        ''' <summary>
        ''' The last typed property shown. Like the others, it resolves its column through the
        ''' cached table on each call, so it works only on rows created by an ACT_GroupDataTable.
        ''' </summary>
        Public Property Record_Creator() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Record_CreatorColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Record_CreatorColumn) = Value
            End Set
        End Property

    End Class

End Class
