' Typed ADO.NET wrappers over the ACT note history, email and group tables. Each table class
' builds its named columns and keeps a field for each one. Rows made through NewRow come back as
' typed row objects that cache their owning table and read and write cells through those column
' fields. Every typed getter throws StrongTypingException on DBNull, so callers check the matching
' Is…Null function first and use Set…Null to clear a cell. Overridden row-change hooks run the
' base DataTable logic and then raise a typed event that carries the typed row and its
' DataRowAction.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data


Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_NoteHistoryRow
        Inherits DataRow

        ''' <summary>
        ''' Owning table whose column properties every Is…Null and Set…Null helper below goes
        ''' through, so it must refer to an ACT_NoteHistoryDataTable before any of them is called.
        ''' </summary>
        Private tableACT_NoteHistory As ACT_NoteHistoryDataTable

        ''' <summary>
        ''' True when the Merge Timestamp cell holds DBNull; check this before reading the typed
        ''' value, whose getter would otherwise fail on the null.
        ''' </summary>
        Public Function IsMerge_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.Merge_TimestampColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value, so after this call IsMerge_TimestampNull returns True
        ''' for the row.
        ''' </summary>
        Public Sub SetMerge_TimestampNull()
            Me(Me.tableACT_NoteHistory.Merge_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsTypeNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.TypeColumn)
        End Function

        Public Sub SetTypeNull()
            Me(Me.tableACT_NoteHistory.TypeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same Is/Set pattern for the Regarding column; the original value stays available to
        ''' RejectChanges until the row's changes are accepted.
        ''' </summary>
        Public Function IsRegardingNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.RegardingColumn)
        End Function

        Public Sub SetRegardingNull()
            Me(Me.tableACT_NoteHistory.RegardingColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The column property name starts with an underscore; it is used here as it stands.
        ''' </summary>
        Public Function Is_Date_TimeNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory._Date_TimeColumn)
        End Function

        Public Sub Set_Date_TimeNull()
            Me(Me.tableACT_NoteHistory._Date_TimeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The remaining pairs for Attachment, Contact and Group follow the same DBNull
        ''' check-and-clear rule.
        ''' </summary>
        Public Function IsAttachmentNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.AttachmentColumn)
        End Function

        Public Sub SetAttachmentNull()
            Me(Me.tableACT_NoteHistory.AttachmentColumn) = System.Convert.DBNull
        End Sub

        Public Function IsContactNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.ContactColumn)
        End Function

        Public Sub SetContactNull()
            Me(Me.tableACT_NoteHistory.ContactColumn) = System.Convert.DBNull
        End Sub

        Public Function IsGroupNull() As Boolean
            Return Me.IsNull(Me.tableACT_NoteHistory.GroupColumn)
        End Function

        Public Sub SetGroupNull()
            Me(Me.tableACT_NoteHistory.GroupColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments for note history row events: the affected typed row and the DataRowAction
    ''' that was performed.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Class ACT_NoteHistoryRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_NoteHistoryRow
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the row and action unchanged; both are exposed read-only, so a handler cannot
        ''' swap the row it was given.
        ''' </summary>
        Public Sub New(ByVal row As ACT_NoteHistoryRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_NoteHistoryRow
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

    ''' <summary>
    ''' Typed table for email records with eight columns and events that report changes as
    ''' ACT_EmailRow objects.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Class ACT_EmailDataTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' Raised by the OnRow… overrides below, each after the base DataTable handling has run.
        ''' </summary>
        Public Event ACT_EmailRowDeleting As ACT_EmailRowChangeEventHandler
        Public Event ACT_EmailRowChanged As ACT_EmailRowChangeEventHandler
        Public Event ACT_EmailRowChanging As ACT_EmailRowChangeEventHandler
        Public Event ACT_EmailRowDeleted As ACT_EmailRowChangeEventHandler

        ''' <summary>
        ''' Column fields filled by InitClass for new tables or by InitVars after a clone; until
        ''' then they are Nothing and the typed row accessors cannot reach their cells.
        ''' </summary>
        Private columnUnique_Id As DataColumn
        Private columnCreate_Timestamp As DataColumn
        Private columnEdit_Timestamp As DataColumn
        Private columnMerge_Timestamp As DataColumn
        Private columnLogon As DataColumn
        Private columnCarrier As DataColumn
        Private columnPrimary_Status As DataColumn
        Private columnContact As DataColumn

        ''' <summary>
        ''' Creates the table under the name "ACT_Email" and builds its columns at once, so the
        ''' column fields are set before any row exists.
        ''' </summary>
        Friend Sub New()
            MyBase.New("ACT_Email")
            Me.InitClass()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from another table and adds no columns. CaseSensitive,
        ''' Locale and Namespace are copied only where they differ from the source's DataSet, which
        ''' leaves the rest inherited. Locale is compared by its culture name, for example "en-US"
        ''' against "fr-FR". The source table must belong to a DataSet, or reading table.DataSet
        ''' throws a NullReferenceException.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix, MinimumCapacity and DisplayExpression are copied whatever their values.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Same value as Rows.Count, which also counts rows marked Deleted until their changes are
        ''' accepted; hidden from property grids.
        ''' </summary>
        <BrowsableAttribute(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Friend accessors that let ACT_EmailRow address cells by DataColumn instead of by name.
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

        Friend ReadOnly Property LogonColumn() As DataColumn
            Get
                Return Me.columnLogon
            End Get
        End Property

        Friend ReadOnly Property CarrierColumn() As DataColumn
            Get
                Return Me.columnCarrier
            End Get
        End Property

        Friend ReadOnly Property Primary_StatusColumn() As DataColumn
            Get
                Return Me.columnPrimary_Status
            End Get
        End Property

        Friend ReadOnly Property ContactColumn() As DataColumn
            Get
                Return Me.columnContact
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the index to ACT_EmailRow; an index outside the range 0 to Count-1
        ''' throws from the Rows collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As ACT_EmailRow
            Get
                Return CType(Me.Rows(index), ACT_EmailRow)
            End Get
        End Property

        ''' <summary>
        ''' Adds a row that was already created, normally by NewACT_EmailRow; a row that belongs to
        ''' another table is rejected by the Rows collection.
        ''' </summary>
        Public Overloads Sub AddACT_EmailRow(ByVal row As ACT_EmailRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and adds a row in one call. The Date parameters cannot carry DBNull, so passing
        ''' Nothing stores 1/1/0001 rather than a null; call the row's Set…TimestampNull afterwards
        ''' to clear it.
        ''' </summary>
        Public Overloads Function AddACT_EmailRow(ByVal Unique_Id As String, ByVal Create_Timestamp As Date, ByVal Edit_Timestamp As Date, ByVal Merge_Timestamp As Date, ByVal Logon As String, ByVal Carrier As String, ByVal Primary_Status As String, ByVal Contact As String) As ACT_EmailRow
            Dim rowACT_EmailRow As ACT_EmailRow = CType(Me.NewRow, ACT_EmailRow)
            ' Array positions must follow the column order set in InitClass (Unique Id, Create,
            ' Edit, Merge, Logon, Carrier, Primary Status, Contact); reordering either one puts
            ' values in the wrong columns.
            rowACT_EmailRow.ItemArray = New Object() {Unique_Id, Create_Timestamp, Edit_Timestamp, Merge_Timestamp, Logon, Carrier, Primary_Status, Contact}
            Me.Rows.Add(rowACT_EmailRow)
            Return rowACT_EmailRow
        End Function

        ''' <summary>
        ''' Yields the rows as Object, so a For Each caller casts each one to ACT_EmailRow.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into a new instance from CreateInstance. InitVars then
        ''' re-reads the column fields by name so the clone's accessors refer to the clone's own
        ''' columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ACT_EmailDataTable = CType(MyBase.Clone, ACT_EmailDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base DataTable operations that make new instances produce this typed class instead
        ''' of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New ACT_EmailDataTable()
        End Function

        ''' <summary>
        ''' Rebinds fields by their spaced column names; a name that is absent gives Nothing from
        ''' the Columns indexer rather than an error.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnUnique_Id = MyBase.Columns("Unique Id")
            Me.columnCreate_Timestamp = MyBase.Columns("Create Timestamp")
            Me.columnEdit_Timestamp = MyBase.Columns("Edit Timestamp")
            Me.columnMerge_Timestamp = MyBase.Columns("Merge Timestamp")
            Me.columnLogon = MyBase.Columns("Logon")
            Me.columnCarrier = MyBase.Columns("Carrier")
            Me.columnPrimary_Status = MyBase.Columns("Primary Status")
            Me.columnContact = MyBase.Columns("Contact")
        End Sub

        ''' <summary>
        ''' Column names contain spaces while the fields use underscores. The order of these Add
        ''' calls fixes each column's ordinal and so the ItemArray layout. MappingType.Element
        ''' writes each value as a child element in XML.
        ''' </summary>
        Private Sub InitClass()
            Me.columnUnique_Id = New DataColumn("Unique Id", GetType(String), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnUnique_Id)
            Me.columnCreate_Timestamp = New DataColumn("Create Timestamp", GetType(Date), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnCreate_Timestamp)
            Me.columnEdit_Timestamp = New DataColumn("Edit Timestamp", GetType(Date), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnEdit_Timestamp)
            Me.columnMerge_Timestamp = New DataColumn("Merge Timestamp", GetType(Date), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnMerge_Timestamp)
            Me.columnLogon = New DataColumn("Logon", GetType(String), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnLogon)
            Me.columnCarrier = New DataColumn("Carrier", GetType(String), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnCarrier)
            Me.columnPrimary_Status = New DataColumn("Primary Status", GetType(String), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnPrimary_Status)
            Me.columnContact = New DataColumn("Contact", GetType(String), Nothing, MappingType.Element)
            MyBase.Columns.Add(Me.columnContact)
        End Sub

        ''' <summary>
        ''' The new row is detached and its cells hold default values until it is added with
        ''' AddACT_EmailRow.
        ''' </summary>
        Public Function NewACT_EmailRow() As ACT_EmailRow
            Return CType(Me.NewRow, ACT_EmailRow)
        End Function

        ''' <summary>
        ''' The hook through which NewRow builds an ACT_EmailRow; the casts in AddACT_EmailRow and
        ''' NewACT_EmailRow depend on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_EmailRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row class it holds, for example when it builds row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_EmailRow)
        End Function

        ''' <summary>
        ''' The base call comes first so any standard RowChanged handlers run before the typed
        ''' event.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ACT_EmailRowChanged(Me, New ACT_EmailRowChangeEvent(CType(e.Row, ACT_EmailRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before the change is committed; an exception from a handler propagates out of the
        ''' edit that caused it.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ACT_EmailRowChanging(Me, New ACT_EmailRowChangeEvent(CType(e.Row, ACT_EmailRow), e.Action))
        End Sub

        ''' <summary>
        ''' By this point the row is in the Deleted state, so reading its current values through the
        ''' typed properties fails.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ACT_EmailRowDeleted(Me, New ACT_EmailRowChangeEvent(CType(e.Row, ACT_EmailRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised while the row's values can still be read, before the row is marked Deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ACT_EmailRowDeleting(Me, New ACT_EmailRowChangeEvent(CType(e.Row, ACT_EmailRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that deletion at once, so no Deleted row is kept
        ''' for a later update to send.
        ''' </summary>
        Public Sub RemoveACT_EmailRow(ByVal row As ACT_EmailRow)
            Me.Rows.Remove(row)
        End Sub
    End Class

    ''' <summary>
    ''' Typed row for ACT_Email that exposes each column as a property with the DBNull rules below.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Class ACT_EmailRow
        Inherits DataRow

        ''' <summary>
        ''' Cached owning table used to find the DataColumn for every property, set once when the
        ''' row is built.
        ''' </summary>
        Private tableACT_Email As ACT_EmailDataTable

        ''' <summary>
        ''' Runs only through the table's NewRowFromBuilder, so the cast to ACT_EmailDataTable holds
        ''' for every row made there.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableACT_Email = CType(Me.Table, ACT_EmailDataTable)
        End Sub

        ''' <summary>
        ''' A DBNull cell fails the cast to String with InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original as its inner exception; call IsUnique_IdNull
        ''' first when the value may be missing.
        ''' </summary>
        Public Property Unique_Id() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.Unique_IdColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Email.Unique_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type, so the getter cannot return Nothing for a null cell and throws
        ''' instead; IsCreate_TimestampNull tells the two cases apart.
        ''' </summary>
        Public Property Create_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.Create_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.tableACT_Email.Create_TimestampColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same DBNull rule as Create_Timestamp; setting a value raises the table's RowChanging and
        ''' RowChanged events for this row.
        ''' </summary>
        Public Property Edit_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.Edit_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.tableACT_Email.Edit_TimestampColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Merge Timestamp follows the same null check and throw as the other timestamps.
        ''' </summary>
        Public Property Merge_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.Merge_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.tableACT_Email.Merge_TimestampColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' String columns Logon, Carrier, Primary Status and Contact use the same cast-or-throw
        ''' getter and direct setter.
        ''' </summary>
        Public Property Logon() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.LogonColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Email.LogonColumn) = value
            End Set
        End Property

        Public Property Carrier() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.CarrierColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Email.CarrierColumn) = value
            End Set
        End Property

        Public Property Primary_Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.Primary_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Email.Primary_StatusColumn) = value
            End Set
        End Property

        Public Property Contact() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Email.ContactColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableACT_Email.ContactColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Is/Set pairs for every column: the Is… function tests for DBNull, and the Set… sub
        ''' stores DBNull.Value so later getter calls throw until a real value is written.
        ''' </summary>
        Public Function IsUnique_IdNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.Unique_IdColumn)
        End Function

        Public Sub SetUnique_IdNull()
            Me(Me.tableACT_Email.Unique_IdColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCreate_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.Create_TimestampColumn)
        End Function

        ''' <summary>
        ''' Clearing a timestamp this way is the only way to leave it null in a row made by
        ''' AddACT_EmailRow, whose Date parameters always supply a value.
        ''' </summary>
        Public Sub SetCreate_TimestampNull()
            Me(Me.tableACT_Email.Create_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsEdit_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.Edit_TimestampColumn)
        End Function

        Public Sub SetEdit_TimestampNull()
            Me(Me.tableACT_Email.Edit_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsMerge_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.Merge_TimestampColumn)
        End Function

        Public Sub SetMerge_TimestampNull()
            Me(Me.tableACT_Email.Merge_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLogonNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.LogonColumn)
        End Function

        Public Sub SetLogonNull()
            Me(Me.tableACT_Email.LogonColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCarrierNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.CarrierColumn)
        End Function

        Public Sub SetCarrierNull()
            Me(Me.tableACT_Email.CarrierColumn) = System.Convert.DBNull
        End Sub

        Public Function IsPrimary_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.Primary_StatusColumn)
        End Function

        Public Sub SetPrimary_StatusNull()
            Me(Me.tableACT_Email.Primary_StatusColumn) = System.Convert.DBNull
        End Sub

        Public Function IsContactNull() As Boolean
            Return Me.IsNull(Me.tableACT_Email.ContactColumn)
        End Function

        Public Sub SetContactNull()
            Me(Me.tableACT_Email.ContactColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments for email row events, built by the table's OnRow… overrides from the base
    ''' event's row and action.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Class ACT_EmailRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_EmailRow
        Private eventAction As DataRowAction

        ''' <summary>
        ''' The row passed in is the same object as DataRowChangeEventArgs.Row, cast to ACT_EmailRow
        ''' by the table.
        ''' </summary>
        Public Sub New(ByVal row As ACT_EmailRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_EmailRow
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
    Partial Public Class ACT_GroupDataTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' Raised after the base DataTable has handled the matching row event, with the row wrapped
        ''' as a typed group row.
        ''' </summary>
        Public Event ACT_GroupRowDeleted As ACT_GroupRowChangeEventHandler
        Public Event ACT_GroupRowChanging As ACT_GroupRowChangeEventHandler
        Public Event ACT_GroupRowChanged As ACT_GroupRowChangeEventHandler
        Public Event ACT_GroupRowDeleting As ACT_GroupRowChangeEventHandler

        ''' <summary>
        ''' One DataColumn field per group column; the typed accessors below return these fields
        ''' directly, so they must be bound before rows are read.
        ''' </summary>
        Private columnUnique_Id As DataColumn
        Private columnCreate_Timestamp As DataColumn
        Private columnEdit_Timestamp As DataColumn
        Private columnMerge_Timestamp As DataColumn
        ''' <summary>
        ''' The field and column names begin with an underscore and are used as they stand.
        ''' </summary>
        Private column_Public_Private As DataColumn
        Private columnRecord_Manager As DataColumn
        Private columnGroup_Name As DataColumn
        Private columnDivision As DataColumn
        Private columnAddress_1 As DataColumn
        Private columnAddress_2 As DataColumn
        Private columnAddress_3 As DataColumn
        Private columnCity As DataColumn
        Private columnState As DataColumn
        Private columnZip As DataColumn
        Private columnCountry As DataColumn
        Private columnPriority As DataColumn
        Private columnUser_1 As DataColumn
        Private columnUser_2 As DataColumn
        Private columnUser_3 As DataColumn
        Private columnUser_4 As DataColumn
        Private columnDescription As DataColumn
        Private columnUser_5 As DataColumn
        Private columnUser_6 As DataColumn
        Private columnRecord_Creator As DataColumn
        Private columnParent_ID As DataColumn
        Private columnGroup_Level As DataColumn
        Private column_Region As DataColumn
        Private columnIndustry As DataColumn
        Private columnSIC_Code As DataColumn
        Private columnNumber_of_Employees As DataColumn
        Private columnRevenue As DataColumn
        Private columnContact_Count As DataColumn
        Private columnACT_Group_Id As DataColumn

        ''' <summary>
        ''' Creates the table under the name "ACT_Group" and builds its columns before it is used.
        ''' </summary>
        Friend Sub New()
            MyBase.New("ACT_Group")
            Me.InitClass()
        End Sub

        ''' <summary>
        ''' Copies table-level settings only, and copies CaseSensitive, Locale and Namespace only
        ''' when they differ from the source's DataSet; the source must belong to a DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Equals Rows.Count, which includes Deleted rows that are not yet accepted; hidden from
        ''' property browsers.
        ''' </summary>
        <BrowsableAttribute(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Friend column accessors let typed group rows address cells by DataColumn; each returns
        ''' Nothing until its field is bound.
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

        ''' <summary>
        ''' The accessor keeps the underscore prefix of its column field.
        ''' </summary>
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

        Friend ReadOnly Property Group_NameColumn() As DataColumn
            Get
                Return Me.columnGroup_Name
            End Get
        End Property

        Friend ReadOnly Property DivisionColumn() As DataColumn
            Get
                Return Me.columnDivision
            End Get
        End Property

        ''' <summary>
        ''' The three address lines are separate columns with separate accessors.
        ''' </summary>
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

        ''' <summary>
        ''' Priority column accessor, used in the same way as the others for reading and writing row
        ''' cells.
        ''' </summary>
        Friend ReadOnly Property PriorityColumn() As DataColumn
            Get
                Return Me.columnPriority
            End Get
        End Property

        ''' <summary>
        ''' Last accessor in this part of the class; it returns the field unchanged, so an unbound
        ''' column gives Nothing here.
        ''' </summary>
        Friend ReadOnly Property User_1Column() As DataColumn
            Get
                Return Me.columnUser_1
            End Get
        End Property
    End Class

End Class
