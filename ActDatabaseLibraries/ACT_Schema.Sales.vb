' Adds typed access to an activity table and a sales table on the ACT_Schema DataSet. The activity
' row gets pairs of methods that test a cell for DBNull or write DBNull into it, and an event-args
' class carries an activity row and its DataRowAction. The sales table builds its 19 columns in
' InitClass, and row creation is routed through NewRowFromBuilder so every row it hands out is an
' ACT_SalesRow. Each ACT_SalesRow caches its owning table and reads or writes cells through that
' table's cached DataColumn objects. After a Clone, InitVars must rebind those column fields by
' name before any row accessor is used.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data


Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_ActivityRow
        Inherits System.Data.DataRow

        ''' <summary>
        ''' Tests the cell through the DataColumn object cached on the owning activity table rather
        ''' than by column name, so a renamed column still resolves as long as the table's column
        ''' field is bound.
        ''' </summary>
        Public Function Is_E_mail_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity._E_mail_StatusColumn)
        End Function

        ''' <summary>
        ''' System.Convert.DBNull is the DBNull.Value singleton. Writing it through the row indexer
        ''' is an ordinary edit, so column and row change events fire and the row state moves to
        ''' Modified, as with any other assignment.
        ''' </summary>
        Public Sub Set_E_mail_StatusNull()
            Me(Me.tableACT_Activity._E_mail_StatusColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Each Is/Set pair addresses the same column object, so a value cleared by the Set method
        ''' is reported as null by the matching Is method.
        ''' </summary>
        Public Function IsRecurring_MapNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Recurring_MapColumn)
        End Function

        Public Sub SetRecurring_MapNull()
            Me(Me.tableACT_Activity.Recurring_MapColumn) = System.Convert.DBNull
        End Sub

        Public Function IsScheduled_ForNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Scheduled_ForColumn)
        End Function

        Public Sub SetScheduled_ForNull()
            Me(Me.tableACT_Activity.Scheduled_ForColumn) = System.Convert.DBNull
        End Sub

        Public Function IsScheduled_ByNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Scheduled_ByColumn)
        End Function

        Public Sub SetScheduled_ByNull()
            Me(Me.tableACT_Activity.Scheduled_ByColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The group, scheduling and status pairs below follow the same shape and differ only in
        ''' which cached column they address.
        ''' </summary>
        Public Function IsGroupNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.GroupColumn)
        End Function

        Public Sub SetGroupNull()
            Me(Me.tableACT_Activity.GroupColumn) = System.Convert.DBNull
        End Sub

        Public Function IsScheduled_WithNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Scheduled_WithColumn)
        End Function

        Public Sub SetScheduled_WithNull()
            Me(Me.tableACT_Activity.Scheduled_WithColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCleared_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Cleared_StatusColumn)
        End Function

        Public Sub SetCleared_StatusNull()
            Me(Me.tableACT_Activity.Cleared_StatusColumn) = System.Convert.DBNull
        End Sub

        Public Function IsRecurring_IdentifierNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Recurring_IdentifierColumn)
        End Function

        Public Sub SetRecurring_IdentifierNull()
            Me(Me.tableACT_Activity.Recurring_IdentifierColumn) = System.Convert.DBNull
        End Sub

        Public Function IsRecurring_ExceptionsNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Recurring_ExceptionsColumn)
        End Function

        Public Sub SetRecurring_ExceptionsNull()
            Me(Me.tableACT_Activity.Recurring_ExceptionsColumn) = System.Convert.DBNull
        End Sub

        Public Function IsException_DateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Exception_DateColumn)
        End Function

        Public Sub SetException_DateNull()
            Me(Me.tableACT_Activity.Exception_DateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsDetailsNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.DetailsColumn)
        End Function

        Public Sub SetDetailsNull()
            Me(Me.tableACT_Activity.DetailsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Contact_Count and Total_Duration are cleared to DBNull here, not to zero, so code that
        ''' sums them must test for null first and not assume a numeric default.
        ''' </summary>
        Public Function IsContact_CountNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Contact_CountColumn)
        End Function

        Public Sub SetContact_CountNull()
            Me(Me.tableACT_Activity.Contact_CountColumn) = System.Convert.DBNull
        End Sub

        Public Function IsTotal_DurationNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Total_DurationColumn)
        End Function

        Public Sub SetTotal_DurationNull()
            Me(Me.tableACT_Activity.Total_DurationColumn) = System.Convert.DBNull
        End Sub
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_ActivityRowChangeEvent
        Inherits System.EventArgs

        ''' <summary>
        ''' Set once in the constructor and exposed only through read-only properties, so a handler
        ''' cannot swap the row or action seen by later handlers.
        ''' </summary>
        Private eventRow As ACT_ActivityRow

        Private eventAction As System.Data.DataRowAction

        ''' <summary>
        ''' The row may be in any state, including Deleted for deletion notifications; the action
        ''' tells handlers which case they are in.
        ''' </summary>
        Public Sub New(ByVal row As ACT_ActivityRow, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' For a row reported with a delete action, reading its current column values throws, so
        ''' handlers should check Action before touching fields.
        ''' </summary>
        Public ReadOnly Property Row() As ACT_ActivityRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_SalesDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' These events are raised from the four OnRow overrides further down, each one after the
        ''' base DataTable handling has run.
        ''' </summary>
        Public Event ACT_SalesRowChanged As ACT_SalesRowChangeEventHandler
        Public Event ACT_SalesRowDeleting As ACT_SalesRowChangeEventHandler
        Public Event ACT_SalesRowDeleted As ACT_SalesRowChangeEventHandler
        Public Event ACT_SalesRowChanging As ACT_SalesRowChangeEventHandler

        ''' <summary>
        ''' Each column field is filled either by InitClass for a new table or by InitVars for a
        ''' copy. The row accessors index through these fields, so a field left as Nothing makes
        ''' those accessors fail.
        ''' </summary>
        Private columnUnique_Id As DataColumn

        Private columnCreate_Timestamp As DataColumn

        Private columnEdit_Timestamp As DataColumn

        Private columnMerge_Timestamp As DataColumn

        Private columnContact As DataColumn

        Private columnGroup As DataColumn

        Private columnStatus As DataColumn

        Private columnProduct_Id As DataColumn

        Private columnType As DataColumn

        Private columnProbability As DataColumn

        Private columnClose_Date As DataColumn

        Private columnUnits As DataColumn

        Private columnPrice As DataColumn

        Private columnAmount As DataColumn

        Private columnCreation_Date As DataColumn

        Private columnDetails As DataColumn

        Private columnMain_Competitor As DataColumn

        Private columnReason As DataColumn

        Private columnSales_Stage As DataColumn


        ''' <summary>
        ''' The parameterless constructor names the table "ACT_Sales" and builds the full column
        ''' schema, so tables made this way are usable at once.
        ''' </summary>
        Friend Sub New()
            MyBase.New("ACT_Sales")

            Me.InitClass()

        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table but creates no columns, so the column
        ''' fields stay Nothing until InitVars runs against columns added later. The source table
        ''' must belong to a DataSet, because its DataSet settings are read unconditionally.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New(table.TableName)

            ' Only a setting that differs from the owning DataSet is copied; a table that matched
            ' its DataSet is left to take the value from whatever DataSet this table joins.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If

            ' Cultures are compared by name: for example, two "en-US" locales compare equal, so no
            ' explicit Locale is set.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If

            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If

            ' Prefix, MinimumCapacity and DisplayExpression are copied unconditionally, whatever
            ' the DataSet holds.
            Me.Prefix = table.Prefix

            Me.MinimumCapacity = table.MinimumCapacity

            Me.DisplayExpression = table.DisplayExpression

        End Sub


        ''' <summary>
        ''' Hidden from designers and property grids. The value is Rows.Count, which still includes
        ''' rows marked Deleted until AcceptChanges removes them.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The column accessors are Friend so that row classes in the assembly can index cells by
        ''' DataColumn without looking up a name on every read.
        ''' </summary>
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

        Friend ReadOnly Property StatusColumn() As DataColumn
            Get
                Return Me.columnStatus
            End Get
        End Property

        Friend ReadOnly Property Product_IdColumn() As DataColumn
            Get
                Return Me.columnProduct_Id
            End Get
        End Property

        Friend ReadOnly Property TypeColumn() As DataColumn
            Get
                Return Me.columnType
            End Get
        End Property

        Friend ReadOnly Property ProbabilityColumn() As DataColumn
            Get
                Return Me.columnProbability
            End Get
        End Property

        Friend ReadOnly Property Close_DateColumn() As DataColumn
            Get
                Return Me.columnClose_Date
            End Get
        End Property

        Friend ReadOnly Property UnitsColumn() As DataColumn
            Get
                Return Me.columnUnits
            End Get
        End Property

        Friend ReadOnly Property PriceColumn() As DataColumn
            Get
                Return Me.columnPrice
            End Get
        End Property

        Friend ReadOnly Property AmountColumn() As DataColumn
            Get
                Return Me.columnAmount
            End Get
        End Property

        Friend ReadOnly Property Creation_DateColumn() As DataColumn
            Get
                Return Me.columnCreation_Date
            End Get
        End Property

        Friend ReadOnly Property DetailsColumn() As DataColumn
            Get
                Return Me.columnDetails
            End Get
        End Property

        Friend ReadOnly Property Main_CompetitorColumn() As DataColumn
            Get
                Return Me.columnMain_Competitor
            End Get
        End Property

        Friend ReadOnly Property ReasonColumn() As DataColumn
            Get
                Return Me.columnReason
            End Get
        End Property

        Friend ReadOnly Property Sales_StageColumn() As DataColumn
            Get
                Return Me.columnSales_Stage
            End Get
        End Property

        ''' <summary>
        ''' An invalid index fails in the Rows collection before the cast. The cast succeeds for
        ''' rows this table created, since NewRowFromBuilder builds ACT_SalesRow instances.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ACT_SalesRow
            Get
                Return CType(Me.Rows(index), ACT_SalesRow)
            End Get
        End Property

        ''' <summary>
        ''' The row must have been created by this table, for example through NewACT_SalesRow; the
        ''' Rows collection rejects a row that belongs to another table.
        ''' </summary>
        Public Overloads Sub AddACT_SalesRow(ByVal row As ACT_SalesRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The array position of each argument must match the column order set in InitClass: 0 is
        ''' Unique_Id, 12 is Price and 18 is Sales_Stage, 19 values in all. Reordering either side
        ''' without the other puts values into the wrong columns, or makes a conversion fail, for
        ''' example a string written into the Decimal Amount column.
        ''' </summary>
        Public Overloads Function AddACT_SalesRow(ByVal Unique_Id As String, ByVal Create_Timestamp As Date, ByVal Edit_Timestamp As Date, ByVal Merge_Timestamp As Date, ByVal Contact As String, ByVal Group As String, ByVal Status As String, ByVal Product_Id As String, ByVal Type As String, ByVal Probability As String, ByVal Close_Date As Date, ByVal Units As String, ByVal Price As Decimal, ByVal Amount As Decimal, ByVal Creation_Date As Date, ByVal Details As String, ByVal Main_Competitor As String, ByVal Reason As String, ByVal Sales_Stage As String) As ACT_SalesRow
            Dim rowACT_SalesRow As ACT_SalesRow = CType(Me.NewRow, ACT_SalesRow)
            ' The whole row is filled while it is still detached, so adding it afterwards raises
            ' one add notification instead of a change per column.
            rowACT_SalesRow.ItemArray = New Object() {Unique_Id, Create_Timestamp, Edit_Timestamp, Merge_Timestamp, Contact, Group, Status, Product_Id, Type, Probability, Close_Date, Units, Price, Amount, Creation_Date, Details, Main_Competitor, Reason, Sales_Stage}
            Me.Rows.Add(rowACT_SalesRow)
            Return rowACT_SalesRow
        End Function

        ''' <summary>
        ''' Yields the rows as Object, including rows marked Deleted. A For Each with a typed loop
        ''' variable casts each item as it goes.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into the instance returned by CreateInstance, which is
        ''' why this cast holds. InitVars then points the private fields at the copy's own columns
        ''' by name, so accessors on the copy address the copy's columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ACT_SalesDataTable = CType(MyBase.Clone, ACT_SalesDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Called by the base class whenever it needs a new instance of this table type, so copies
        ''' keep the typed class instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New ACT_SalesDataTable
        End Function


        ''' <summary>
        ''' Looks each column up by its stored name, which uses spaces ("Unique Id") where the
        ''' accessor uses underscores. A name with no match returns Nothing, and that field stays
        ''' unbound.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnUnique_Id = MyBase.Columns("Unique Id")

            Me.columnCreate_Timestamp = MyBase.Columns("Create Timestamp")

            Me.columnEdit_Timestamp = MyBase.Columns("Edit Timestamp")

            Me.columnMerge_Timestamp = MyBase.Columns("Merge Timestamp")

            Me.columnContact = MyBase.Columns("Contact")

            Me.columnGroup = MyBase.Columns("Group")

            Me.columnStatus = MyBase.Columns("Status")

            Me.columnProduct_Id = MyBase.Columns("Product Id")

            Me.columnType = MyBase.Columns("Type")

            Me.columnProbability = MyBase.Columns("Probability")

            Me.columnClose_Date = MyBase.Columns("Close Date")

            Me.columnUnits = MyBase.Columns("Units")

            Me.columnPrice = MyBase.Columns("Price")

            Me.columnAmount = MyBase.Columns("Amount")

            Me.columnCreation_Date = MyBase.Columns("Creation Date")

            Me.columnDetails = MyBase.Columns("Details")

            Me.columnMain_Competitor = MyBase.Columns("Main Competitor")

            Me.columnReason = MyBase.Columns("Reason")

            Me.columnSales_Stage = MyBase.Columns("Sales Stage")

        End Sub

        ''' <summary>
        ''' The order of these Add calls fixes each column's ordinal, which AddACT_SalesRow's
        ''' ItemArray relies on. A Nothing expression means each column stores values instead of
        ''' computing them. MappingType.Element writes each value as a child XML element when the
        ''' DataSet is serialized.
        ''' </summary>
        Private Sub InitClass()
            Me.columnUnique_Id = New DataColumn("Unique Id", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUnique_Id)

            Me.columnCreate_Timestamp = New DataColumn("Create Timestamp", GetType(Date), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCreate_Timestamp)

            Me.columnEdit_Timestamp = New DataColumn("Edit Timestamp", GetType(Date), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEdit_Timestamp)

            Me.columnMerge_Timestamp = New DataColumn("Merge Timestamp", GetType(Date), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMerge_Timestamp)

            Me.columnContact = New DataColumn("Contact", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnContact)

            Me.columnGroup = New DataColumn("Group", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroup)

            Me.columnStatus = New DataColumn("Status", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStatus)

            Me.columnProduct_Id = New DataColumn("Product Id", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProduct_Id)

            Me.columnType = New DataColumn("Type", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnType)

            ' Probability and Units are String columns, so any arithmetic on them requires the
            ' caller to parse the text first.
            Me.columnProbability = New DataColumn("Probability", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProbability)

            Me.columnClose_Date = New DataColumn("Close Date", GetType(Date), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnClose_Date)

            Me.columnUnits = New DataColumn("Units", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUnits)

            ' Price and Amount are Decimal columns with no expression, so Amount holds whatever
            ' was stored and is never derived from Units and Price here.
            Me.columnPrice = New DataColumn("Price", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPrice)

            Me.columnAmount = New DataColumn("Amount", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAmount)

            Me.columnCreation_Date = New DataColumn("Creation Date", GetType(Date), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCreation_Date)

            Me.columnDetails = New DataColumn("Details", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDetails)

            Me.columnMain_Competitor = New DataColumn("Main Competitor", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMain_Competitor)

            Me.columnReason = New DataColumn("Reason", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnReason)

            Me.columnSales_Stage = New DataColumn("Sales Stage", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSales_Stage)

        End Sub

        ''' <summary>
        ''' Returns a detached row whose cells hold the column defaults, DBNull here because no
        ''' defaults are set. The row takes part in the table only after AddACT_SalesRow or
        ''' Rows.Add.
        ''' </summary>
        Public Function NewACT_SalesRow() As ACT_SalesRow
            Return CType(Me.NewRow, ACT_SalesRow)
        End Function

        ''' <summary>
        ''' Overriding this makes NewRow, and everything built on it, produce ACT_SalesRow objects;
        ''' the CType casts elsewhere in the table depend on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_SalesRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base class which row type to use when it builds row arrays, so those arrays
        ''' are typed as ACT_SalesRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_SalesRow)
        End Function

        ''' <summary>
        ''' The base handler runs first, so untyped RowChanged subscribers see the change before the
        ''' typed event fires. Each row carries the action that caused it, such as Add or Change.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ACT_SalesRowChanged(Me, New ACT_SalesRowChangeEvent(CType(e.Row, ACT_SalesRow), e.Action))
        End Sub

        ''' <summary>
        ''' Fires before the change is committed; an exception thrown from a handler stops the
        ''' change from being applied.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ACT_SalesRowChanging(Me, New ACT_SalesRowChangeEvent(CType(e.Row, ACT_SalesRow), e.Action))
        End Sub

        ''' <summary>
        ''' By this point the row is in the Deleted state, so handlers can read its action but not
        ''' its current values.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ACT_SalesRowDeleted(Me, New ACT_SalesRowChangeEvent(CType(e.Row, ACT_SalesRow), e.Action))
        End Sub

        ''' <summary>
        ''' Fires while the row is still readable, which makes this the place to inspect values
        ''' before they become inaccessible.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ACT_SalesRowDeleting(Me, New ACT_SalesRowChangeEvent(CType(e.Row, ACT_SalesRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes and accepts at once, so the row leaves the table entirely and leaves
        ''' no Deleted row behind to be pushed to a data source, unlike calling Delete on the row.
        ''' </summary>
        Public Sub RemoveACT_SalesRow(ByVal row As ACT_SalesRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Partial Public Class ACT_SalesRow
        Inherits DataRow

        ''' <summary>
        ''' Cached once in the constructor so each accessor reaches the typed column fields without
        ''' casting Me.Table on every call.
        ''' </summary>
        Private tableACT_Sales As ACT_SalesDataTable

        ''' <summary>
        ''' Reached only through the table's NewRowFromBuilder. The builder ties the row to its
        ''' table before this body runs, so Me.Table is already the typed ACT_SalesDataTable.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)

            Me.tableACT_Sales = CType(Me.Table, ACT_SalesDataTable)

        End Sub

        ''' <summary>
        ''' When the cell holds DBNull the cast raises InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original error as its inner exception. Callers that
        ''' expect empty cells need to catch that or test the cell for DBNull first.
        ''' </summary>
        Public Property Unique_Id() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Unique_IdColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.Unique_IdColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type, so the getter has no value that could stand for an empty cell; an
        ''' empty cell surfaces only as the exception.
        ''' </summary>
        Public Property Create_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Create_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Sales.Create_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Edit and Merge timestamps behave like Create_Timestamp: each is independent and is not
        ''' updated automatically when other cells change.
        ''' </summary>
        Public Property Edit_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Edit_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Sales.Edit_TimestampColumn) = Value
            End Set
        End Property

        Public Property Merge_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Merge_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Sales.Merge_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Contact and the other String accessors below share the same rule: an empty cell throws
        ''' on read instead of returning Nothing.
        ''' </summary>
        Public Property Contact() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.ContactColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.ContactColumn) = Value
            End Set
        End Property

        Public Property Group() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.GroupColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.GroupColumn) = Value
            End Set
        End Property

        Public Property Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.StatusColumn) = Value
            End Set
        End Property

        Public Property Product_Id() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Product_IdColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.Product_IdColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The property name Type is used as it stands. Inside this class, an unqualified Type
        ''' could refer to this property rather than System.Type, which is why GetType is used
        ''' elsewhere for type objects.
        ''' </summary>
        Public Property Type() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.TypeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.TypeColumn) = Value
            End Set
        End Property

        Public Property Probability() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.ProbabilityColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.ProbabilityColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Close_Date follows the same rule as the other Date properties: an empty cell cannot come
        ''' back as a Date value and throws instead.
        ''' </summary>
        Public Property Close_Date() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.Close_DateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Sales.Close_DateColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Units is stored as text, so any count read from here still has to be parsed by the
        ''' caller.
        ''' </summary>
        Public Property Units() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.UnitsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Sales.UnitsColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The Price column is typed Decimal, so a stored value is already a Decimal and the cast
        ''' only unboxes it; only DBNull makes it fail.
        ''' </summary>
        Public Property Price() As Decimal
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.PriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tableACT_Sales.PriceColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Amount is read and written on its own, and nothing in this row keeps it equal to Units
        ''' multiplied by Price.
        ''' </summary>
        Public Property Amount() As Decimal
            Get
                Try
                    Return CType(Me(Me.tableACT_Sales.AmountColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try

            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tableACT_Sales.AmountColumn) = Value
            End Set
        End Property

    End Class

End Class
