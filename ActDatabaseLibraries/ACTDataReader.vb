' Wraps a late-bound database object for one named table and exposes its records one at a time as
' DataRow values shaped by a DataTable schema. Every constructor first resolves the table object
' through the connection and builds that schema. The schema comes either from a fixed set of typed
' schema tables or, for other names, from the object's own field list. Query and constraint
' constructors then replace the held object with a filtered result but keep the table-level
' schema. Callers position the cursor with MoveFirst, MoveNext, MovePrevious or MoveLast, read
' CurrentRow after each call, and finish with Dispose, which disposes the connection and releases
' the held object if it is a COM object.
Imports System.Runtime.InteropServices

Public Class ACTDataReader
    Implements IDisposable

    ''' <summary>
    ''' Connection used for every lookup and query; Dispose disposes it whether it was passed in by
    ''' the caller or created here from a connection string.
    ''' </summary>
    Private db As ACTConnection
    Private msTableName As String
    Private msQueryString As String
    ''' <summary>
    ''' Declared with one slot (index 0) so the single-constraint constructors can store their
    ''' column name directly; the array constructors replace it with the caller's array.
    ''' </summary>
    Private msColumnNames(0) As String
    Private msKeywords(0) As String
    ''' <summary>
    ''' Holds the row built by the last Move call; it is Nothing before the first Move and after a
    ''' move runs past the end.
    ''' </summary>
    Private currentDataRow As DataRow
    ''' <summary>
    ''' Used only as a schema source: rows come from NewRow and are never added to it, so the table
    ''' itself holds no rows.
    ''' </summary>
    Private currentTable As DataTable
    ''' <summary>
    ''' Late-bound cursor object whose members (MoveNext, IsEOF, RecordCount, Fields, Name) are
    ''' resolved at run time; it starts as the whole-table object and the filtering constructors
    ''' replace it with a query result.
    ''' </summary>
    Private actDbObject As Object
    ''' <summary>
    ''' One-based position kept by the Move methods; with 5 records MoveFirst sets 1, two MoveNext
    ''' calls give 3, and MoveLast sets 5 from RecordCount.
    ''' </summary>
    Private currentIndex As Integer

    Public ReadOnly Property CurrentRow() As DataRow
        Get
            Return currentDataRow
        End Get
    End Property

#Region "Constructors"

    ''' <summary>
    ''' Uses a caller-supplied connection. A failed first open is only reported; the unconditional
    ''' Open that follows runs next, and if it fails the outer handler reports and rethrows.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal database As ACTConnection)
        Try
            If IsNothing(database) = True Then Throw New System.ArgumentNullException("Null database value is not allowed")
            If IsStringNull(tableName) = True Then Throw New System.ArgumentNullException("Null table name value is not allowed")
            If database.State <> ConnectionState.Open Then
                Try
                    database.Open()
                Catch ex As Exception
                    MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Could not open database for ACT data adapter", ex)
                End Try
            End If
            db = database
            msTableName = tableName
            db.Open()
            actDbObject = Nothing
            ' The Nothing checks turn a missing table object or schema into an
            ' ApplicationException, so a constructed reader always has both.
            actDbObject = db.GetACTObjectFromName(tableName)
            If IsNothing(actDbObject) = True Then Throw New ApplicationException("Error getting object " & tableName & " from database")
            currentTable = Nothing
            currentTable = GetTable(actDbObject)
            If IsNothing(currentTable) = True Then Throw New ApplicationException("Error gettting datatable for object " & tableName)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating ACTDataAdapter: " & ex.Message, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Argument checks run before any connection exists. This reader owns the connection it
    ''' creates, so any failure inside the Try disposes it before rethrowing.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal connectionString As String)
        If IsNothing(connectionString) = True Or IsStringNull(connectionString) = True Then Throw New System.ArgumentNullException("Null connection string value is not allowed")
        If IsStringNull(tableName) = True Then Throw New System.ArgumentNullException("Null table name value is not allowed")
        Try
            db = New ACTConnection(connectionString)
            db.Open()
            msTableName = tableName
            actDbObject = Nothing
            actDbObject = db.GetACTObjectFromName(tableName)
            If IsNothing(actDbObject) = True Then Throw New ApplicationException("Error getting object " & tableName & " from database")
            currentTable = Nothing
            currentTable = GetTable(actDbObject)
            If IsNothing(currentTable) = True Then Throw New ApplicationException("Error gettting datatable for object " & tableName)
        Catch ex As Exception
            If Not (db Is Nothing) Then db.Dispose()
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating act database object from connection string", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The table constructor runs first, so the table object and schema are resolved before the
    ''' query string is checked. The query result then becomes the cursor, while currentTable keeps
    ''' the full-table schema.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal actQueryString As String, ByVal database As ACTConnection)
        MyClass.New(tableName, database)
        If IsStringNull(actQueryString) = True Then Throw New System.ArgumentNullException("Null query string value is not allowed")

        Try
            msQueryString = actQueryString
            actDbObject = db.QueryOnTableACTSyntax(tableName, actQueryString)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new actreader from act query string", ex)
            Throw ex
        End Try
    End Sub

    Public Sub New(ByVal tableName As String, ByVal actQueryString As String, ByVal connectionString As String)
        MyClass.New(tableName, connectionString)
        ' On a bad query string, the connection created by the chained constructor is disposed,
        ' because the caller never receives this object and could not dispose it.
        If IsStringNull(actQueryString) = True Then db.Dispose() : Throw New System.ArgumentNullException("Null query string value is not allowed")

        Try
            msQueryString = actQueryString
            actDbObject = db.QueryOnTableACTSyntax(tableName, actQueryString)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new actreader from act query string", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The exact value "ContactID" routes to QueryObjectForContact; any other column name goes to
    ''' NewQueryWithColumn. Both results replace the table object as the cursor.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal constraintColumnName As String, ByVal constraintKeyword As String, ByVal database As ACTConnection)
        MyClass.New(tableName, database)
        If IsStringNull(constraintColumnName) = True Then Throw New System.ArgumentNullException("Null column name value is not allowed")
        If IsStringNull(constraintKeyword) = True Then Throw New System.ArgumentNullException("Null keyword value is not allowed")
        Try
            msColumnNames(0) = constraintColumnName
            msKeywords(0) = constraintKeyword

            If constraintColumnName = "ContactID" Then
                actDbObject = db.QueryObjectForContact(tableName, constraintKeyword)
            Else
                actDbObject = db.NewQueryWithColumn(tableName, constraintColumnName, constraintKeyword)
            End If
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new data reader with constraints", ex)
            Throw ex
        End Try
    End Sub

    Public Sub New(ByVal tableName As String, ByVal constraintColumnName As String, ByVal constraintKeyword As String, ByVal connectionString As String)
        MyClass.New(tableName, connectionString)
        ' Each validation failure disposes the owned connection before throwing, as in the other
        ' connection-string constructors.
        If IsStringNull(constraintColumnName) = True Then db.Dispose() : Throw New System.ArgumentNullException("Null column name value is not allowed")
        If IsStringNull(constraintKeyword) = True Then db.Dispose() : Throw New System.ArgumentNullException("Null keyword value is not allowed")
        Try
            msColumnNames(0) = constraintColumnName
            msKeywords(0) = constraintKeyword

            If constraintColumnName = "ContactID" Then
                actDbObject = db.QueryObjectForContact(tableName, constraintKeyword)
            Else
                actDbObject = db.NewQueryWithColumn(tableName, constraintColumnName, constraintKeyword)
            End If

        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new data reader with constraints", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Both arrays must be non-null and non-empty. Their lengths are not compared here; pairing
    ''' columns with keywords is left to QueryAllOnListOfColumns. The arrays are stored by
    ''' reference, so later changes by the caller show through msColumnNames and msKeywords.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal constraintColumnNames() As String, ByVal constraintKeywords() As String, ByVal database As ACTConnection)
        MyClass.New(tableName, database)
        If IsNothing(constraintColumnNames) = True OrElse constraintColumnNames.Length = 0 Then Throw New System.ArgumentNullException("Null column name value is not allowed")
        If IsNothing(constraintKeywords) = True OrElse constraintKeywords.Length = 0 Then Throw New System.ArgumentNullException("Null keyword value is not allowed")
        Try
            msColumnNames = constraintColumnNames
            msKeywords = constraintKeywords
            actDbObject = db.QueryAllOnListOfColumns(tableName, constraintColumnNames, constraintKeywords)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new data reader with constraints", ex)
            Throw ex
        End Try
    End Sub

    Public Sub New(ByVal tableName As String, ByVal constraintColumnNames() As String, ByVal constraintKeywords() As String, ByVal connectionString As String)
        MyClass.New(tableName, connectionString)
        If IsNothing(constraintColumnNames) = True OrElse constraintColumnNames.Length = 0 Then db.Dispose() : Throw New System.ArgumentNullException("Null column name value is not allowed")
        If IsNothing(constraintKeywords) = True OrElse constraintKeywords.Length = 0 Then db.Dispose() : Throw New System.ArgumentNullException("Null keyword value is not allowed")
        Try
            msColumnNames = constraintColumnNames
            msKeywords = constraintKeywords
            actDbObject = db.QueryAllOnListOfColumns(tableName, constraintColumnNames, constraintKeywords)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new data reader with constraints", ex)
            Throw ex
        End Try
    End Sub
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' A fresh detached row is created before the move, so each successful call returns a distinct
    ''' DataRow. FillRow copies the cursor's current values into it. The counter grows even when the
    ''' end is reached: with 3 records, MoveFirst then three MoveNext calls leave the index at 4 and
    ''' return False.
    ''' </summary>
    Public Function MoveNext() As Boolean
        Try
            currentDataRow = currentTable.NewRow
            actDbObject.MoveNext()
            currentIndex = currentIndex + 1
            If Not actDbObject.IsEOF Then
                Dim actObj As New ACTObject(actDbObject)
                actObj.FillRow(currentDataRow)
                Return True
            Else
                currentDataRow = Nothing
                Return False
            End If
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to first element in reader", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Steps back one record and decides whether a row was read by the same IsEOF test that
    ''' MoveNext uses.
    ''' </summary>
    Public Function MovePrevious() As Boolean
        Try
            currentDataRow = currentTable.NewRow
            actDbObject.MovePrevious()
            currentIndex = currentIndex - 1
            If Not actDbObject.IsEOF Then
                Dim actObj As New ACTObject(actDbObject)
                actObj.FillRow(currentDataRow)
                Return True
            Else
                currentDataRow = Nothing
                Return False
            End If
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to first element in reader", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Resets the counter to 1 even for an empty result, where it returns False and CurrentRow
    ''' becomes Nothing.
    ''' </summary>
    Public Function MoveFirst() As Boolean
        Try
            currentDataRow = currentTable.NewRow
            actDbObject.MoveFirst()
            currentIndex = 1
            If Not actDbObject.IsEOF Then
                Dim actObj As New ACTObject(actDbObject)
                actObj.FillRow(currentDataRow)
                Return True
            Else
                currentDataRow = Nothing
                Return False
            End If
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to first element in reader", ex)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Takes the position from RecordCount instead of counting moves, so the index matches the
    ''' record count after this call.
    ''' </summary>
    Public Function MoveLast() As Boolean
        Try
            currentDataRow = currentTable.NewRow
            actDbObject.MoveLast()
            currentIndex = actDbObject.RecordCount
            If Not actDbObject.IsEOF Then
                Dim actObj As New ACTObject(actDbObject)
                actObj.FillRow(currentDataRow)
                Return True
            Else
                currentDataRow = Nothing
                Return False
            End If
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error moving to first element in reader", ex)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Reads RecordCount from the current cursor, so for filtered readers it counts the query
    ''' results rather than the whole table.
    ''' </summary>
    Public Function GetItemCount() As Integer
        Try
            Return actDbObject.RecordCount
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting item count", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only ApplicationException is caught and reported; other exceptions propagate without passing
    ''' through the handler. The object is released only when it is a COM wrapper, and clearing the
    ''' field makes a second call skip the release.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not (db Is Nothing) Then db.Dispose()
            If Not (actDbObject Is Nothing) Then
                If Marshal.IsComObject(actDbObject) Then Marshal.ReleaseComObject(actDbObject)
                actDbObject = Nothing
            End If
        Catch ex As ApplicationException
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error disposing of act reader", ex)
            Throw ex
        End Try
    End Sub

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Treats Nothing, empty and whitespace-only strings as missing: "   " trims to "" with length
    ''' 0 and returns True. Or evaluates both sides, which works because Trim and Len accept
    ''' Nothing.
    ''' </summary>
    Private Function IsStringNull(ByRef value As String) As Boolean
        Try
            If IsNothing(value) = True Or Len(Trim(value)) = 0 Then Return True
            Return False
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error parsing null string value", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' First asks GetSchemaTable for a typed schema by object name. GetSchemaTable signals an
    ''' unknown name with an ApplicationException whose message starts with "Table Name ", and that
    ''' prefix alone selects the fallback that builds columns from the object's field list. Any
    ''' other exception is reported, with the name when it was read, and rethrown.
    ''' </summary>
    Private Function GetTable(ByRef actDbObj As Object) As DataTable

        If IsNothing(actDbObj) = True Then Throw New System.ArgumentNullException("Null ACT object is not allowed")

        Dim actName As String

        Try
            actName = actDbObj.name
            Return GetSchemaTable(actName)
        Catch ex As System.ApplicationException
            If ex.Message.StartsWith("Table Name ") = True Then
                Dim currentField As netactole.Fields = actDbObj.Fields
                Dim currentActObj As New ACTObject(actDbObj)
                Dim actFieldID As Integer
                Dim fieldType As Integer
                Dim fieldName As String
                Dim fieldDataType As System.Type
                Dim fieldColumn As DataColumn
                ' The fallback table is named "ACT_" plus the object name, so an object named
                ' "Opportunity" yields "ACT_Opportunity".
                Dim retTable As DataTable = New DataTable("ACT_" & actDbObj.Name)
                ' Each field index is mapped through GetACTFieldId to find the field's type.
                ' Fields with a negative type or no column name get no column, so the table can
                ' have fewer columns than the object has fields.
                For i As Integer = 0 To currentActObj.Fields.GetCount - 1
                    actFieldID = currentField.FieldIdAt(CShort(currentActObj.Fields.GetACTFieldId(i)))
                    fieldType = currentField.type(CShort(currentActObj.Fields.GetACTFieldId(i)))
                    If fieldType >= 0 Then
                        fieldDataType = ACTConnection.GetSystemTypeFromACTType(fieldType)
                        fieldName = currentActObj.Fields.GetDataColumnName(i)
                        If IsNothing(fieldName) = False Then
                            fieldColumn = New DataColumn(fieldName, fieldDataType)
                            retTable.Columns.Add(fieldColumn)
                        End If
                    End If
                Next
                Return retTable
            Else
                ' actName is assigned before GetSchemaTable is called, so it is available here
                ' whenever the failure came from the schema lookup.
                If Not IsNothing(actName) = True Then
                    MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new table " & actName & " from ACT object", ex)
                Else
                    MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new table from ACT object", ex)
                End If
                Throw ex
            End If
        Catch ex As Exception
            If Not IsNothing(actName) = True Then
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new table " & actName & " from ACT object", ex)
            Else
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new table from ACT object", ex)
            End If
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps seven exact names to generated typed DataTables and returns a new instance on each
    ''' call. Every other name, including Nothing, reaches Case Else. Changing the "Table Name "
    ''' message text would stop GetTable from taking its field-list fallback.
    ''' </summary>
    Private Function GetSchemaTable(ByVal tableName As String) As DataTable
        Try
            Select Case tableName
                Case "Activity"
                    Return New ACT_Schema.ACT_ActivityDataTable
                Case "Contact"
                    Return New ACT_Schema.ACT_ContactDataTable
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
                    Throw New ApplicationException("Table Name " & tableName & " Not Found")
            End Select
        Catch ex As Exception
            If Not IsNothing(tableName) = True Then
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error retrieving new table " & tableName & " from ACT object", ex)
            Else
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error retrieving new table from ACT object", ex)
            End If
            ' Throw ex rethrows the same exception object, so the message prefix that GetTable
            ' checks survives this handler.
            Throw ex
        End Try
    End Function

#End Region

End Class
