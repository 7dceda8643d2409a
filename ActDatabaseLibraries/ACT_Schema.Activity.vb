' Defines a strongly typed table of activity records and the row class that reads and writes its
' cells through typed properties. InitClass builds the table's 28 columns in a fixed order, and
' every row accessor later reaches its cell through the column objects that step stores, so it has
' to run before any row is read or written. New rows come from NewACT_ActivityRow, which goes
' through the DataTable row factory into NewRowFromBuilder, and each row caches its owning table
' when it is constructed. Row edits and deletions pass through the four overridden notification
' methods, which raise them again as typed events after the base DataTable events.
Option Strict Off
Option Explicit On



Partial Public Class ACT_Schema
    Inherits DataSet

    Partial Public Class ACT_ActivityDataTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' Creates each column with no expression, so all 28 are plain stored columns, and none is
        ''' given a default value, so a fresh row holds DBNull in every cell until written. The Add
        ''' order fixes each column's ordinal, so positional access and item arrays depend on it:
        ''' Unique Id is 0 and Total Duration is 27.
        ''' </summary>
        Private Sub InitClass()
            ' MappingType.Element makes each column serialize as a child element of its row when
            ' the DataSet writes XML; names such as "Unique Id" contain spaces, so the DataSet
            ' encodes them into legal XML element names on write and decodes them on read.
            Me.columnUnique_Id = New System.Data.DataColumn("Unique Id", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnUnique_Id)
            Me.columnCreate_Timestamp = New System.Data.DataColumn("Create Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCreate_Timestamp)
            Me.columnEdit_Timestamp = New System.Data.DataColumn("Edit Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnEdit_Timestamp)
            Me.columnMerge_Timestamp = New System.Data.DataColumn("Merge Timestamp", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnMerge_Timestamp)
            ' The column name includes a slash, so in a DataTable filter or computed expression it
            ' has to be bracketed, as in Select("[Public/Private] = 'x'"); unbracketed, the slash
            ' would parse as division.
            Me.column_Public_Private = New System.Data.DataColumn("Public/Private", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Public_Private)
            Me.columnType = New System.Data.DataColumn("Type", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnType)
            Me.columnPriority = New System.Data.DataColumn("Priority", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnPriority)
            Me.columnRegarding = New System.Data.DataColumn("Regarding", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRegarding)
            ' Date/Time and the other five DateTime columns (Create, Edit and Merge Timestamp, End
            ' Time, Exception Date) compare chronologically in sorts and filters, unlike the
            ' String columns.
            Me.column_Date_Time = New System.Data.DataColumn("Date/Time", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_Date_Time)
            Me.columnEnd_Time = New System.Data.DataColumn("End Time", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnEnd_Time)
            ' Duration is stored as text, not as a number or TimeSpan, so sorting or comparing it
            ' compares strings: "10" sorts before "9". The same holds for Lead Time, Contact Count
            ' and Total Duration.
            Me.columnDuration = New System.Data.DataColumn("Duration", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDuration)
            Me.columnTimeless_Status = New System.Data.DataColumn("Timeless Status", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnTimeless_Status)
            Me.columnLead_Time = New System.Data.DataColumn("Lead Time", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnLead_Time)
            Me.columnAlarm_Status = New System.Data.DataColumn("Alarm Status", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnAlarm_Status)
            Me.columnBanner_Color = New System.Data.DataColumn("Banner Color", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnBanner_Color)
            Me.column_E_mail_Status = New System.Data.DataColumn("E-mail Status", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.column_E_mail_Status)
            Me.columnRecurring_Map = New System.Data.DataColumn("Recurring Map", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRecurring_Map)
            Me.columnScheduled_For = New System.Data.DataColumn("Scheduled For", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnScheduled_For)
            Me.columnScheduled_By = New System.Data.DataColumn("Scheduled By", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnScheduled_By)
            Me.columnGroup = New System.Data.DataColumn("Group", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnGroup)
            Me.columnScheduled_With = New System.Data.DataColumn("Scheduled With", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnScheduled_With)
            Me.columnCleared_Status = New System.Data.DataColumn("Cleared Status", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnCleared_Status)
            Me.columnRecurring_Identifier = New System.Data.DataColumn("Recurring Identifier", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRecurring_Identifier)
            Me.columnRecurring_Exceptions = New System.Data.DataColumn("Recurring Exceptions", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnRecurring_Exceptions)
            Me.columnException_Date = New System.Data.DataColumn("Exception Date", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnException_Date)
            Me.columnDetails = New System.Data.DataColumn("Details", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnDetails)
            Me.columnContact_Count = New System.Data.DataColumn("Contact Count", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnContact_Count)
            Me.columnTotal_Duration = New System.Data.DataColumn("Total Duration", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnTotal_Duration)
        End Sub

        ''' <summary>
        ''' NewRow calls back into NewRowFromBuilder below, so the result is always an
        ''' ACT_ActivityRow and the CType cannot fail. The row has this table's schema but is
        ''' detached: it raises no row events and is not in Rows until it is passed to Rows.Add.
        ''' </summary>
        Public Function NewACT_ActivityRow() As ACT_ActivityRow
            Dim rowACT_ActivityRow As ACT_ActivityRow = CType(Me.NewRow, ACT_ActivityRow)
            Return rowACT_ActivityRow
        End Function

        ''' <summary>
        ''' DataTable calls this factory for the rows it builds, so every row of this table is an
        ''' ACT_ActivityRow; the casts in NewACT_ActivityRow and in the event overrides rely on
        ''' that.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ACT_ActivityRow(builder)
        End Function

        ''' <summary>
        ''' Reports the row class to DataTable, which uses it where it needs the row type without
        ''' having a row, such as when allocating typed row arrays; it must name the same class that
        ''' NewRowFromBuilder returns.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ACT_ActivityRow)
        End Function

        ''' <summary>
        ''' Calling the base first lets handlers of the plain RowChanged event see the change before
        ''' the typed ACT_ActivityRowChanged handlers; e.Action, which tells Add, Change, Commit,
        ''' Rollback and the like apart, is passed on unchanged.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The CType cannot fail because every row of this table comes from NewRowFromBuilder;
            ' the new event args carry the typed row, so handlers need no cast of their own.
            RaiseEvent ACT_ActivityRowChanged(Me, New ACT_ActivityRowChangeEvent(CType(e.Row, ACT_ActivityRow), e.Action))
        End Sub

        ''' <summary>
        ''' Runs before the change is applied; the base call runs the standard RowChanging handlers
        ''' first, and an exception thrown by either set of handlers propagates to the code that
        ''' changed the row.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ACT_ActivityRowChanging(Me, New ACT_ActivityRowChangeEvent(CType(e.Row, ACT_ActivityRow), e.Action))
        End Sub

        ''' <summary>
        ''' Runs after a deletion; an Added row that was never accepted has already left Rows, while
        ''' any other row stays with RowState Deleted, and its current values can no longer be read
        ''' through the typed properties.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ACT_ActivityRowDeleted(Me, New ACT_ActivityRowChangeEvent(CType(e.Row, ACT_ActivityRow), e.Action))
        End Sub

        ''' <summary>
        ''' Runs before the deletion takes effect, so handlers here can still read the row's current
        ''' values through the typed properties.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ACT_ActivityRowDeleting(Me, New ACT_ActivityRowChangeEvent(CType(e.Row, ACT_ActivityRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes and then accepts the change, so the row disappears outright instead
        ''' of staying in the table marked Deleted; the deleting and deleted overrides above still
        ''' fire, but no pending deletion is left for a later update to act on.
        ''' </summary>
        Public Sub RemoveACT_ActivityRow(ByVal row As ACT_ActivityRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

    <DebuggerStepThrough()> Partial Public Class ACT_ActivityRow
        Inherits DataRow

        ''' <summary>
        ''' Cached table reference that every accessor uses to find its column object; it is set
        ''' once at construction and keeps pointing at the creating table.
        ''' </summary>
        Private tableACT_Activity As ACT_ActivityDataTable

        ''' <summary>
        ''' Friend, so rows are made only through the table's factory path; Me.Table is already the
        ''' table that supplied the builder, which is why this cast matches NewRowFromBuilder.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableACT_Activity = CType(Me.Table, ACT_ActivityDataTable)
        End Sub

        ''' <summary>
        ''' Every property below follows this pattern: the getter indexes the row by the cached
        ''' DataColumn object rather than by name or ordinal, and converts the stored Object to the
        ''' property type.
        ''' </summary>
        Public Property Unique_Id() As String
            Get
                Try
                    ' When the cell holds DBNull, as on a new row before it is written, CType
                    ' raises InvalidCastException; a value of the column's own type converts
                    ' without loss.
                    Return CType(Me(Me.tableACT_Activity.Unique_IdColumn), String)
                Catch e As InvalidCastException
                    ' The cast failure is wrapped as StrongTypingException with the original as
                    ' inner exception, so callers should test IsUnique_IdNull first instead of
                    ' catching; only InvalidCastException is translated, so other errors, such as
                    ' reading a deleted row, surface unchanged.
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Writing through the indexer checks the value against the String column type; on
                ' a row already in the table it raises the column and row change events that
                ' OnRowChanging and OnRowChanged turn into typed events.
                Me(Me.tableACT_Activity.Unique_IdColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Date properties use the same pattern against a DateTime column, so a null Create
        ''' Timestamp surfaces as StrongTypingException rather than as a default Date value.
        ''' </summary>
        Public Property Create_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Create_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' The Date is stored in the DateTime column as given; this setter does no
                ' time-zone or Kind adjustment.
                Me(Me.tableACT_Activity.Create_TimestampColumn) = Value
            End Set
        End Property

        Public Property Edit_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Edit_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Activity.Edit_TimestampColumn) = Value
            End Set
        End Property

        Public Property Merge_Timestamp() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Merge_TimestampColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Activity.Merge_TimestampColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the column named "Public/Private".
        ''' </summary>
        Public Property _Public_Private() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity._Public_PrivateColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity._Public_PrivateColumn) = Value
            End Set
        End Property

        Public Property Type() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.TypeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.TypeColumn) = Value
            End Set
        End Property

        Public Property Priority() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.PriorityColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.PriorityColumn) = Value
            End Set
        End Property

        Public Property Regarding() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.RegardingColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.RegardingColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Maps to the "Date/Time" column; because the getter throws on DBNull, code that orders or
        ''' filters activities by this value should check Is_Date_TimeNull first.
        ''' </summary>
        Public Property _Date_Time() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity._Date_TimeColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Activity._Date_TimeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' End Time is held separately from Date/Time and from the text Duration column; nothing in
        ''' this class keeps the three consistent, so each must be written on its own.
        ''' </summary>
        Public Property End_Time() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.End_TimeColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Activity.End_TimeColumn) = Value
            End Set
        End Property

        Public Property Duration() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.DurationColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.DurationColumn) = Value
            End Set
        End Property

        Public Property Timeless_Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Timeless_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Timeless_StatusColumn) = Value
            End Set
        End Property

        Public Property Lead_Time() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Lead_TimeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Lead_TimeColumn) = Value
            End Set
        End Property

        Public Property Alarm_Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Alarm_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Alarm_StatusColumn) = Value
            End Set
        End Property

        Public Property Banner_Color() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Banner_ColorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Banner_ColorColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the column named "E-mail Status".
        ''' </summary>
        Public Property _E_mail_Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity._E_mail_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity._E_mail_StatusColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Recurring Map, Recurring Identifier and Recurring Exceptions are stored as opaque text;
        ''' this class neither parses nor checks their contents.
        ''' </summary>
        Public Property Recurring_Map() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Recurring_MapColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Recurring_MapColumn) = Value
            End Set
        End Property

        Public Property Scheduled_For() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Scheduled_ForColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Scheduled_ForColumn) = Value
            End Set
        End Property

        Public Property Scheduled_By() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Scheduled_ByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Scheduled_ByColumn) = Value
            End Set
        End Property

        Public Property Group() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.GroupColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.GroupColumn) = Value
            End Set
        End Property

        Public Property Scheduled_With() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Scheduled_WithColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Scheduled_WithColumn) = Value
            End Set
        End Property

        Public Property Cleared_Status() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Cleared_StatusColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Cleared_StatusColumn) = Value
            End Set
        End Property

        Public Property Recurring_Identifier() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Recurring_IdentifierColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Recurring_IdentifierColumn) = Value
            End Set
        End Property

        Public Property Recurring_Exceptions() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Recurring_ExceptionsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Recurring_ExceptionsColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the DateTime column "Exception Date"; as with the other Date properties, a DBNull
        ''' cell makes the getter throw.
        ''' </summary>
        Public Property Exception_Date() As Date
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Exception_DateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(Me.tableACT_Activity.Exception_DateColumn) = Value
            End Set
        End Property

        Public Property Details() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.DetailsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.DetailsColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The column is typed String, so this returns text; a caller that needs a number must
        ''' convert it and handle DBNull and non-numeric text itself.
        ''' </summary>
        Public Property Contact_Count() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Contact_CountColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Contact_CountColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Total Duration is likewise text, so an aggregate such as Compute("Sum([Total
        ''' Duration])", "") is rejected by the expression engine, which does not sum String
        ''' columns.
        ''' </summary>
        Public Property Total_Duration() As String
            Get
                Try
                    Return CType(Me(Me.tableACT_Activity.Total_DurationColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableACT_Activity.Total_DurationColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' IsNull tests the cell for DBNull through the same column object the property uses; this
        ''' is the check to run before calling the Unique_Id getter.
        ''' </summary>
        Public Function IsUnique_IdNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Unique_IdColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull rather than Nothing or an empty string, so afterwards IsUnique_IdNull
        ''' returns True and the Unique_Id getter throws StrongTypingException; like a normal set,
        ''' it raises change events on a row that is in the table.
        ''' </summary>
        Public Sub SetUnique_IdNull()
            Me(Me.tableACT_Activity.Unique_IdColumn) = System.Convert.DBNull
        End Sub

        Public Function IsCreate_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Create_TimestampColumn)
        End Function

        ''' <summary>
        ''' The typed Date setter cannot store DBNull, because Nothing passed to a Date parameter
        ''' becomes the default Date value; this method is the typed way to clear a timestamp.
        ''' </summary>
        Public Sub SetCreate_TimestampNull()
            Me(Me.tableACT_Activity.Create_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsEdit_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Edit_TimestampColumn)
        End Function

        Public Sub SetEdit_TimestampNull()
            Me(Me.tableACT_Activity.Edit_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function IsMerge_TimestampNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Merge_TimestampColumn)
        End Function

        Public Sub SetMerge_TimestampNull()
            Me(Me.tableACT_Activity.Merge_TimestampColumn) = System.Convert.DBNull
        End Sub

        Public Function Is_Public_PrivateNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity._Public_PrivateColumn)
        End Function

        Public Sub Set_Public_PrivateNull()
            Me(Me.tableACT_Activity._Public_PrivateColumn) = System.Convert.DBNull
        End Sub

        Public Function IsTypeNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.TypeColumn)
        End Function

        Public Sub SetTypeNull()
            Me(Me.tableACT_Activity.TypeColumn) = System.Convert.DBNull
        End Sub

        Public Function IsPriorityNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.PriorityColumn)
        End Function

        Public Sub SetPriorityNull()
            Me(Me.tableACT_Activity.PriorityColumn) = System.Convert.DBNull
        End Sub

        Public Function IsRegardingNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.RegardingColumn)
        End Function

        Public Sub SetRegardingNull()
            Me(Me.tableACT_Activity.RegardingColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Example: after Set_Date_TimeNull, Is_Date_TimeNull returns True; assigning _Date_Time =
        ''' Nothing instead stores 1/1/0001 12:00 AM, and Is_Date_TimeNull returns False.
        ''' </summary>
        Public Function Is_Date_TimeNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity._Date_TimeColumn)
        End Function

        Public Sub Set_Date_TimeNull()
            Me(Me.tableACT_Activity._Date_TimeColumn) = System.Convert.DBNull
        End Sub

        Public Function IsEnd_TimeNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.End_TimeColumn)
        End Function

        Public Sub SetEnd_TimeNull()
            Me(Me.tableACT_Activity.End_TimeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' For String columns, setting Duration to "" stores an empty string and IsDurationNull
        ''' stays False; this method stores DBNull, which makes it True and the getter throw.
        ''' </summary>
        Public Function IsDurationNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.DurationColumn)
        End Function

        Public Sub SetDurationNull()
            Me(Me.tableACT_Activity.DurationColumn) = System.Convert.DBNull
        End Sub

        Public Function IsTimeless_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Timeless_StatusColumn)
        End Function

        Public Sub SetTimeless_StatusNull()
            Me(Me.tableACT_Activity.Timeless_StatusColumn) = System.Convert.DBNull
        End Sub

        Public Function IsLead_TimeNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Lead_TimeColumn)
        End Function

        Public Sub SetLead_TimeNull()
            Me(Me.tableACT_Activity.Lead_TimeColumn) = System.Convert.DBNull
        End Sub

        Public Function IsAlarm_StatusNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Alarm_StatusColumn)
        End Function

        Public Sub SetAlarm_StatusNull()
            Me(Me.tableACT_Activity.Alarm_StatusColumn) = System.Convert.DBNull
        End Sub

        Public Function IsBanner_ColorNull() As Boolean
            Return Me.IsNull(Me.tableACT_Activity.Banner_ColorColumn)
        End Function

        ''' <summary>
        ''' Clearing stores DBNull, so a later Banner_Color read throws StrongTypingException until
        ''' a value is set again.
        ''' </summary>
        Public Sub SetBanner_ColorNull()
            Me(Me.tableACT_Activity.Banner_ColorColumn) = System.Convert.DBNull
        End Sub

    End Class

End Class
