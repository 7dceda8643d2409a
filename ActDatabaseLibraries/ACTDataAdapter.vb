' Moves data between ACT objects, reached through an ACTConnection, and ADO.NET DataSets by
' implementing IDataAdapter. The constructors open the connection, save a table name and,
' optionally, a query string or column/keyword constraints, then set the defaults (Add for missing
' schema, Passthrough for missing mappings). Fill builds a query from those saved values and hands
' it to FillTable, which finds or builds the target DataTable and copies each ACT record into it
' through ACTObject. Update works in the other direction: modified and added rows pass through
' UpdateACTTable and UpdateACTRow, which resolve each row's ACT object and table mapping and
' insert the row. FillSchema adds columns taken from the fixed typed schemas in GetSchemaTable.
Imports System.Data.Common
Imports MetaDataExceptionManagement.ExceptionHandler

''' <summary>
''' Fill, FillSchema and Update all read the same shared state: the open connection, the saved table
''' name, the table mappings and the two missing-action settings.
''' </summary>
Public Class ACTDataAdapter
	Implements System.Data.IDataAdapter

	''' <summary>
	''' Open connection used by every fill, update and object lookup; each constructor assigns it
	''' and opens it before any other step runs.
	''' </summary>
	Dim db As ACTConnection
	''' <summary>
	''' ACT object name used whenever Fill, FillSchema or Update is called without an explicit name.
	''' </summary>
	Dim msTableName As String
	''' <summary>
	''' When it is non-blank, Fill runs this query in preference to any saved column constraints.
	''' </summary>
	Dim msQueryString As String
	''' <summary>
	''' Column names paired with msKeywords for constrained fills; the single-column constructors
	''' fill slot 0, and the array constructors replace the whole array.
	''' </summary>
	Dim msColumnNames(0) As String
	''' <summary>
	''' Starts as one slot holding Nothing, so an adapter built without constraints fails Fill's
	''' keyword check and reads the whole table.
	''' </summary>
	Dim msKeywords(0) As String
	Dim moCommand As ACTCommand
	''' <summary>
	''' Defaults to Passthrough; when no table or column mapping exists, Fill, FillSchema and Update
	''' use it to decide whether to use the source name, throw, or skip.
	''' </summary>
	Public Property MissingMappingAction As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return mappingAction
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
			mappingAction = Value
		End Set
	End Property
	''' <summary>
	''' Defaults to Add; when FillTable finds no target table in the DataSet, Add and AddWithKey
	''' build one, Ignore skips the fill, and Error throws.
	''' </summary>
	Public Property MissingSchemaAction As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return schemaAction
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
			schemaAction = Value
		End Set
	End Property
	''' <summary>
	''' Returns the collection the constructors create; callers add mappings to it, and the lookups
	''' here search it by source table name.
	''' </summary>
	Public ReadOnly Property TableMappings As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Return tableMaps
		End Get
	End Property

	''' <summary>
	''' Backing fields for the IDataAdapter properties; tableMaps stays Nothing until a constructor
	''' assigns it.
	''' </summary>
	Private mappingAction As System.Data.MissingMappingAction
	Private schemaAction As System.Data.MissingSchemaAction
	Private tableMaps As System.Data.ITableMappingCollection

	Dim continueUpdate As Boolean
	Dim acceptChanges As Boolean

	''' <summary>
	''' When True, UpdateACTRow skips its row-error check and counts each row as 0.
	''' </summary>
	Public Property ContinueUpdateOnError As Boolean
		Get
			Return continueUpdate
		End Get
		Set(ByVal Value As Boolean)
			continueUpdate = Value
		End Set
	End Property
	''' <summary>
	''' FillTable reads this after loading; set it to False to leave the filled rows in the Added
	''' state.
	''' </summary>
	Public Property AcceptChangesDuringFill As Boolean
		Get
			Return acceptChanges
		End Get
		Set(ByVal Value As Boolean)
			acceptChanges = Value
		End Set
	End Property

	'Member Functions
	'/// <summary>
	'///		ACT Data Adapter Constructors
	'/// </summary>
	Public Sub New(ByVal tableName As String, ByVal database As ACTConnection)
		' The argument checks run inside the Try, so a null connection or blank table name goes to
		' HandleMethodException before it is rethrown. A closed connection is opened here, and an
		' Open failure is handed to HandleMethodException inside its own nested Try.
		Try

			'ensure no null values
			If IsNothing(database) Then
				Throw New ArgumentNullException("Null database value is not allowed")
			ElseIf IsStringNull(tableName) Then
				Throw New ArgumentNullException("Null table name value is not allowed")
			End If

			'ensure database is open - get connection string from database connection object
			If database.State <> ConnectionState.Open Then
				Try
					database.Open()
				Catch ex As Exception
					HandleMethodException("Could not open database for ACT data adapter", ex)
				End Try
			End If

			'save database and tablename
			db = database
			msTableName = tableName

			'set default properties
			MissingSchemaAction = MissingSchemaAction.Add
			MissingMappingAction = MissingMappingAction.Passthrough
			ContinueUpdateOnError = False
			AcceptChangesDuringFill = True

			'create new table mappings collection
			tableMaps = New DataTableMappingCollection

		Catch ex As Exception
			HandleMethodException("Error creating ACTDataAdapter: " & ex.Message, ex)
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Unlike the connection overload, the checks run before the Try, so argument errors reach the
	''' caller without passing through HandleMethodException. This overload creates its own
	''' ACTConnection from the string and opens it.
	''' </summary>
	Public Sub New(ByVal tableName As String, ByVal connectionString As String)

		'ensure no null values
		If IsNothing(connectionString) Or IsStringNull(connectionString) Then
			Throw New ArgumentNullException("Null connection string value is not allowed")

		ElseIf IsStringNull(tableName) Then
			Throw New ArgumentNullException("Null table name value is not allowed")
		End If

		Try
			'save database and tablename
			db = New ACTConnection(connectionString)
			db.Open()
			msTableName = tableName

			'set default properties
			MissingSchemaAction = MissingSchemaAction.Add
			MissingMappingAction = MissingMappingAction.Passthrough
			ContinueUpdateOnError = False
			AcceptChangesDuringFill = True

			'create new table mappings collection
			tableMaps = New DataTableMappingCollection
		Catch ex As Exception
			HandleMethodException("Error creating act database object from connection string", ex)
			Throw ex
		End Try
	End Sub
	Public Sub New(ByVal command As ACTCommand, ByVal database As ACTConnection)
		' The command names the table, and the chained constructor sets the defaults and mappings.
		Me.New(command.PrimaryTable, database)
		Try
			moCommand = command
			db = database
		Catch ex As Exception
			HandleMethodException("Error creating act data adapter object", ex)
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' The chained constructor runs first, so the connection is already open and the defaults are
	''' set before the query string is checked; a blank query string still throws at that point.
	''' </summary>
	Public Sub New(ByVal tableName As String, ByVal actQueryString As String, ByVal database As ACTConnection)
		Me.New(tableName, database)
		Try
			'save values
			If IsStringNull(actQueryString) Then
				Throw New ArgumentNullException("Null query string value is not allowed")
			Else
				msQueryString = actQueryString
			End If

		Catch ex As Exception
			HandleMethodException("Error creating new act data adapter", ex)
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Same as the overload above, but the connection is built from the connection string.
	''' </summary>
	Public Sub New(ByVal tableName As String, ByVal actQueryString As String, ByVal connectionString As String)
		Me.New(tableName, connectionString)
		Try
			'save values
			If IsStringNull(actQueryString) Then
				Throw New ArgumentNullException("Null query string value is not allowed")
			Else
				msQueryString = actQueryString
			End If

		Catch ex As Exception
			HandleMethodException("Error creating new act data adapter", ex)
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Stores one column/keyword pair in slot 0 of the one-slot arrays, so Fill sees both lengths
	''' as 1 and runs the single-column query.
	''' </summary>
	Public Sub New(ByVal tableName As String, ByVal constraintColumnName As String, ByVal constraintKeyword As String, ByVal database As ACTConnection)
		Me.New(tableName, database)
		Try
			'save values
			If IsStringNull(constraintColumnName) Then
				Throw New ArgumentNullException("Null column name value is not allowed")
			ElseIf IsStringNull(constraintKeyword) Then
				Throw New ArgumentNullException("Null keyword value is not allowed")
			Else
				msColumnNames(0) = constraintColumnName
				msKeywords(0) = constraintKeyword
			End If

		Catch ex As Exception
			HandleMethodException("Error creating new act data adapater", ex)
			Throw ex
		End Try
	End Sub
	''' <summary>
	''' Same single-pair storage, over a connection built from the string.
	''' </summary>
	Public Sub New(ByVal tableName As String, ByVal constraintColumnName As String, ByVal constraintKeyword As String, ByVal connectionString As String)
		Me.New(tableName, connectionString)
		Try
			'save values
			If IsStringNull(constraintColumnName) Then
				Throw New ArgumentNullException("Null column name value is not allowed")
			ElseIf IsStringNull(constraintKeyword) Then
				Throw New ArgumentNullException("Null keyword value is not allowed")
			Else
				msColumnNames(0) = constraintColumnName
				msKeywords(0) = constraintKeyword
			End If

		Catch ex As Exception
			HandleMethodException("Error creating new act data adapater", ex)
			Throw ex
		End Try
	End Sub
	Public Sub New(ByVal tableName As String, ByVal constraintColumnNames As String(), ByVal constraintKeywords As String(), ByVal database As ACTConnection)
		Me.New(tableName, database)
		Try
			'save values
			If IsNothing(constraintColumnNames) Or constraintColumnNames.Length = 0 Then
				Throw New ArgumentNullException("Null column name value is not allowed")
			ElseIf IsNothing(constraintKeywords) Or constraintKeywords.Length = 0 Then
				Throw New ArgumentNullException("Null keyword value is not allowed")
			Else
				' Array assignment keeps references to the caller's arrays, so later changes to
				' them show up in Fill. The two lengths are never compared.
				msColumnNames = constraintColumnNames
				msKeywords = constraintKeywords
			End If
		Catch ex As Exception
			HandleMethodException("Error creating new act data adapater", ex)
			Throw ex
		End Try
	End Sub
	Public Sub New(ByVal tableName As String, ByVal constraintColumnNames As String(), ByVal constraintKeywords As String(), ByVal connectionString As String)
		Me.New(tableName, connectionString)
		Try
			'save values
			If IsNothing(constraintColumnNames) Or constraintColumnNames.Length = 0 Then
				Throw New ArgumentNullException("Null column name value is not allowed")
			ElseIf IsNothing(constraintKeywords) Or constraintKeywords.Length = 0 Then
				Throw New ArgumentNullException("Null keyword value is not allowed")
			Else
				msColumnNames = constraintColumnNames
				msKeywords = constraintKeywords
			End If
		Catch ex As Exception
			HandleMethodException("Error creating new act data adapater", ex)
			Throw ex
		End Try
	End Sub

	'/// <summary>
	'///		IDataAdapter Methods - Fill Methods
	'/// </summary>
	Public Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill
		Dim iRecordCount As Integer

		If IsNothing(dataSet) Then
			Throw New ArgumentNullException("Null dataset value is not allowed")
		End If

		' The first match wins: a saved query string; then saved constraints, provided the first
		' keyword is non-blank; otherwise the whole table. Example: an adapter built with
		' ("Contact", "City", "Paris", conn) has two arrays of length 1, so NewQueryWithColumn
		' runs.
		Try
			If Not IsStringNull(msQueryString) Then
				iRecordCount = Fill(dataSet, msTableName, msQueryString)
				Return iRecordCount
			ElseIf Not IsNothing(msColumnNames) And msColumnNames.Length > 0 And _
				 Not IsStringNull(msColumnNames.GetLowerBound(0) & "") And Not IsNothing(msKeywords) And _
				 msKeywords.Length > 0 And Not IsStringNull(msKeywords(msKeywords.GetLowerBound(0))) Then
				' Only the case where both lengths are 1 uses the single-column query; any other
				' pair, including two columns with one keyword, goes to QueryAllOnListOfColumns.
				If msColumnNames.Length = 1 And msKeywords.Length = 1 Then
					iRecordCount = Fill(dataSet, msTableName, msColumnNames(msColumnNames.GetLowerBound(0)), msKeywords(msKeywords.GetLowerBound(0)))
					Return iRecordCount
				Else
					iRecordCount = Fill(dataSet, msTableName, msColumnNames, msKeywords)
					Return iRecordCount
				End If
			Else
				iRecordCount = Fill(dataSet, msTableName)
				Return iRecordCount
			End If

		Catch ex As Exception
			HandleMethodException("Error filling dataset value", ex)
			Throw ex
		End Try
	End Function
	''' <summary>
	''' Uses the adapter's saved table name as the source table.
	''' </summary>
	Public Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
		Return FillSchema(dataSet, schemaType, msTableName)
	End Function
	Public Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType, ByVal sourceTableName As String) As System.Data.DataTable()
		Dim ds As System.Data.DataSet
		Dim dt As DataTable
		Dim sDatasetTableName As String
		Dim sSourceTableName As String
		Dim dataTableArray As DataTable()
		Dim allowCreate As Boolean
		Dim hasTableMapping As Boolean
		Dim tableMap As DataTableMapping
		Dim schemaTypeToUse As System.Data.SchemaType

		Try

			' Two slots are allocated, but only slot 0 is ever assigned; slot 1 stays Nothing, and
			' slot 0 also stays Nothing when the table is skipped.
			ReDim dataTableArray(1)  'resize array

			ds = dataSet
			' A blank source name falls back to the adapter's table name for lookups, and any
			' newly created table is then named "Table", unless the Passthrough branch below
			' renames it to the source name. Example: blank name, msTableName "Sales",
			' SchemaType.Source, and no "Sales" table in the DataSet gives a new table named
			' "Table".
			If IsNothing(sourceTableName) Or sourceTableName.Trim.Length = 0 Then
				sourceTableName = msTableName
				sSourceTableName = "Table"
			Else
				sSourceTableName = sourceTableName
			End If

			allowCreate = True
			hasTableMapping = False

			' Under Mapped, an explicit mapping supplies the DataSet table name, Passthrough uses
			' the source name, Error throws, and Ignore clears allowCreate, so the array comes
			' back empty.
			If schemaType = System.Data.SchemaType.Mapped Then
				If Not IsNothing(TableMappings) And TableMappings.Contains(sourceTableName) Then
					hasTableMapping = True
					tableMap = TableMappings(sourceTableName)
					sDatasetTableName = TableMappings(sourceTableName).DataSetTable
				ElseIf MissingMappingAction = System.Data.MissingMappingAction.Passthrough Then
					sDatasetTableName = sourceTableName
					sSourceTableName = sDatasetTableName
				ElseIf MissingMappingAction = System.Data.MissingMappingAction.Error Then
					Throw New ApplicationException("Error finding mapping table for source table " & sourceTableName)
				Else
					allowCreate = False
				End If

				If allowCreate Then
					' An existing DataSet table is reused. Otherwise a new table is created under
					' the source name (not the mapped name) and is not added to the DataSet; the
					' caller receives it only through the array.
					If ds.Tables.Contains(sDatasetTableName) Then
						dt = ds.Tables(sDatasetTableName)
					Else
						dt = New DataTable(sSourceTableName)
					End If
				End If
			Else
				' SchemaType.Source ignores mappings and picks the DataSet table by source name.
				If ds.Tables.Contains(sourceTableName) Then
					dt = ds.Tables(sourceTableName)
				Else
					dt = New DataTable(sSourceTableName)
				End If
			End If

			If allowCreate Then
				If hasTableMapping Then
					schemaTypeToUse = schemaType
				Else
					schemaTypeToUse = System.Data.SchemaType.Source
				End If
				' tableMap is set only when an explicit mapping was found. The columns are added
				' to dt in place, so slot 0 holds the same table that was found or created above.
				dataTableArray(0) = FillSchema(dt, sourceTableName, schemaType, tableMap)
			End If

			Return dataTableArray
		Catch ex As Exception
			HandleMethodException("Error filling schema", ex)
			Throw ex
		End Try

	End Function
	''' <summary>
	''' Adds the schema of the adapter's saved table to a caller's table, using that name's mapping
	''' when one is registered.
	''' </summary>
	Public Function FillSchema(ByVal dataTbl As System.Data.DataTable, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable
		Try

			Dim tableMap As System.Data.Common.DataTableMapping

			If TableMappings.Contains(msTableName) Then
				tableMap = TableMappings(msTableName)
			Else
				tableMap = Nothing
			End If

			Return FillSchema(dataTbl, msTableName, schemaType, tableMap)

		Catch ex As Exception
			HandleMethodException("Error filling schema", ex)
			Throw ex
		End Try
	End Function

	'/// <summary>
	'///		IDataAdapter Methods - Update Methods
	'/// </summary>
	Public Function Update(ByVal ds As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
		Dim iRowsUpdated As Integer

		If IsNothing(ds) Then
			Throw New ArgumentNullException("Null DataSet argument is not allowed.")
		End If
		' Delegates to the name overload with the adapter's saved table name.
		iRowsUpdated = Update(ds, msTableName)
		Return iRowsUpdated
	End Function
	''' <summary>
	''' Each row goes through UpdateACTRow with the adapter's mappings, so each row's own table name
	''' chooses its ACT object and mapping, and rows from different tables can be mixed. A failure
	''' stops the loop at that row, after the earlier rows have already been sent.
	''' </summary>
	Public Function Update(ByVal dataRows() As System.Data.DataRow) As Object
		Dim dataRow As System.Data.DataRow
		Dim i As Integer
		Dim iRowsUpdated As Integer

		' ensure values are not empty
		If IsNothing(dataRows) Or dataRows.GetLength(0) = 0 Then
			Throw New ArgumentNullException("Null data rows array is not allowed.")
		End If

		Try
			For i = dataRows.GetLowerBound(0) To dataRows.GetUpperBound(0) Step 1
				UpdateACTRow(dataRows(i), TableMappings)
			Next
		Catch ex As Exception
			HandleMethodException("Error updating array of rows", ex)
			Throw ex
		End Try
	End Function

	''' <summary>
	''' dt.TableName must be a name that GetACTObjectFromName resolves; the modified and added rows
	''' of dt are sent to that object.
	''' </summary>
	Public Function Update(ByVal ds As System.Data.DataSet, ByVal dt As System.Data.DataTable) As Integer
		Dim iRowsUpdated As Integer
		Dim dbObj As Object

		' ensure no null arguments
		If IsNothing(ds) Then
			Throw New ArgumentNullException("Null dataset value is not allowed.")
		ElseIf IsNothing(dt) Then
			Throw New ArgumentNullException("Null table name is not allowed.")
		End If

		Try
			'update data table in act object
			dbObj = db.GetACTObjectFromName(dt.TableName)
			iRowsUpdated = UpdateACTTable(dt, dbObj)
		Catch ex As Exception
			HandleMethodException("Error updating dataset with table " & dt.TableName, ex)
			Throw ex
		End Try

		'return number of rows
		Return iRowsUpdated
	End Function
	Public Function Update(ByVal ds As System.Data.DataSet, ByVal tableName As String) As Integer
		Dim allowUpdate As Boolean
		Dim sourceTable As System.Data.DataTable

		'test for null values
		If IsNothing(ds) Then
			Throw New ArgumentNullException("Null dataset value is not allowed.")
		ElseIf IsStringNull(tableName) Then
			Throw New ArgumentNullException("Null table name is not allowed.")
		End If

		Try
			allowUpdate = True
			' Without any mappings, Passthrough updates the dataset table that Fill made for that
			' ACT object ("ACT_" and its name); a mapped table is found under its dataset name.
			' Under Ignore an unmapped table updates nothing and returns 0.
			If (IsNothing(TableMappings) Or TableMappings.Count = 0) And _
			 MissingMappingAction = MissingMappingAction.Passthrough Then
				sourceTable = ds.Tables(GetDataTableName(db.GetACTObjectFromName(tableName)))
			ElseIf TableMappings.Contains(tableName) Then
				' The DataSet indexer returns Nothing for a missing table name, and UpdateACTTable
				' then throws on the null table.
				sourceTable = ds.Tables(TableMappings(tableName).DataSetTable)
			Else
				If MissingMappingAction = MissingMappingAction.Error Then
					Throw New ApplicationException("Table " & tableName & " is not defined in table mappings")
				Else
					allowUpdate = False
				End If
			End If

			If allowUpdate Then
				'update data in ACT object
				Return UpdateACTTable(sourceTable, db.GetACTObjectFromName(tableName))
			Else
				Return 0
			End If
		Catch ex As Exception
			HandleMethodException("Error updating dataset with table name " & tableName, ex)
			Throw ex
		End Try
	End Function
	''' <summary>
	''' The collection built here holds only this mapping, so a row is sent only when its table name
	''' matches the mapping's source table; any other row throws under Error and is skipped
	''' otherwise.
	''' </summary>
	Public Function Update(ByVal dataRows() As System.Data.DataRow, ByVal mappings As System.Data.Common.DataTableMapping) As Integer
		Dim dataRow As System.Data.DataRow
		Dim iRowsUpdated As Integer
		Dim tblMapColl As New DataTableMappingCollection
		Dim i As Integer

		'ensure no null values
		If IsNothing(dataRows) Or dataRows.GetLength(0) = 0 Then
			Throw New ArgumentNullException("Null data rows array is not allowed.")
		End If
		Try
			'add mapping table to collection - use to update act object
			tblMapColl.Add(mappings)
			For i = dataRows.GetLowerBound(0) To dataRows.GetUpperBound(0) Step 1
				UpdateACTRow(dataRows(i), tblMapColl)
			Next
		Catch ex As Exception
			HandleMethodException("Error updating array of rows", ex)
			Throw ex
		End Try

	End Function

	'/// <summary>
	'/// 	ACT Data Adapter Methods
	'/// </summary>
	Public Function GetContact() As System.Data.DataTable
		' Contact has no fixed schema in GetSchemaTable, so GetTable builds its columns from the
		' object's fields; the returned table has columns but no rows.
		Dim dbContact As Object

		dbContact = db.GetACTObjectFromName("Contact")
		Return GetTable(dbContact)
	End Function
	''' <summary>
	''' Fill parameters are not supported; this always returns Nothing.
	''' </summary>
	Public Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		Dim params() As IDataParameter = Nothing
		Return Nothing
	End Function

	'/// <summary>
	'///		Internal Functions - dataview columns (fields) or properties
	'/// </summary>

	Friend Shared Function IsStringNull(ByRef value As String) As Boolean
		' Returns True for Nothing, empty or whitespace-only strings; VB's Trim and Len treat
		' Nothing as an empty string, so the Nothing case does not throw. value is ByRef but is
		' never changed.
		Try
			If IsNothing(value) Or Len(Trim(value)) = 0 Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			HandleMethodException("Error parsing null string value", ex)
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Only these six names have fixed typed schemas. GetTable detects an unknown name by this
	''' message starting with "Table Name " and then builds the columns from the ACT fields instead,
	''' so rewording the message breaks that fallback. The exception is still reported here before
	''' it is rethrown.
	''' </summary>
	Friend Shared Function GetSchemaTable(ByVal tableName As String) As System.Data.DataTable
		Try
			Select Case tableName
				Case "Activity"
					Return New ACT_Schema.ACT_ActivityDataTable
				Case "Sales"
					Return New ACT_Schema.ACT_SalesDataTable
				Case "Group"
					Return New ACT_Schema.ACT_GroupDataTable
				Case "NoteHistory"
					Return New ACT_Schema.ACT_NoteHistoryDataTable
				Case "ListTable"
					Return New ACT_Schema.ACT_ListTableDataTable
				Case "Email"
					Return New ACT_Schema.ACT_EmailDataTable
				Case Else
					Throw New ApplicationException("Table Name Not Found")
			End Select
		Catch ex As Exception
			If Not IsNothing(tableName) Then
				HandleMethodException("Error retrieving new table " & tableName & " from ACT object", ex)
			Else
				HandleMethodException("Error retrieving new table from ACT object", ex)
			End If
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Fills the whole ACT object with the given name, with no query applied.
	''' </summary>
	Private Function Fill(ByVal ds As System.Data.DataSet, ByVal tableName As String) As Integer
		Dim iRecordsReturned As Integer

		iRecordsReturned = FillTable(ds, tableName)

		Return iRecordsReturned 'return number of records
	End Function

	Private Function Fill(ByVal ds As System.Data.DataSet, ByVal tableName As String, ByVal actQueryString As String) As Integer
		Dim iRecordsReturned As Integer

		Try
			' The connection builds the query from the ACT-syntax string, and its result is passed
			' to FillTable as the source to read.
			iRecordsReturned = FillTable(ds, db.QueryOnTableACTSyntax(tableName, actQueryString))
		Catch ex As Exception
			HandleMethodException("Error query keyword in table " & tableName, ex)
			Throw ex
		End Try

		Return iRecordsReturned

	End Function

	Private Function Fill(ByVal ds As System.Data.DataSet, ByVal tableName As String, ByVal columnName As String, ByVal queryKeyword As String) As Integer
		Dim iRecordsReturned As Integer

		Try
			' Single column/keyword constraint, built by the connection.
			iRecordsReturned = FillTable(ds, db.NewQueryWithColumn(tableName, columnName, queryKeyword))
		Catch ex As Exception
			HandleMethodException("Error querying column keyword in table " & tableName, ex)
			Throw ex
		End Try

		Return iRecordsReturned
	End Function

	Private Function Fill(ByVal ds As System.Data.DataSet, ByVal tableName As String, ByVal columnNames() As String, ByVal queryKeywords() As String) As Integer
		Dim iRecordsReturned As Integer

		Try
			' The column and keyword arrays are passed whole; QueryAllOnListOfColumns decides how
			' they pair up.
			iRecordsReturned = FillTable(ds, db.QueryAllOnListOfColumns(tableName, columnNames, queryKeywords))
		Catch ex As Exception
			HandleMethodException("Error querying column keyword in table " & tableName, ex)
			Throw ex
		End Try

		Return iRecordsReturned

	End Function

	Private Function FillSchema(ByVal dataTbl As System.Data.DataTable, ByVal sourceTableName As String, ByVal schemaType As System.Data.SchemaType, ByVal tableMap As System.Data.Common.DataTableMapping) As System.Data.DataTable
		Dim dc As DataColumn
		Dim sDatasetColumnName As String
		Dim dt As DataTable
		Dim tempTbl As DataTable

		Try

			' Throws for any name without a fixed schema in GetSchemaTable. Its columns stay in
			' that table, so dataTbl gets new columns of the same names and types.
			tempTbl = GetSchemaTable(sourceTableName)

			' For each schema column under Mapped: a column mapping renames it to its DataSet
			' name; with no mapping, Passthrough keeps the source name, Error throws, and Ignore
			' leaves it out. Under Source, every column is added under its source name. A column
			' already in dataTbl is left as it is, and its type is not checked.
			For Each dc In tempTbl.Columns
				If schemaType = System.Data.SchemaType.Mapped Then
					If Not IsNothing(tableMap) And tableMap.ColumnMappings.Contains(dc.ColumnName) Then
						sDatasetColumnName = tableMap.ColumnMappings(dc.ColumnName).DataSetColumn
						If Not dataTbl.Columns.Contains(sDatasetColumnName) Then
							dc.ColumnName = sDatasetColumnName
							dataTbl.Columns.Add(dc.ColumnName, dc.DataType)
						End If
					ElseIf MissingMappingAction = System.Data.MissingMappingAction.Passthrough Then
						If Not dataTbl.Columns.Contains(dc.ColumnName) Then
							dataTbl.Columns.Add(dc.ColumnName, dc.DataType)
						End If
					ElseIf MissingMappingAction = System.Data.MissingMappingAction.Error Then
						Throw New ApplicationException("Error could not find dataset column mapping for source column " & dc.ColumnName)
					End If
				Else
					If Not dataTbl.Columns.Contains(dc.ColumnName) Then
						dataTbl.Columns.Add(dc.ColumnName, dc.DataType)
					End If
				End If
			Next

			dt = dataTbl
			Return dt
		Catch ex As Exception
			HandleMethodException("Error filling schema", ex)
			Throw ex
		End Try
	End Function

	'/// <summary>
	'///		Internal Functions - Act table updating Function
	'/// </summary>

	Private Function UpdateACTObjects(ByRef ds As System.Data.DataSet) As Integer
		Dim i As Integer
		Dim LateBoundACTObjectNames() As String
		Dim iCountTotalUpdates As Integer

		'reconcile ACT data with database columns
		Try
			' Walks every known ACT object name; the DataSet table named "ACT_" plus that name
			' (for example "ACT_Sales" for "Sales") is sent to the object, and the per-table
			' counts are summed. DataSet tables with any other name are ignored.
			LateBoundACTObjectNames = ACTConnection.GetACTObjectNames()

			iCountTotalUpdates = 0
			'go through all objects in late bound name array
			For i = LateBoundACTObjectNames.GetLowerBound(0) To LateBoundACTObjectNames.GetUpperBound(0)
				'update object in db if object is also in ds
				If (ds.Tables.Contains(GetDataTableName(LateBoundACTObjectNames(i)))) Then
					iCountTotalUpdates += UpdateACTTable(ds.Tables(GetDataTableName(LateBoundACTObjectNames(i))), LateBoundACTObjectNames(i))
				End If
			Next
			Return iCountTotalUpdates

		Catch ex As Exception
			HandleMethodException("Error updating objects", ex)
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Looks up the object by name and casts it to netactole.Contact before delegating to the
	''' object overload; DirectCast throws InvalidCastException when the object is not of that type.
	''' </summary>
	Private Function UpdateACTTable(ByRef dt As System.Data.DataTable, ByVal actObjectName As String) As Integer
		Dim iRowsUpdated As Integer
		Dim dbContact As netactole.Contact

		'This is ugly, we can't splat groups the same was as other fields in the act db because we can't add rows to groups
		'instead, we have to come up with a different method of doing it

		'update object in db if object is also in ds
		Try
			dbContact = DirectCast(db.GetACTObjectFromName(actObjectName), netactole.Contact)
			Return UpdateACTTable(dt, dbContact)
		Catch ex As Exception
			HandleMethodException("Error updating act table", ex)
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Only Modified and Added rows are sent, modified rows first; deleted rows are never sent.
	''' GetChanges returns copies, or Nothing when no row has that state, and dt's own row states
	''' are not accepted here, so a second Update sends the same rows again.
	''' </summary>
	Private Function UpdateACTTable(ByRef dt As System.Data.DataTable, ByRef actObj As Object) As Integer
		Dim iRowsUpdated As Integer
		Dim dtChanges As DataTable
		Dim dtAdds As DataTable
		If IsNothing(dt) Then
			Throw New ArgumentNullException("Null Data Table argument not allowed")
		ElseIf IsNothing(actObj) Then
			Throw New ArgumentNullException("Null ACT object argument is not allowed")
		End If

		'update existing rows in act database table
		Try
			iRowsUpdated = 0
			' Name is read late-bound; Group tables go through UpdateACTGroupRows, which maps each
			' changed copy back to a row of dt.
			If actObj.Name = "Group" Then
				'deal with group changes
				dtChanges = dt.GetChanges(DataRowState.Modified)
				If Not IsNothing(dtChanges) Then
					iRowsUpdated += UpdateACTGroupRows(dtChanges.Rows, dt, actObj)
				End If

				'update new rows in act database table
				dtAdds = dt.GetChanges(DataRowState.Added)
				If Not IsNothing(dtAdds) Then
					iRowsUpdated += UpdateACTGroupRows(dtAdds.Rows, dt, actObj)
				End If
			Else 'not group object
				dtChanges = dt.GetChanges(DataRowState.Modified)
				If Not IsNothing(dtChanges) Then
					iRowsUpdated += UpdateACTRows(dtChanges.Rows, actObj)
				End If

				'update new rows in act database table
				dtAdds = dt.GetChanges(DataRowState.Added)
				If Not IsNothing(dtAdds) Then
					iRowsUpdated += UpdateACTRows(dtAdds.Rows, actObj)
				End If
			End If
			Return iRowsUpdated
		Catch ex As Exception
			HandleMethodException("Error updating table " & dt.TableName, ex)
			Throw ex
		End Try
	End Function
	''' <summary>
	''' Sends every row of dt whatever its RowState; no Added filter is applied here.
	''' </summary>
	Private Function UpdateACTTableNewRows(ByRef dt As System.Data.DataTable, ByRef actObj As Object) As Integer
		If IsNothing(dt) Then
			Throw New ArgumentNullException("Null Data Table argument not allowed")
		ElseIf IsNothing(actObj) Then
			Throw New ArgumentNullException("Null ACT object argument is not allowed")
		End If

		'update new rows in act database table
		UpdateACTRows(dt.Rows, actObj)
	End Function
	''' <summary>
	''' Like UpdateACTTableNewRows, this sends every row of dt and applies no Modified filter of its
	''' own.
	''' </summary>
	Private Function UpdateACTTableModifiedRows(ByRef dt As System.Data.DataTable, ByRef actObj As Object) As Integer
		If IsNothing(dt) Then
			Throw New ArgumentNullException("Null Data Table argument not allowed")
		ElseIf IsNothing(actObj) Then
			Throw New ArgumentNullException("Null ACT object argument is not allowed")
		End If

		'update modified rows in act database table
		UpdateACTRows(dt.Rows, actObj)
	End Function

	''' <summary>
	''' Each row is sent by UpdateACTRow, using the adapter's mappings and the row's own table name.
	''' The object's Error flag is read once, after the loop, so a failure on any row is reported
	''' only after all rows were sent, using the text from ACTConnection.GetErrorText. sTableName
	''' comes from the last row, so with no rows the message names no table.
	''' </summary>
	Private Function UpdateACTRows(ByRef dataRows As System.Data.DataRowCollection, ByVal actObj As Object) As Integer
		Dim dataRow As System.Data.DataRow
		Dim i As Integer
		Dim iRowsAffected As Integer
		Dim sTableName As String

		iRowsAffected = 0
		Try
			'update each row in collection
			For i = 0 To dataRows.Count - 1 Step 1
				sTableName = dataRows(i).Table.TableName
				dataRow = dataRows(i)
				iRowsAffected += UpdateACTRow(dataRow, TableMappings)
			Next

			'ensure no errors were generated from this procedure
			If actObj.Error Then
				Throw New ApplicationException("Error updating rows on table " & sTableName & " in ACT Database :" & ACTConnection.GetErrorText(actObj))
			Else
				Return iRowsAffected
			End If

		Catch ex As Exception
			HandleMethodException("Error updating ACT table with rows from table " & sTableName, ex)
			Throw ex
		End Try

	End Function

	''' <summary>
	''' dataRows are GetChanges copies. Each copy's "&lt;table&gt;_Id" value (ACT_Group_Id for table
	''' ACT_Group) is used as a position in groupTable.Rows, and the row at that position in the
	''' original table is sent. Example: Id 3 sends groupTable.Rows(3), and an Id past the last row
	''' throws, so this relies on each Id equalling its row's index.
	''' </summary>
	Private Function UpdateACTGroupRows(ByRef dataRows As System.Data.DataRowCollection, ByRef groupTable As System.Data.DataTable, ByVal actObj As Object) As Integer
		Dim dataRow As System.Data.DataRow
		Dim i As Integer
		Dim iRowsAffected As Integer
		Dim sTableName As String
		Dim iGroupMembersIndex As Integer

		iRowsAffected = 0
		Try
			'update each row in collection
			For i = 0 To dataRows.Count - 1 Step 1
				iGroupMembersIndex = CInt(dataRows(i).Item(groupTable.TableName & "_Id"))
				dataRow = groupTable.Rows(iGroupMembersIndex)
				iRowsAffected += UpdateACTRow(dataRow, TableMappings)
			Next

			'ensure no errors were generated from this procedure
			If actObj.Error Then
				Throw New ApplicationException("Error updating rows on table " & sTableName & " in ACT Database :" & ACTConnection.GetErrorText(actObj))
			Else
				Return iRowsAffected
			End If

		Catch ex As Exception
			HandleMethodException("Error updating ACT table with rows from table " & sTableName, ex)
			Throw ex
		End Try


	End Function

	''' <summary>
	''' The row's table name picks both the ACT object and the mapping. With no mappings under
	''' Passthrough, an empty DataTableMapping is passed; otherwise the registered mapping for that
	''' name is used; with neither, Error throws and every other action skips the row.
	''' </summary>
	Private Function UpdateACTRow(ByRef dataRow As System.Data.DataRow, ByRef tblMappings As System.Data.Common.DataTableMappingCollection) As Integer

		'check for null row value - don't allow it
		If IsNothing(dataRow) Then
			Throw New ArgumentNullException("Null data row value is not allowed")
		End If

		Try
			Dim allowUpdate As Boolean
			Dim sourceTblMap As System.Data.Common.DataTableMapping
			Dim tblObj As Object
			Dim tblName As String
			Dim actObj As ACTObject

			allowUpdate = True
			tblName = dataRow.Table.TableName

			'update act db table name from dataset table name
			tblObj = db.GetACTObjectFromName(tblName)
			actObj = New ACTObject(tblObj)

			If (IsNothing(tblMappings) Or tblMappings.Count = 0) And _
			 MissingMappingAction = MissingMappingAction.Passthrough Then
				sourceTblMap = New DataTableMapping
				actObj.InsertIntoACT(db, dataRow, sourceTblMap, MissingMappingAction)
			ElseIf tblMappings.Contains(tblName) Then
				sourceTblMap = tblMappings(tblName)
				actObj.InsertIntoACT(db, dataRow, sourceTblMap, MissingMappingAction)
			Else
				If MissingMappingAction = MissingMappingAction.Error Then
					Throw New ApplicationException("Table " & tblName & " is not defined in table mappings")
				Else
					allowUpdate = False
				End If
			End If

			'check if error condition was reached
			If Not (Me.ContinueUpdateOnError) And allowUpdate Then
				If dataRow.HasErrors Then
					Throw New ApplicationException("Error updating row in table " & tblName)
				End If
			Else
				Return 0
			End If

			Return 1
		Catch ex As Exception
			HandleMethodException("Error updating row in table", ex)
			Throw ex
		End Try
	End Function

	'/// <summary>
	'///		Internal Functions - fill with ACT queries
	'/// </summary>
	Private Function FillTable(ByRef inputDS As System.Data.DataSet, ByVal tableName As String) As Integer
		Dim iRowsFilled As Integer
		Dim dbObj As Object

		Try

			'ensure that we aren't filling a null table
			If IsNothing(tableName) Or tableName.Trim.Length = 0 Then
				Throw New ArgumentNullException("Null tablename is not allowed")
			End If
			' Blank names were rejected above; the object found by this name is filled through the
			' object overload.
			dbObj = db.GetACTObjectFromName(tableName)
			'fill defined ACT object based on expected parameters
			iRowsFilled = FillTable(inputDS, dbObj)

		Catch ex As Exception
			HandleMethodException("Error populating table " & tableName, ex)
			Throw ex
		End Try

		Return iRowsFilled

	End Function

	Private Function FillTable(ByRef inputDS As System.Data.DataSet, ByRef actDbObject As Object) As Integer
		Dim dbObj As ACTObject
		Dim allowFill As Boolean
		Dim ds As System.Data.DataSet
		Dim dt, dtGroupMembers As System.Data.DataTable
		Dim iTotalRows, iRowsFilled As Integer
		Dim sTableName, sGroupMembers, sGroupMembersTable As String
		Dim tblMap As System.Data.Common.DataTableMapping
		Dim sSourceTableName As String
		Dim schemaTable As DataTable
		Dim dr As DataRelation

		'check for null argument values - do not allow null argument values
		If IsNothing(inputDS) Then
			Throw New ArgumentNullException("Null dataset is not allowed")
		ElseIf IsNothing(actDbObject) Then
			Throw New ArgumentNullException("Null ACT object is not allowed")
		End If

		Try

			' allowFill starts True and any skip below clears it. tblMap starts as an empty
			' mapping, is replaced only by an explicit one, and is passed to FillRowInTable for
			' every row.
			allowFill = True
			sTableName = actDbObject.Name
			tblMap = New DataTableMapping

			' Table lookup order: an explicit mapping first. Otherwise, under Passthrough, the
			' dataset table named "ACT_" plus the object name is used. If that table is absent,
			' MissingSchemaAction decides whether it is built from GetTable (under the mapped
			' names), skipped or an error.
			If Not IsNothing(TableMappings) And TableMappings.Contains(sTableName) Then
				tblMap = TableMappings(sTableName)
				If inputDS.Tables.Contains(tblMap.DataSetTable) Then
					dt = inputDS.Tables(tblMap.DataSetTable)
				ElseIf MissingSchemaAction = System.Data.MissingSchemaAction.Add Or MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey Then
					'build the table under its mapped table and column names
					dt = GetTable(actDbObject)
					dt.TableName = tblMap.DataSetTable
					For Each colMap As DataColumnMapping In tblMap.ColumnMappings
						If dt.Columns.Contains(colMap.SourceColumn) Then dt.Columns(colMap.SourceColumn).ColumnName = colMap.DataSetColumn
					Next
					inputDS.Tables.Add(dt)
				ElseIf MissingSchemaAction = MissingSchemaAction.Ignore Then
					allowFill = False
				ElseIf MissingSchemaAction = MissingSchemaAction.Error Then
					Throw New ApplicationException("The table " & tblMap.DataSetTable & " is missing from the schema.")
				End If
			ElseIf MissingMappingAction = System.Data.MissingMappingAction.Passthrough Then
				If inputDS.Tables.Contains(GetDataTableName(actDbObject)) Then
					dt = inputDS.Tables(GetDataTableName(actDbObject))
				ElseIf MissingSchemaAction = System.Data.MissingSchemaAction.Add Or MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey Then
					'get a table to match the object based on object name
					dt = GetTable(actDbObject)
					inputDS.Tables.Add(dt)
				ElseIf MissingSchemaAction = MissingSchemaAction.Ignore Then
					allowFill = False
				ElseIf MissingSchemaAction = MissingSchemaAction.Error Then
					Throw New ApplicationException("The table " & GetDataTableName(actDbObject.Name) & " is missing from the schema.")
				End If
			Else
				If MissingMappingAction = MissingMappingAction.Error Then
					Throw New ApplicationException("No mapping exists for table " & sTableName)
				Else
					allowFill = False
				End If
			End If

			' Groups need a second table, ACT_GroupMembers, and a nested relation on ACT_Group_Id
			' so members sit under their group. The relation is added only if both tables are there
			' to fill and dt does not already have it, so repeat fills do not add it twice.
			If actDbObject.Name = "Group" Then
				sGroupMembers = "ACT_GroupMembers"
				If Not IsNothing(TableMappings) And TableMappings.Contains(sGroupMembers) Then

					'the members' mapping names their table; the group rows keep the group's mapping
					sGroupMembersTable = TableMappings(sGroupMembers).DataSetTable
					If inputDS.Tables.Contains(sGroupMembersTable) Then
						dtGroupMembers = inputDS.Tables(sGroupMembersTable)
					ElseIf MissingSchemaAction = System.Data.MissingSchemaAction.Add Or MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey Then
						dtGroupMembers = New ACT_Schema.ACT_GroupMembersDataTable
						dtGroupMembers.TableName = sGroupMembersTable
						inputDS.Tables.Add(dtGroupMembers)
					ElseIf MissingSchemaAction = MissingSchemaAction.Ignore Then
						allowFill = False
					ElseIf MissingSchemaAction = MissingSchemaAction.Error Then
						Throw New ApplicationException("The table " & sGroupMembersTable & " is missing from the schema.")
					End If
				ElseIf MissingMappingAction = System.Data.MissingMappingAction.Passthrough Then
					If inputDS.Tables.Contains(sGroupMembers) Then
						dtGroupMembers = inputDS.Tables(sGroupMembers)
					ElseIf MissingSchemaAction = System.Data.MissingSchemaAction.Add Or MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey Then
						'get a table to match the object based on object name
						dtGroupMembers = New ACT_Schema.ACT_GroupMembersDataTable
						inputDS.Tables.Add(dtGroupMembers)
					ElseIf MissingSchemaAction = MissingSchemaAction.Ignore Then
						allowFill = False
					ElseIf MissingSchemaAction = MissingSchemaAction.Error Then
						Throw New ApplicationException("The table " & GetDataTableName(actDbObject.Name) & " is missing from the schema.")
					End If
				Else
					If MissingMappingAction = MissingMappingAction.Error Then
						Throw New ApplicationException("No mapping exists for table " & sTableName)
					Else
						allowFill = False
					End If
				End If
				If allowFill AndAlso Not dt.ChildRelations.Contains("ACT_Group_ACT_GroupMembers") Then
					'add data parent and data child to parent in master-child relation in the table schema
					dr = New DataRelation("ACT_Group_ACT_GroupMembers", dt.Columns("ACT_Group_Id"), dtGroupMembers.Columns("ACT_Group_Id"))
					dr.Nested = True
					dt.ChildRelations.Add(dr)
				End If
			End If

			iRowsFilled = 0
			If allowFill Then
				' Records are read from the first one to EOF; each is wrapped in an ACTObject and
				' written into dt with the mapping and both missing actions, so the return value
				' is the number of ACT records visited. The cursor is left at EOF.
				actDbObject.MoveFirst()
				Do While Not actDbObject.IsEOF
					dbObj = New ACTObject(actDbObject)
					dbObj.FillRowInTable(dt, tblMap, MissingMappingAction, MissingSchemaAction)
					iRowsFilled += 1
					actDbObject.MoveNext()
				Loop

				' Without AcceptChanges, the loaded rows stay Added, and a later Update would send
				' them to ACT again as added rows.
				If AcceptChangesDuringFill Then
					dt.AcceptChanges()
				End If
			End If

			'return total rows filled
			Return iRowsFilled

		Catch ex As Exception
			HandleMethodException("Error populating table from object", ex)
			Throw ex
		End Try

	End Function

	''' <summary>
	''' The table comes from one of two sources: a fixed typed schema from GetSchemaTable or, when
	''' that reports an unknown name, a new table named "ACT_" plus the object's Name with columns
	''' built from the object's fields. Example: Contact has no fixed schema, so its table is built
	''' from its fields. The returned table has no rows.
	''' </summary>
	Private Function GetTable(ByRef actDbObj As Object) As System.Data.DataTable
		Dim sTableName As String
		Dim dbFieldCollection As netactole.Fields
		Dim dbObject As ACTObject
		Dim iActFieldType As Integer
		Dim iFieldId As Integer
		Dim iColPos As Integer
		Dim dbColumnType As System.Type
		Dim dtNewTable As System.Data.DataTable
		Dim dtcColumn As System.Data.DataColumn
		Dim sMemberColumnName As String

		'check for null types
		If IsNothing(actDbObj) Then
			Throw New ArgumentNullException("Null ACT object is not allowed")
		End If

		Try

			'get a table to match the object based on object name
			sTableName = actDbObj.name
			dtNewTable = GetSchemaTable(sTableName)

		Catch ex As ApplicationException
			' An exception thrown inside this Catch block is not caught by the Catch below, so
			' failures while building columns from fields reach the caller without being reported
			' here.
			If ex.Message.StartsWith("Table Name ") Then
				'create a data table from the queried object

				'get name of ACT table object
				dbFieldCollection = actDbObj.Fields

				dbObject = New ACTObject(actDbObj)

				'create new table
				dtNewTable = New DataTable("ACT_" & actDbObj.Name)

				'add columns to table based on information in the ACT object
				For iColPos = 0 To dbObject.Fields.GetCount - 1 Step 1
					iFieldId = dbFieldCollection.FieldIdAt(dbObject.Fields.GetACTFieldId(iColPos))
					iActFieldType = dbFieldCollection.Type(dbObject.Fields.GetACTFieldId(iColPos))

					' ignore fields that do not have any type assigned to them (they are probably unused)
					If iActFieldType >= 0 Then
						'get type for column definition
						dbColumnType = ACTConnection.GetSystemTypeFromACTType(iActFieldType)

						'create columns from field object
						sMemberColumnName = dbObject.Fields.GetDataColumnName(iColPos)
						If Not IsNothing(sMemberColumnName) Then
							dtcColumn = New DataColumn(sMemberColumnName, dbColumnType)
							dtNewTable.Columns.Add(dtcColumn)
						End If
					End If
				Next
			Else
				If Not IsNothing(sTableName) Then
					HandleMethodException("Error creating new table " & sTableName & " from ACT object", ex)
				Else
					HandleMethodException("Error creating new table from ACT object", ex)
				End If
				Throw ex
			End If
		Catch ex As Exception
			If Not IsNothing(sTableName) Then
				HandleMethodException("Error creating new table " & sTableName & " from ACT object", ex)
			Else
				HandleMethodException("Error creating new table from ACT object", ex)
			End If
			Throw ex
		End Try

		Return dtNewTable
	End Function

	''' <summary>
	''' Gives the DataSet table name that Fill and Update use for an ACT object, for example
	''' "ACT_Group" for Group, which matches the relation and column names in FillTable.
	''' </summary>
	Private Function GetDataTableName(ByRef actDbObj As Object) As String
		'check for null referenced types
		If IsNothing(actDbObj) Then
			Throw New ArgumentNullException("Null ACT object is not allowed")
		Else
			Try
				'return dataset table name that corresponds with ACT object name
				Return ("ACT_" & actDbObj.Name)
			Catch ex As Exception
				HandleMethodException("Error getting dataset table name from ACT object", ex)
				Throw ex
			End Try
		End If
	End Function
	''' <summary>
	''' Same naming rule, taking the name as a string; a blank or Nothing name throws
	''' ArgumentNullException.
	''' </summary>
	Private Function GetDataTableName(ByVal actDbObjName As String) As String
		If IsNothing(actDbObjName) Or Len(Trim(actDbObjName)) = 0 Then
			Throw New ArgumentNullException("Null ACT object name is not allowed")
		Else
			Try
				Return "ACT_" & actDbObjName
			Catch ex As Exception
				HandleMethodException("Error getting data table name", ex)
				Throw ex
			End Try
		End If
	End Function

End Class
