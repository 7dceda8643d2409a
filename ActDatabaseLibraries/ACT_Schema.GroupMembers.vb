' Provides part of a typed ADO.NET DataSet: typed accessors on group rows, a two-column members
' table that links contact IDs to groups, its typed row class, and event-argument wrappers, plus
' the start of a list table. Group and member rows are joined through the relation named
' "ACT_Group_ACT_GroupMembers". Each side looks that relation up by name from its table's relation
' collections. The members table builds its columns in InitClass when created, or re-binds them by
' name in InitVars after cloning. Its typed row caches the owning table when it is built.
' Row-change overrides call the base handler first and then raise a typed event wrapping the same
' row and action.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data


Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_GroupRow
        Inherits DataRow

        ''' <summary>
        ''' Reads Parent_ID by casting the raw cell to String. A DBNull cell makes CType throw
        ''' InvalidCastException, which is rethrown as StrongTypingException with the cast error as
        ''' inner exception, so callers should test IsParent_IDNull before reading.
        ''' </summary>
        Public Property Parent_ID() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Parent_IDColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Parent_IDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Same DBNull rule as Parent_ID: the cast fails on a null cell and surfaces as
        ''' StrongTypingException; check IsGroup_LevelNull first.
        ''' </summary>
        Public Property Group_Level() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Group_LevelColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Group_LevelColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The leading underscore is part of the member name and matches the _RegionColumn accessor
        ''' on the table; reading a DBNull cell throws StrongTypingException.
        ''' </summary>
        Public Property _Region() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group._RegionColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group._RegionColumn) = Value
            End Set
        End Property

        Public Property Industry() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.IndustryColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.IndustryColumn) = Value
            End Set
        End Property

        Public Property SIC_Code() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.SIC_CodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.SIC_CodeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned as String, so a value such as "250" is not checked or converted to a
        ''' number here; any numeric use must parse it.
        ''' </summary>
        Public Property Number_of_Employees() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Number_of_EmployeesColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Number_of_EmployeesColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the string properties, this one casts to Decimal. A DBNull cell still fails the
        ''' cast with InvalidCastException and becomes StrongTypingException, so IsRevenueNull must
        ''' be checked first.
        ''' </summary>
        Public Property Revenue() As Decimal
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.RevenueColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tableACT_Group.RevenueColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Held as String like Number_of_Employees, so counts come back as text and are not
        ''' validated here.
        ''' </summary>
        Public Property Contact_Count() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Group.Contact_CountColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Group.Contact_CountColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Each Is…Null/Set…Null pair below works the same way: the test uses DataRow.IsNull on the
        ''' table's cached column, and the setter writes DBNull.Value, which makes the matching
        ''' typed getter throw until a real value is assigned again.
        ''' </summary>
        Public Function IsUnique_IdNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Unique_IdColumn)
        End Function

        ''' <summary>
        ''' Writing DBNull marks the cell null through the normal indexer, so the row's change
        ''' events fire and its RowState changes like any other edit.
        ''' </summary>
        Public Sub SetUnique_IdNull()
            Me(Me.tableACT_Group.Unique_IdColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCreate_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Create_TimestampColumn)
        End Function

        Public Sub SetCreate_TimestampNull()
            Me(Me.tableACT_Group.Create_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsEdit_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Edit_TimestampColumn)
        End Function

        Public Sub SetEdit_TimestampNull()
            Me(Me.tableACT_Group.Edit_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsMerge_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Merge_TimestampColumn)
        End Function

        Public Sub SetMerge_TimestampNull()
            Me(Me.tableACT_Group.Merge_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function Is_Public_PrivateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group._Public_PrivateColumn)
        End Function

        Public Sub Set_Public_PrivateNull()
            Me(Me.tableACT_Group._Public_PrivateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsRecord_ManagerNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Record_ManagerColumn)
        End Function

        Public Sub SetRecord_ManagerNull()
            Me(Me.tableACT_Group.Record_ManagerColumn) = System.Convert.DBNull
        End Sub

        Public Function IsGroup_NameNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Group_NameColumn)
        End Function

        Public Sub SetGroup_NameNull()
            Me(Me.tableACT_Group.Group_NameColumn) = System.Convert.DBNull
        End Sub

        Public Function IsDivisionNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.DivisionColumn)
        End Function

        Public Sub SetDivisionNull()
            Me(Me.tableACT_Group.DivisionColumn) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_1Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Address_1Column)
        End Function

        Public Sub SetAddress_1Null()
            Me(Me.tableACT_Group.Address_1Column) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_2Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Address_2Column)
        End Function

        Public Sub SetAddress_2Null()
            Me(Me.tableACT_Group.Address_2Column) = System.Convert.DBNull
        End Sub

        Public Function IsAddress_3Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Address_3Column)
        End Function

        Public Sub SetAddress_3Null()
            Me(Me.tableACT_Group.Address_3Column) = System.Convert.DBNull
        End Sub

        Public Function IsCityNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.CityColumn)
        End Function

        Public Sub SetCityNull()
            Me(Me.tableACT_Group.CityColumn) = System.Convert.DBNull
        End Sub

        Public Function IsStateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.StateColumn)
        End Function

        Public Sub SetStateNull()
            Me(Me.tableACT_Group.StateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsZipNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.ZipColumn)
        End Function

        Public Sub SetZipNull()
            Me(Me.tableACT_Group.ZipColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCountryNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.CountryColumn)
        End Function

        Public Sub SetCountryNull()
            Me(Me.tableACT_Group.CountryColumn) = System.Convert.DBNull
        End Sub

        Public Function IsPriorityNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.PriorityColumn)
        End Function

        Public Sub SetPriorityNull()
            Me(Me.tableACT_Group.PriorityColumn) = System.Convert.DBNull
        End Sub

        Public Function IsUser_1Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_1Column)
        End Function

        Public Sub SetUser_1Null()
            Me(Me.tableACT_Group.User_1Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_2Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_2Column)
        End Function

        Public Sub SetUser_2Null()
            Me(Me.tableACT_Group.User_2Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_3Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_3Column)
        End Function

        Public Sub SetUser_3Null()
            Me(Me.tableACT_Group.User_3Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_4Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_4Column)
        End Function

        Public Sub SetUser_4Null()
            Me(Me.tableACT_Group.User_4Column) = System.Convert.DBNull
        End Sub

        Public Function IsDescriptionNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.DescriptionColumn)
        End Function

        Public Sub SetDescriptionNull()
            Me(Me.tableACT_Group.DescriptionColumn) = System.Convert.DBNull
        End Sub

        Public Function IsUser_5Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_5Column)
        End Function

        Public Sub SetUser_5Null()
            Me(Me.tableACT_Group.User_5Column) = System.Convert.DBNull
        End Sub

        Public Function IsUser_6Null() As Boolean
            Return Me.IsNull(Me.tableACT_Group.User_6Column)
        End Function

        Public Sub SetUser_6Null()
            Me(Me.tableACT_Group.User_6Column) = System.Convert.DBNull
        End Sub

        Public Function IsRecord_CreatorNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Record_CreatorColumn)
        End Function

        Public Sub SetRecord_CreatorNull()
            Me(Me.tableACT_Group.Record_CreatorColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Use this before reading Parent_ID; it is the only way to read the column without risking
        ''' StrongTypingException.
        ''' </summary>
        Public Function IsParent_IDNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Parent_IDColumn)
        End Function

        Public Sub SetParent_IDNull()
            Me(Me.tableACT_Group.Parent_IDColumn) = System.Convert.DBNull
        End Sub

        Public Function IsGroup_LevelNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Group_LevelColumn)
        End Function

        Public Sub SetGroup_LevelNull()
            Me(Me.tableACT_Group.Group_LevelColumn) = System.Convert.DBNull
        End Sub

        Public Function Is_RegionNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group._RegionColumn)
        End Function

        Public Sub Set_RegionNull()
            Me(Me.tableACT_Group._RegionColumn) = System.Convert.DBNull
        End Sub

        Public Function IsIndustryNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.IndustryColumn)
        End Function

        Public Sub SetIndustryNull()
            Me(Me.tableACT_Group.IndustryColumn) = System.Convert.DBNull
        End Sub

        Public Function IsSIC_CodeNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.SIC_CodeColumn)
        End Function

        Public Sub SetSIC_CodeNull()
            Me(Me.tableACT_Group.SIC_CodeColumn) = System.Convert.DBNull
        End Sub

        Public Function IsNumber_of_EmployeesNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Number_of_EmployeesColumn)
        End Function

        Public Sub SetNumber_of_EmployeesNull()
            Me(Me.tableACT_Group.Number_of_EmployeesColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Lets callers tell an unset revenue apart from a real zero, because the Decimal getter
        ''' cannot return DBNull.
        ''' </summary>
        Public Function IsRevenueNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.RevenueColumn)
        End Function

        Public Sub SetRevenueNull()
            Me(Me.tableACT_Group.RevenueColumn) = System.Convert.DBNull
        End Sub

        Public Function IsContact_CountNull() As Boolean
            Return Me.IsNull(Me.tableACT_Group.Contact_CountColumn)
        End Function

        Public Sub SetContact_CountNull()
            Me(Me.tableACT_Group.Contact_CountColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Returns the member rows whose ACT_Group_Id matches this group through the named
        ''' relation. GetChildRows builds a DataRow array using the child table's row type, which is
        ''' why the cast to ACT_GroupMembersRow() succeeds; the array is empty when the group has no
        ''' members.
        ''' </summary>
        Public Function GetACT_GroupMembersRows() As ACT_GroupMembersRow()
            Return CType(Me.GetChildRows(Me.Table.ChildRelations("ACT_Group_ACT_GroupMembers")), ACT_GroupMembersRow())
        End Function
    End Class

    ''' <summary>
    ''' Event data for group row changes, carrying the typed row and the DataRowAction; both are
    ''' fixed at construction and exposed read-only.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_GroupRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_GroupRow

        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the row and action as given; neither is validated, so a Nothing row passes
        ''' straight through to handlers.
        ''' </summary>
        Public Sub New(ByVal row As ACT_GroupRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_GroupRow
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
    ''' Typed table of group memberships: each row pairs a ContactID string with the integer key of
    ''' its parent group. It replaces the untyped row factory so every row it creates is an
    ''' ACT_GroupMembersRow.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_GroupMembersDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Column references cached for the typed accessors; set by InitClass on normal
        ''' construction or by InitVars after cloning, and Nothing before either has run.
        ''' </summary>
        Private columnContactID As DataColumn

        Private columnACT_Group_Id As DataColumn

        ''' <summary>
        ''' The four typed events mirror DataTable's RowChanging, RowChanged, RowDeleting and
        ''' RowDeleted, and are raised from the overrides below after the base events.
        ''' </summary>
        Public Event ACT_GroupMembersRowChanging As ACT_GroupMembersRowChangeEventHandler

        Public Event ACT_GroupMembersRowDeleted As ACT_GroupMembersRowChangeEventHandler

        Public Event ACT_GroupMembersRowDeleting As ACT_GroupMembersRowChangeEventHandler

        Public Event ACT_GroupMembersRowChanged As ACT_GroupMembersRowChangeEventHandler

        ''' <summary>
        ''' Names the table "ACT_GroupMembers" and builds its two columns, so a table made this way
        ''' is ready to use straight away.
        ''' </summary>
        Friend Sub New()
            MyBase.New("ACT_GroupMembers")
            Me.InitClass()
        End Sub

        ''' <summary>
        ''' Copies settings from an existing table. CaseSensitive, Locale and Namespace are copied
        ''' only when they differ from the owning DataSet's, leaving them inherited otherwise. The
        ''' source table must belong to a DataSet, since table.DataSet is dereferenced. No columns
        ''' are created here, so the column fields stay Nothing until InitVars runs.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their string form, so two CultureInfo objects with the same
            ' name count as equal and nothing is copied.
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Hidden from property grids; returns the same number as Rows.Count, counting rows in
        ''' every state, including Deleted ones not yet accepted.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Friend ReadOnly Property ContactIDColumn() As DataColumn
            Get
                Return Me.columnContactID
            End Get
        End Property

        Friend ReadOnly Property ACT_Group_IdColumn() As DataColumn
            Get
                Return Me.columnACT_Group_Id
            End Get
        End Property

        ''' <summary>
        ''' Indexes Rows by position and casts the result; an out-of-range index throws from the
        ''' Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ACT_GroupMembersRow
            Get
                Return CType(Me.Rows(index), ACT_GroupMembersRow)
            End Get
        End Property

        ''' <summary>
        ''' Adds an already built row; it must come from this table's NewRow or
        ''' NewACT_GroupMembersRow, otherwise Rows.Add throws.
        ''' </summary>
        Public Overloads Sub AddACT_GroupMembersRow(ByVal row As ACT_GroupMembersRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and attaches a new member row in one call. The ItemArray order must match
        ''' the column order set in InitClass: ContactID first, then the group key. The key is read
        ''' from the parent row's cell at position 32, so that cell is the one the relation is
        ''' expected to join on. Rows.Add runs constraint checks and raises the change events.
        ''' </summary>
        Public Overloads Function AddACT_GroupMembersRow(ByVal ContactID As String, ByVal parentACT_GroupRowByACT_Group_ACT_GroupMembers As ACT_GroupRow) As ACT_GroupMembersRow
            Dim rowACT_GroupMembersRow As ACT_GroupMembersRow = CType(Me.NewRow(), ACT_GroupMembersRow)
            ' Assigning ItemArray sets every column at once. A Nothing parent row throws here,
            ' before the row is added.
            rowACT_GroupMembersRow.ItemArray = New Object() {ContactID, parentACT_GroupRowByACT_Group_ACT_GroupMembers(32)}
            Me.Rows.Add(rowACT_GroupMembersRow)
            Return rowACT_GroupMembersRow
        End Function

        ''' <summary>
        ''' Lets For Each run straight over the table. It yields the rows as Object, and each one
        ''' can be cast to ACT_GroupMembersRow.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' Base Clone copies the schema into a new table made by CreateInstance. That new table's
        ''' column fields are still Nothing, so InitVars must re-bind them by name, or the typed
        ''' accessors on the clone's rows would fail.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ACT_GroupMembersDataTable = CType(MyBase.Clone(), ACT_GroupMembersDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Called by the DataTable base (for example from Clone) so copies keep this typed class
        ''' instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New ACT_GroupMembersDataTable()
        End Function

        ''' <summary>
        ''' Looks the columns up by name. If a column named "ContactID" or "ACT_Group_Id" is
        ''' missing, the matching field is Nothing and the accessors that use it fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnContactID = MyBase.Columns("ContactID")
            Me.columnACT_Group_Id = MyBase.Columns("ACT_Group_Id")
        End Sub

        ''' <summary>
        ''' Creates the schema in the order ItemArray expects. ContactID is a String mapped as an
        ''' XML element. ACT_Group_Id is an Integer mapped as Hidden, so it is left out of the
        ''' table's normal XML element and attribute output.
        ''' </summary>
        Private Sub InitClass()
            Me.columnContactID = New DataColumn("ContactID", GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnContactID)
            Me.columnACT_Group_Id = New DataColumn("ACT_Group_Id", GetType(Integer), Nothing, MappingType.Hidden)
            Me.Columns.Add(Me.columnACT_Group_Id)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row with the table's schema; it is not part of the table until
        ''' passed to AddACT_GroupMembersRow or Rows.Add.
        ''' </summary>
        Public Function NewACT_GroupMembersRow() As ACT_GroupMembersRow
            Return CType(Me.NewRow(), ACT_GroupMembersRow)
        End Function

        ''' <summary>
        ''' The DataTable base calls this whenever it needs a row object, which is what makes NewRow
        ''' and the loading paths produce ACT_GroupMembersRow instances.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_GroupMembersRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base which row class this table uses, so arrays of rows it creates, such as
        ''' results of Select, are typed arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_GroupMembersRow)
        End Function

        ''' <summary>
        ''' Calls the base first, so plain RowChanged handlers run before typed
        ''' ACT_GroupMembersRowChanged handlers; the cast holds because every row here comes from
        ''' NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ACT_GroupMembersRowChanged(Me, New ACT_GroupMembersRowChangeEvent(CType(e.Row, ACT_GroupMembersRow), e.Action))
        End Sub

        ''' <summary>
        ''' Typed counterpart of RowChanging. An exception thrown by a handler propagates out of the
        ''' edit that caused it.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ACT_GroupMembersRowChanging(Me, New ACT_GroupMembersRowChangeEvent(CType(e.Row, ACT_GroupMembersRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised after a row is deleted. The row is still the same object, but reading its current
        ''' values is no longer possible.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ACT_GroupMembersRowDeleted(Me, New ACT_GroupMembersRowChangeEvent(CType(e.Row, ACT_GroupMembersRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before deletion while the row's values can still be read, for example to look up
        ''' its group.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ACT_GroupMembersRowDeleting(Me, New ACT_GroupMembersRowChangeEvent(CType(e.Row, ACT_GroupMembersRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection outright instead of marking it Deleted,
        ''' so there is no delete left to send to a data source.
        ''' </summary>
        Public Sub RemoveACT_GroupMembersRow(ByVal row As ACT_GroupMembersRow)
            Me.Rows.Remove(row)
        End Sub
    End Class

    ''' <summary>
    ''' Typed row for the members table. It exposes ContactID and the parent group through the named
    ''' relation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_GroupMembersRow
        Inherits DataRow

        ''' <summary>
        ''' Owning table cast once in the constructor, so each accessor can reach its cached column
        ''' without re-casting.
        ''' </summary>
        Private tableACT_GroupMembers As ACT_GroupMembersDataTable

        ''' <summary>
        ''' Only the table's NewRowFromBuilder calls this, which guarantees the cast of Me.Table to
        ''' the typed table succeeds.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableACT_GroupMembers = CType(Me.Table, ACT_GroupMembersDataTable)
        End Sub

        ''' <summary>
        ''' Reading a DBNull ContactID fails the String cast and is rethrown as
        ''' StrongTypingException; check IsContactIDNull first.
        ''' </summary>
        Public Property ContactID() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_GroupMembers.ContactIDColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_GroupMembers.ContactIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the parent group through the "ACT_Group_ACT_GroupMembers" relation. Reading
        ''' returns Nothing when no group row matches this row's ACT_Group_Id. Setting a group
        ''' copies that group's key into ACT_Group_Id.
        ''' </summary>
        Public Property ACT_GroupRow() As ACT_GroupRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("ACT_Group_ACT_GroupMembers")), ACT_GroupRow)
            End Get
            Set(ByVal Value As ACT_GroupRow)
                Me.SetParentRow(Value, Me.Table.ParentRelations("ACT_Group_ACT_GroupMembers"))
            End Set
        End Property

        Public Function IsContactIDNull() As Boolean
            Return Me.IsNull(Me.tableACT_GroupMembers.ContactIDColumn)
        End Function

        Public Sub SetContactIDNull()
            Me(Me.tableACT_GroupMembers.ContactIDColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event data for member row changes; the row and action are captured at construction and
    ''' exposed read-only.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class ACT_GroupMembersRowChangeEvent
        Inherits EventArgs

        Private eventRow As ACT_GroupMembersRow

        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the row and action exactly as passed; the table's overrides supply the same row
        ''' and action that the base DataRowChangeEventArgs carried.
        ''' </summary>
        Public Sub New(ByVal row As ACT_GroupMembersRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ACT_GroupMembersRow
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Partial Public Class ACT_ListTableDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Typed counterparts of DataTable's row events, declared in the same way as the member
        ''' table's events.
        ''' </summary>
        Public Event ACT_ListTableRowDeleting As ACT_ListTableRowChangeEventHandler

        Public Event ACT_ListTableRowChanged As ACT_ListTableRowChangeEventHandler

        Public Event ACT_ListTableRowChanging As ACT_ListTableRowChangeEventHandler

        ''' <summary>
        ''' Cached column references, Nothing until they are assigned.
        ''' </summary>
        Private columnUnique_Id As DataColumn

        Private columnDirectory_Type As DataColumn

        Private columnDirectory_Name As DataColumn

        Public Event ACT_ListTableRowDeleted As ACT_ListTableRowChangeEventHandler

        ''' <summary>
        ''' Names the table "ACT_ListTable" and runs InitClass to build its schema before the table
        ''' is used.
        ''' </summary>
        Friend Sub New()
            MyBase.New("ACT_ListTable")
            Me.InitClass()
        End Sub

    End Class

End Class
