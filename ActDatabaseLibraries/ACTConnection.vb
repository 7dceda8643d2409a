' Wraps an ACT database, reached through the late-bound COM DATABASE object from netactole, behind
' the ADO.NET IDbConnection interface, and adds Friend query helpers. The constructor checks that
' the path names an existing file and creates the COM object without opening it. Open then loads
' the file named by ConnectionString, and ChangeDatabase swaps in a fresh COM object for a new
' path and reopens. A table-name overload resolves the name to a table object through
' GetACTObjectFromName and passes it to an overload that scopes or queries the object in place. It
' then returns the object; column-name overloads first turn names into ACT field IDs through
' ACTObject.Fields. Most methods report a failure to ExceptionHandler.HandleMethodException and
' rethrow it, so an error raised deep in a chain is reported once per level it passes through.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.ApplicationException
Imports MetaDataExceptionManagement
Imports netactole

#Region " public class ACTConnection "
Public Class ACTConnection
    Implements IDbConnection, IDisposable

#Region " Data Members and Properties "
#Region " Internal Properties "

    ''' <summary>
    ''' The COM database object that every database operation goes through. The constructor and
    ''' ChangeDatabase create it, Dispose releases it and sets it to Nothing, and
    ''' GetACTObjectFromName and GetUniqueId read it directly.
    ''' </summary>
    Friend actDb As DATABASE

#End Region

#Region " Private Properties "

    ''' <summary>
    ''' Holds the database file path; it doubles as ConnectionString and as the Database name, and
    ''' Open passes it to the COM object.
    ''' </summary>
    Private connectParam As String
    ''' <summary>
    ''' Copy of the path taken at construction; ChangeDatabase updates only connectParam, not this
    ''' field.
    ''' </summary>
    Private dbPath As String
    ''' <summary>
    ''' Set to 0 in the constructor and not changed anywhere in this class, so ConnectionTimeout
    ''' reports 0.
    ''' </summary>
    Private connectTime As Integer


#End Region

#Region " Interface Properties "
    Public Property ConnectionString() As String Implements IDbConnection.ConnectionString
        Get
            Return connectParam
        End Get
        Set(ByVal Value As String)
            connectParam = Value
        End Set
    End Property

    ''' <summary>
    ''' ACT has no separate database name here, so the file path held in ConnectionString is
    ''' reported as the database.
    ''' </summary>
    Public ReadOnly Property Database() As String Implements IDbConnection.Database
        Get
            Return Me.ConnectionString
        End Get
    End Property

    Public ReadOnly Property ConnectionTimeout() As Integer Implements IDbConnection.ConnectionTimeout
        Get
            Return Me.connectTime
        End Get
    End Property

    ''' <summary>
    ''' The flags are tested in a fixed order, so a database that is still opening reports
    ''' Connecting, and one in batch mode reports Executing even if it also counts as open; past
    ''' those two, IsOpen alone chooses between Open and Closed.
    ''' </summary>
    Public ReadOnly Property State() As ConnectionState Implements IDbConnection.State
        Get
            If Me.actDb.IsOpening Then
                Return ConnectionState.Connecting
            ElseIf Me.actDb.IsInBatchMode Then
                Return ConnectionState.Executing
            ElseIf Me.actDb.IsOpen Then
                Return ConnectionState.Open
            ElseIf Not (Me.actDb.IsOpen) Then
                Return ConnectionState.Closed
            Else
                Return ConnectionState.Broken
            End If
        End Get
    End Property

#End Region

#End Region

#Region " Constructor/Destructor "
    ''' <summary>
    ''' Validates the path and prepares an unopened COM database. A Nothing, empty or all-whitespace
    ''' path raises ArgumentNullException, and a path to a missing file raises ArgumentException;
    ''' both are reported and rethrown by the outer handler.
    ''' </summary>
    Public Sub New(ByVal sDatabasePath As String)
        Try

            If (IsNothing(sDatabasePath)) OrElse (sDatabasePath.Trim.Length = 0) Then
                Throw New ArgumentNullException("Null database path given")
            End If

            Dim dbFile As System.IO.FileInfo = New System.IO.FileInfo(sDatabasePath)

            ' Existence is checked here so a bad path fails at construction rather than at Open; a
            ' path naming a directory fails too, since FileInfo.Exists is false for directories.
            If dbFile.Exists Then

                Me.connectParam = sDatabasePath
                Me.dbPath = sDatabasePath

                Try

                    ' Only the COM object is created here; the file itself is opened later by
                    ' Open.
                    Me.actDb = New DATABASE
                    Me.connectTime = 0

                Catch ex As Exception

                    ExceptionHandler.HandleMethodException("Could not create ACT database object", ex)
                    Throw ex

                End Try
            Else
                Throw New ArgumentException("Invalid database path given")
            End If
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error creating new ACT Connection object", ex)
            Throw ex
        End Try
    End Sub

#End Region

#Region " Interface Method Implementations "
    ''' <summary>
    ''' Any existing session is closed before opening, so calling Open on an already open connection
    ''' reopens the file named by ConnectionString.
    ''' </summary>
    Public Sub Open() Implements IDbConnection.Open
        Try

            ' we only want to open the database at this time
            If Not (actDb Is Nothing) Then
                Me.actDb.Close()
            End If

            ' ConnectionString holds the file path, so this is where a change made through the
            ' ConnectionString setter takes effect.
            Me.actDb.Open(Me.ConnectionString)

        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error opening ACT database", ex)
            Throw ex
        End Try
    End Sub

    Public Sub Close() Implements IDbConnection.Close
        Try
            If Not (Me.actDb Is Nothing) Then
                Me.actDb.Close()
            End If
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error closing ACT database", ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the current database with the file at databasePath and leaves the connection open
    ''' on it. The order is: close an open session, check the new file exists, record the new path,
    ''' release the old COM object through Dispose, create a new one, then Open. A missing file
    ''' raises ArgumentException after the old database was already closed, so the connection ends
    ''' up closed on its old path.
    ''' </summary>
    Public Sub ChangeDatabase(ByVal databasePath As String) Implements IDbConnection.ChangeDatabase
        Try
            If IsNothing(databasePath) OrElse (databasePath.Trim.Length = 0) Then
                Throw New ArgumentNullException("Null database path given")
            Else
                ' Only an open database is closed here; a closed one goes straight to the path
                ' check.
                If Not (Me.actDb Is Nothing) AndAlso Me.actDb.IsOpen Then
                    Me.Close()
                End If

                Dim dbFile As New System.IO.FileInfo(databasePath)

                If dbFile.Exists Then
                    Me.ConnectionString = databasePath
                    ' Dispose releases the old COM object and sets actDb to Nothing, which is why
                    ' a new DATABASE is created right after; the path is stored first because
                    ' Dispose leaves ConnectionString alone.
                    Me.Dispose()
                    Try
                        Me.actDb = New DATABASE
                    Catch ex As Exception
                        ExceptionHandler.HandleMethodException("Could not create ACT database object", ex)
                        Throw ex
                    End Try
                Else
                    Throw New ArgumentException("Invalid database path given")
                End If
                ' Reached only when the new path was valid, since the missing-file branch throws
                ' first; Open reads the path stored above.
                Me.Open()
            End If
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error changing database", ex)
            Throw ex
        End Try
    End Sub

    Public Function BeginTransaction() As IDbTransaction Implements IDbConnection.BeginTransaction
        ' Casting 0 gives IsolationLevel.Unspecified, so the parameterless form leaves the choice
        ' of level to ACTTransaction.
        Return Me.BeginTransaction(CType(0, IsolationLevel))
    End Function

    ''' <summary>
    ''' Returns a new ACTTransaction tied to this connection and the requested level; no call is
    ''' made on the COM database here.
    ''' </summary>
    Public Function BeginTransaction(ByVal il As IsolationLevel) As IDbTransaction Implements IDbConnection.BeginTransaction
        Try
            Dim transact As New ACTTransaction(Me, il)
            Return transact
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error beginning transaction", ex)
            Throw ex
        End Try
    End Function

    Public Function CreateCommand() As IDbCommand Implements IDbConnection.CreateCommand
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Releases the COM reference through Marshal.ReleaseComObject and then clears actDb; a second
    ''' call does nothing because of the Nothing check. Only ApplicationException is caught and
    ''' reported here; other exceptions pass through unreported.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not (Me.actDb Is Nothing) Then
                If Marshal.IsComObject(Me.actDb) Then Marshal.ReleaseComObject(Me.actDb)
                Me.actDb = Nothing
            End If
        Catch axe As ApplicationException
            ExceptionHandler.HandleMethodException("Error disposing of act connection", axe)
            Throw axe
        End Try
    End Sub

#Region " Friend Methods "
#Region " Utility Functions "
    ''' <summary>
    ''' Tells whether val fits the column's type: it returns False when a DateTime column gets
    ''' something IsDate rejects or a Double column gets something IsNumeric rejects, and True
    ''' otherwise. For example, a Double column with "12.5" gives True and with "abc" gives False. A
    ''' String or Decimal column always gives True because only those two types are tested.
    ''' </summary>
    Friend Shared Function CheckDataTypeNullValue(ByVal col As DataColumn, ByVal val As Object) As Boolean
        If IsNothing(col) Then
            Throw New ArgumentNullException("Null DataColumn is not allowed")
        End If
        Try
            If col.DataType.Equals(GetType(DateTime)) And Not (IsDate(val)) Then
                Return False
            ElseIf col.DataType.Equals(GetType(Double)) And Not (IsNumeric(val)) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error checking datacolumn value type for null", ex)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Maps an ACT field type number to the .NET type used for its column. The number is cast to
    ''' ACTFieldTypes, so the mapping depends on that enum's implicit order: 6 becomes CURRENCY_TYPE
    ''' and maps to Decimal, 5 becomes NUMERIC_TYPE and maps to String, and 0 (NONE_TYPE) maps to
    ''' Object. Date and time kinds map to DateTime, and every other listed kind, BLOB and BINARY
    ''' included, maps to String.
    ''' </summary>
    Friend Shared Function GetSystemTypeFromACTType(ByVal fieldType As Integer) As System.Type
        If IsNothing(fieldType) Then
            Throw New ArgumentNullException("Null fieldtype is not allowed")
        End If

        Try
            Dim actFieldType As ACTFieldTypes = CType(fieldType, ACTFieldTypes)
            Select Case actFieldType

                Case ACTFieldTypes.BINARY_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.BLOB_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.CURRENCY_TYPE
                    Return GetType(System.Decimal)
                Case ACTFieldTypes.DATE_TYPE
                    Return GetType(System.DateTime)
                Case ACTFieldTypes.DATETIME_TYPE
                    Return GetType(System.DateTime)
                Case ACTFieldTypes.INITCAPSTRING_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.LCASESTRING_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.NONE_TYPE
                    Return GetType(System.Object)
                Case ACTFieldTypes.NUMERIC_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.PHONE_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.STRING_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.TIME_TYPE
                    Return GetType(System.DateTime)
                Case ACTFieldTypes.TIMESTAMP_TYPE
                    Return GetType(System.DateTime)
                Case ACTFieldTypes.UCASESTRING_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.UNIQUEID_TYPE
                    Return GetType(System.String)
                Case ACTFieldTypes.URL_TYPE
                    Return GetType(System.String)
                ' Numbers outside 0 to 15 match no named member and land here; 16 or -1, for
                ' example, raise ApplicationException.
                Case Else
                    Throw New ApplicationException("Invalid ACT FieldType")

            End Select

        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting system type from ACT type", ex)

            Throw ex
        End Try
    End Function
#End Region

#Region " Act Specific Actions "
    ''' <summary>
    ''' Limits the given table object to records linked to one contact, clearing any existing
    ''' contact scope before setting the new one. The object is changed in place, and its members
    ''' are resolved by late binding at run time, so a missing member fails only when called.
    ''' </summary>
    Friend Function QueryObjectForContact(ByRef actDbObject As Object, ByVal contactId As String) As Integer

        If IsNothing(actDbObject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        Try
            actDbObject.ClearContactScope()
            actDbObject.SetContactScope(contactId)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting objects for contact", ex)

            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Resolves tableName to its table object, scopes it to the contact, and returns that same
    ''' object so the caller can read the scoped records.
    ''' </summary>
    Friend Function QueryObjectForContact(ByVal tableName As String, ByVal contactId As String) As Object
        Try
            Dim actObject As Object = CType(Me.GetACTObjectFromName(tableName), Object)
            Me.QueryObjectForContact(actObject, contactId)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the contact version but for a group: the group scope is cleared and then set
    ''' to groupId on the object in place.
    ''' </summary>
    Friend Function QueryObjectForGroup(ByRef actDbObject As Object, ByVal groupId As String) As Integer

        If IsNothing(actDbObject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        Try
            actDbObject.ClearGroupScope()
            actDbObject.SetGroupScope(groupId)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting objects for contact", ex)

            Throw ex
        End Try
    End Function


    Friend Function QueryObjectForGroup(ByVal tableName As String, ByVal groupId As String) As Object
        Try
            Dim actObject As Object = CType(Me.GetACTObjectFromName(tableName), Object)
            Me.QueryObjectForGroup(actObject, groupId)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs a keyword lookup on the object and returns its RecordCount afterwards. A Nothing, empty
    ''' or blank keyword skips the lookup and returns the count the object already has, leaving any
    ''' earlier filtering in place.
    ''' </summary>
    Friend Function QueryForKeywordInTable(ByRef actDbObject As Object, ByVal keywordQueryString As String) As Integer

        If IsNothing(actDbObject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(keywordQueryString) OrElse (keywordQueryString.Trim.Length = 0) Then
            ' just return the current size of the queried object
            Return actDbObject.RecordCount

        Else
            Try
                actDbObject.LookupKeyword(keywordQueryString)
                Return actDbObject.RecordCount
            Catch ex As Exception
                ExceptionHandler.HandleMethodException("Error querying ACT object ", ex)
                Throw ex
            End Try
        End If
    End Function

    ''' <summary>
    ''' Table-name form: resolves the table, applies the keyword lookup, and returns the object
    ''' rather than the count.
    ''' </summary>
    Friend Function QueryForKeywordInTable(ByVal tableName As String, ByVal keywordQueryString As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryForKeywordInTable(actObject, keywordQueryString)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches records containing every keyword by having QueryKeywordsInTable join the terms with
    ''' AND.
    ''' </summary>
    Friend Function QueryAllKeywordsInTable(ByRef actDbObject As Object, ByRef keywordList() As String) As Integer
        Return Me.QueryKeywordsInTable(actDbObject, keywordList, "AND")
    End Function

    Friend Function QueryAllKeywordsInTable(ByVal tableName As String, ByRef keywordList() As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryAllKeywordsInTable(actObject, keywordList)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting ACT object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches records containing at least one keyword by having QueryKeywordsInTable join the
    ''' terms with OR.
    ''' </summary>
    Friend Function QueryAnyKeywordInTable(ByRef actDbObject As Object, ByRef keywordList() As String) As Integer
        Return Me.QueryKeywordsInTable(actDbObject, keywordList, "OR")
    End Function

    Friend Function QueryAnyKeywordInTable(ByVal tableName As String, ByRef keywordList() As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryAnyKeywordInTable(actObject, keywordList)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting ACT object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Field-ID form of the all-columns search: each ID is paired with the keyword at the same
    ''' index, and the terms are joined with AND.
    ''' </summary>
    Friend Function QueryAllOnListOfColumns(ByRef actdbobject As Object, ByRef actFieldIds() As Integer, ByRef keywordList() As String) As Integer
        Return Me.QueryOnListOfColumns(actdbobject, actFieldIds, keywordList, "AND")
    End Function

    ''' <summary>
    ''' Column-name form: turns each name into an ACT field ID through ACTObject.Fields, then runs
    ''' the field-ID form. keywordList may be Nothing, which leads to an empty query, but when it is
    ''' given it must have one entry per column name.
    ''' </summary>
    Friend Function QueryAllOnListOfColumns(ByRef actdbobject As Object, ByRef columnNames() As String, ByRef keywordList() As String) As Integer

        If IsNothing(actdbobject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(columnNames) Then
            Throw New ArgumentNullException("Null column name list is not allowed")
        End If

        If Not (IsNothing(keywordList)) AndAlso (columnNames.Length <> keywordList.Length) Then
            Throw New ArgumentException("Number of ACT field IDs does not match number of search keywords")
        End If

        Try
            ' The ID array is sized to match columnNames, so index i still lines up with
            ' keywordList(i).
            Dim actFieldIds(columnNames.Length - 1) As Integer
            Dim actObj As New ACTObject(actdbobject)
            Dim i As Integer

            For i = 0 To columnNames.Length - 1

                ' A name that is not a valid column leaves its slot at the default 0 instead of
                ' being removed, which keeps the alignment with keywordList.
                If actObj.Fields.IsValidColumnName(columnNames(i)) Then

                    actFieldIds(i) = actObj.Fields.GetACTIdFromDataColumnName(columnNames(i))

                End If

            Next

            Return Me.QueryAllOnListOfColumns(actdbobject, actFieldIds, keywordList)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error processing column names for query on multiple keywords", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Table-name form: resolves the table, runs the all-columns search on it, and returns the
    ''' filtered object.
    ''' </summary>
    Friend Function QueryAllOnListOfColumns(ByRef tableName As String, ByRef columnNames() As String, ByRef keywordList() As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryAllOnListOfColumns(actObject, columnNames, keywordList)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting ACT object for processing list of column constraints", ex)

            Throw ex
        End Try
    End Function

    Friend Function QueryAnyOnListOfColumns(ByRef actdbobject As Object, ByRef actFieldIds() As Integer, ByRef keywordList() As String) As Integer
        Return Me.QueryOnListOfColumns(actdbobject, actFieldIds, keywordList, "OR")
    End Function

    ''' <summary>
    ''' Mirror of the all-columns name form, differing only in calling the OR variant; a change to
    ''' the name-to-ID translation has to be made in both places.
    ''' </summary>
    Friend Function QueryAnyOnListOfColumns(ByRef actdbobject As Object, ByRef columnNames() As String, ByRef keywordList() As String) As Integer

        If IsNothing(actdbobject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(columnNames) Then
            Throw New ArgumentNullException("Null column name list is not allowed")
        End If

        If Not (IsNothing(keywordList)) AndAlso (columnNames.Length <> keywordList.Length) Then
            Throw New ArgumentException("Number of ACT field IDs does not match number of search keywords")
        End If


        Try
            Dim actFieldIds(columnNames.Length - 1) As Integer
            Dim actObj As New ACTObject(actdbobject)
            Dim i As Integer

            For i = 0 To columnNames.Length - 1

                If actObj.Fields.IsValidColumnName(columnNames(i)) Then

                    actFieldIds(i) = actObj.Fields.GetACTIdFromDataColumnName(columnNames(i))

                End If

            Next

            Return Me.QueryAnyOnListOfColumns(actdbobject, actFieldIds, keywordList)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error processing column names for query on multiple keywords", ex)
            Throw ex
        End Try
    End Function

    Friend Function QueryAnyOnListOfColumns(ByRef tableName As String, ByRef columnNames() As String, ByRef keywordList() As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryAnyOnListOfColumns(actObject, columnNames, keywordList)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting ACT object for processing list of column constraints", ex)

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets the object's Query to a string in ACT's own syntax, executes it, and returns the
    ''' resulting RecordCount; the string is passed through unchanged. A Nothing, empty or blank
    ''' string leaves the object untouched and returns its current count.
    ''' </summary>
    Friend Function QueryOnTableACTSyntax(ByRef actdbobject As Object, ByVal actQueryString As String) As Integer

        If IsNothing(actdbobject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(actQueryString) OrElse (actQueryString.Trim.Length = 0) Then
            ' just return the current size of the queried object
            Return actdbobject.RecordCount

        Else
            Try

                actdbobject.Query = actQueryString
                actdbobject.Execute()

                Return actdbobject.RecordCount

            Catch ex As Exception
                ExceptionHandler.HandleMethodException("Error using query string on act table.", ex)

                Throw ex
            End Try
        End If

    End Function

    ''' <summary>
    ''' Table-name form: resolves the table, runs the ACT-syntax query on it, and returns the
    ''' object.
    ''' </summary>
    Friend Function QueryOnTableACTSyntax(ByRef tableName As String, ByVal actQueryString As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.QueryOnTableACTSyntax(actObject, actQueryString)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting object from table name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Starts a fresh lookup on one field, passing NEW_LOOKUP (1) as the lookup type.
    ''' </summary>
    Friend Function NewQueryWithColumn(ByRef actDbObject As Object, ByVal actFieldId As Integer, ByVal queryString As String) As Integer
        Return Me.QueryOnColumnInTable(actDbObject, actFieldId, queryString, ACTLookUpTypes.NEW_LOOKUP)
    End Function

    ''' <summary>
    ''' Translates the column name to an ACT field ID through ACTObject.Fields, then runs the
    ''' field-ID form. Unlike the list methods, there is no IsValidColumnName check here, so an
    ''' unknown name is left to GetACTIdFromDataColumnName.
    ''' </summary>
    Friend Function NewQueryWithColumn(ByRef actDbObject As Object, ByVal columnName As String, ByVal queryString As String) As Integer
        Try

            Dim actObj As New ACTObject(actDbObject)
            Dim actFieldId As Integer = actObj.Fields.GetACTIdFromDataColumnName(columnName)

            Return NewQueryWithColumn(actDbObject, actFieldId, queryString)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error starting new query with column", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Table-name form for a new lookup; returns the table object after the lookup.
    ''' </summary>
    Friend Function NewQueryWithColumn(ByVal tableName As String, ByVal columnName As String, ByVal queryString As String) As Object
        Try
            Dim actObject As Object = Me.GetACTObjectFromName(tableName)
            Me.NewQueryWithColumn(actObject, columnName, queryString)
            Return actObject
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error starting new query with column", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Narrows the current results with a lookup on one field, passing RESTRICT_LOOKUP (3).
    ''' </summary>
    Friend Function NarrowQueryWithColumn(ByRef actDbObject As Object, ByVal actFieldId As Integer, ByVal queryString As String) As Integer
        Return Me.QueryOnColumnInTable(actDbObject, actFieldId, queryString, ACTLookUpTypes.RESTRICT_LOOKUP)
    End Function

    Friend Function NarrowQueryWithColumn(ByRef actDbObject As Object, ByVal columnName As String, ByVal queryString As String) As Integer
        Try

            Dim actObj As New ACTObject(actDbObject)
            Dim actFieldId As Integer = actObj.Fields.GetACTIdFromDataColumnName(columnName)

            Return NarrowQueryWithColumn(actDbObject, actFieldId, queryString)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error narrowing query with column", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Widens the current results with a lookup on one field, passing ADD_TO_LOOKUP (2).
    ''' </summary>
    Friend Function AddToQueryWithColumn(ByRef actDbObject As Object, ByVal actFieldId As Integer, ByVal queryString As String) As Integer
        Return Me.QueryOnColumnInTable(actDbObject, actFieldId, queryString, ACTLookUpTypes.ADD_TO_LOOKUP)
    End Function

    Friend Function AddToQueryWithColumn(ByRef actDbObject As Object, ByVal columnName As String, ByVal queryString As String) As Integer
        Try

            Dim actObj As New ACTObject(actDbObject)
            Dim actFieldId As Integer = actObj.Fields.GetACTIdFromDataColumnName(columnName)

            Return Me.AddToQueryWithColumn(actDbObject, actFieldId, queryString)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error adding to query with column", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a table name to the matching table object on the COM database. Each table accepts its
    ''' plain name or the same name with an ACT_ prefix, so "Contact" and "ACT_Contact" both return
    ''' actDb.Contact, and any other name raises ApplicationException. A Nothing or blank name
    ''' raises ArgumentNullException before the lookup.
    ''' </summary>
    Friend Function GetACTObjectFromName(ByVal tableName As String) As Object

        If IsNothing(tableName) OrElse (tableName.Trim.Length = 0) Then
            Throw New ArgumentNullException("Null tablename is not allowed")
        End If

        Try
            Select Case tableName
                Case "Activity", "ACT_Activity"
                    Return Me.actDb.Activity
                Case "Contact", "ACT_Contact"
                    Return Me.actDb.Contact
                Case "Email", "ACT_Email"
                    Return Me.actDb.Email
                Case "NoteHistory", "ACT_NoteHistory"
                    Return Me.actDb.NoteHistory
                Case "Group", "ACT_Group"
                    Return Me.actDb.Group
                Case "ListTable", "ACT_ListTable"
                    Return Me.actDb.ListTable
                Case "Sales", "ACT_Sales"
                    Return Me.actDb.Sales
                Case Else
                    Throw New ApplicationException(tableName & " is an invalid ACT tablename")
            End Select
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting act object from name", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists the plain table names that GetACTObjectFromName accepts, so the two lists need to be
    ''' kept in step. The array literal builds a new array on every call, so a caller that changes
    ''' the result affects only its own copy.
    ''' </summary>
    Friend Shared Function GetACTObjectNames() As String()
        Try

            Dim objList() As String = {"Activity", "Contact", "Email", "Group", "ListTable", "NoteHistory", "Sales"}

            Return objList
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting act object names", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Asks the COM database for a new unique ID string and returns it unchanged.
    ''' </summary>
    Friend Function GetUniqueId() As String
        Try
            Dim uniqueId As String = Me.actDb.GetUniqueId
            Return uniqueId
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting new unique id field", ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns a numeric ACT status code into readable text. Negative codes are errors, 0 is success,
    ''' and the small positive codes are informational results. Some codes share text, such as -8
    ''' and -9, and any code not listed returns "Unknown Error" instead of throwing.
    ''' </summary>
    Friend Shared Function GetErrorText(ByVal errCode As Integer) As String
        Try

            Select Case errCode
                Case -2000
                    Return "for obsolete calls"
                Case -1999
                    Return "invalid parameter"
                Case -1500
                    Return "the security is currently locked"
                Case -1499
                    Return "general error trying to edit security"
                Case -1000
                    Return "cannot delete a user record"
                Case -750
                    Return "cannot edit"
                Case -500
                    Return "the record is locked"
                Case -499
                    Return "the record is not locked"
                Case -498
                    Return "the record is being edited"
                Case -497
                    Return "the record has not been initialized"
                Case -496
                    Return "the table has not been initialized"
                Case -495
                    Return "the record has been deleted"
                Case -494
                    Return "the record has changed"
                Case -493
                    Return "the record cannot be locked"
                Case -109
                    Return "limit has been exceeded"
                Case -108
                    Return "database access is denied"
                Case -107
                    Return "the record cannot be edited"
                Case -106
                    Return "invalid field type"
                Case -105
                    Return "invalid sort field"
                Case -104
                    Return "the record/field is out of range"
                Case -103
                    Return "invalid buffer index"
                Case -102
                    Return "the record is currently being edited"
                Case -101
                    Return "the field cannot be deleted"
                Case -100
                    Return "invalid schema information"
                Case -99
                    Return "invalid field name"
                Case -98
                    Return "invalid field"
                Case -97
                    Return "the attribute cannot be edited"
                Case -96
                    Return "maximum length exceeded"
                Case -95
                    Return "the schema information cannot be edited"
                Case -94
                    Return "duplicate field name"
                Case -93
                    Return "the security information cannot be edited"
                Case -92
                    Return "invalid ID specified"
                Case -91
                    Return "the schema information is corrupted"
                Case -90
                    Return "the data file is corrupted"
                Case -89
                    Return "the index file is corrupted"
                Case -88
                    Return "create failed"
                Case -87
                    Return "open failed"
                Case -86
                    Return "lock failed"
                Case -82
                    Return "read/write failed"
                Case -80
                    Return "create failed"
                Case -79
                    Return "open failed"
                Case -78
                    Return "invalid version to open database"
                Case -77
                    Return "duplication occurred"
                Case -76
                    Return "invalid permission"
                Case -75
                    Return "sharing violation"
                Case -50
                    Return "filename invalid or not found"
                Case -10
                    Return "the database is locked"
                Case -9
                    Return "the database is already open"
                Case -8
                    Return "the database is already open"
                Case -7
                    Return "the database is not open"
                Case -6
                    Return "a fatal error occurred"
                Case -5
                    Return "insufficient disk space"
                Case -4
                    Return "not implemented"
                Case -3
                    Return "insufficient memory"
                Case -2
                    Return "feature not supported"
                Case -1
                    Return "a general error occurred"
                Case 0
                    Return "success"
                Case 1
                    Return "supported"
                Case 2
                    Return "no more data available"
                Case 3
                    Return "no data available"
                Case 4
                    Return "no count available"
                Case 5
                    Return "partial count only available"
                Case 6
                    Return "no position (BOF/EOF)"
                Case 7
                    Return "partial position"
                Case 8
                    Return "canceled"
                Case Else
                    Return "Unknown Error"
            End Select

        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error getting ACT error text", ex)
            Throw ex
        End Try
    End Function
#End Region
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Shared worker for the new, narrow and add-to lookups: it calls the object's Lookup with the
    ''' field ID, search text and lookup type, then returns RecordCount. A blank search text skips
    ''' the lookup and returns the current count. If Lookup itself throws, the error is swallowed
    ''' and 0 is returned, so a failed lookup and a lookup with no matches both give 0.
    ''' </summary>
    Private Function QueryOnColumnInTable(ByRef actDbObject As Object, ByVal actFieldId As Integer, ByVal queryString As String, ByVal lookupType As ACTLookUpTypes) As Integer

        If IsNothing(actDbObject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(actFieldId) Then
            Throw New ArgumentNullException("Null ACT FieldID is not allowed")
        End If

        If IsNothing(queryString) OrElse (queryString.Trim.Length = 0) Then
            ' just return the current size of the queried object
            Return actDbObject.RecordCount

        Else
            Try
                ' This inner handler returns 0 without reporting, so only failures reading
                ' RecordCount reach the outer handler and ExceptionHandler.
                Try
                    actDbObject.Lookup(actFieldId, queryString, lookupType)
                Catch
                    Return 0
                End Try

                If Not (IsNothing(actDbObject)) And Not (IsNothing(actDbObject.RecordCount)) Then
                    Return actDbObject.RecordCount
                Else
                    Return 0
                End If
            Catch ex As Exception
                ExceptionHandler.HandleMethodException("Error querying ACT object ", ex)
                Throw ex
            End Try
        End If
    End Function

    ''' <summary>
    ''' Builds one query string from the keywords, with each term of the form "&lt;object name&gt;"
    ''' CONTAINS "&lt;keyword&gt;". It joins the terms with the given operator, executes the query
    ''' on the object and returns RecordCount. A Nothing or empty list executes an empty query
    ''' instead of building one.
    ''' </summary>
    Private Function QueryKeywordsInTable(ByRef actDbObject As Object, ByRef keywordList() As String, ByVal [operator] As String) As Integer

        If IsNothing(actDbObject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        Try
            Dim ctr As Integer
            Dim objName As String
            Dim queryString As String

            If IsNothing(keywordList) OrElse (keywordList.Length = 0) Then
                actDbObject.Query = ""
                actDbObject.Execute()

                Return actDbObject.RecordCount
            Else
                ' Name is read once, cast to String, and fills the quoted left side of every term.
                objName = CStr(actDbObject.Name)
                For ctr = 0 To keywordList.Length - 1

                    ' Nothing and blank entries are skipped, so {"red", "", "blue"} with AND
                    ' yields two terms joined by a single AND.
                    If Not (IsNothing(keywordList(ctr))) AndAlso (keywordList(ctr).Trim.Length > 0) Then

                        ' queryString starts as Nothing, which Len treats as length 0, so the
                        ' operator is added only before the second and later terms.
                        If Len(queryString) > 0 Then
                            queryString &= [operator] & " "
                        End If

                        queryString = queryString & """" & objName & """" & " CONTAINS " & """" & keywordList(ctr) & """"
                    End If
                Next

                actDbObject.Query = queryString
                actDbObject.Execute()

                Return actDbObject.RecordCount
            End If
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error processing multiple keyword query", ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Field-ID version of the keyword builder: it pairs actFieldIds(i) with keywordList(i) and
    ''' turns each ID back into its column name to form "&lt;column&gt;" CONTAINS "&lt;keyword&gt;".
    ''' It joins the terms with the operator, executes the query and returns RecordCount. The two
    ''' arrays must be the same length whenever keywordList is given.
    ''' </summary>
    Private Function QueryOnListOfColumns(ByRef actdbobject As Object, ByRef actFieldIds() As Integer, ByRef keywordList() As String, ByVal [operator] As String) As Integer

        If IsNothing(actdbobject) Then
            Throw New ArgumentNullException("Null ACT object is not allowed")
        End If

        If IsNothing(actFieldIds) Then
            Throw New ArgumentNullException("Null ACT field ID list is not allowed")
        End If

        If Not (IsNothing(keywordList)) AndAlso (actFieldIds.Length <> keywordList.Length) Then
            Throw New ArgumentException("Number of ACT field IDs does not match number of search keywords")
        End If

        Try
            Dim ctr As Integer
            Dim queryString As String
            Dim actObj As ACTObject

            ' A Nothing or empty keyword list executes an empty query instead of building one.
            If IsNothing(keywordList) OrElse (keywordList.Length = 0) Then
                actdbobject.Query = ""
                actdbobject.Execute()

                Return actdbobject.RecordCount
            Else
                ' The wrapper gives access to the object's field metadata, used below to check
                ' each ID and map it back to a column name.
                actObj = New ACTObject(actdbobject)

                ' create the query string based on the given array values

                For ctr = 0 To actFieldIds.Length - 1

                    ' A pair adds a term only when its keyword is non-blank and its ID passes
                    ' IsValidFieldId; with keywords {"x", " "}, only the first pair can be used.
                    If Not (IsNothing(actFieldIds(ctr))) And (Not (IsNothing(keywordList(ctr))) AndAlso (keywordList(ctr).Trim.Length > 0)) Then

                        ' check that the given actfieldid is valid for the given query object
                        If actObj.Fields.IsValidFieldId(actFieldIds(ctr)) Then

                            ' Same joining rule as QueryKeywordsInTable: the operator is added
                            ' only once a term already exists, so skipped pairs and invalid IDs
                            ' never leave an operator at either end.
                            If Len(queryString) > 0 Then
                                queryString &= [operator] & " "
                            End If

                            queryString = queryString & """" & actObj.Fields.GetDataColumnNameFromACTId(actFieldIds(ctr)) & """" & " CONTAINS " & """" & keywordList(ctr) & """"
                        End If

                    End If

                Next

                actdbobject.Query = queryString
                actdbobject.Execute()

                Return actdbobject.RecordCount

            End If
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error processing multiple keyword query", ex)
            Throw ex
        End Try
    End Function
#End Region

#Region " Private Enumerations "


    ''' <summary>
    ''' Values are implicit, from 0 for NONE_TYPE up to 15 for URL_TYPE, and
    ''' GetSystemTypeFromACTType casts raw ACT numbers onto them, so inserting or reordering members
    ''' changes how field types map.
    ''' </summary>
    Private Enum ACTFieldTypes

        NONE_TYPE
        STRING_TYPE
        UCASESTRING_TYPE
        LCASESTRING_TYPE
        INITCAPSTRING_TYPE
        NUMERIC_TYPE
        CURRENCY_TYPE
        TIMESTAMP_TYPE
        DATE_TYPE
        TIME_TYPE
        DATETIME_TYPE
        BLOB_TYPE
        BINARY_TYPE
        UNIQUEID_TYPE
        PHONE_TYPE
        URL_TYPE

    End Enum

    ''' <summary>
    ''' QueryOnColumnInTable passes these explicit values 1 to 3 straight to the COM Lookup call, so
    ''' renumbering them changes what Lookup receives.
    ''' </summary>
    Private Enum ACTLookUpTypes

        NEW_LOOKUP = 1
        ADD_TO_LOOKUP = 2
        RESTRICT_LOOKUP = 3

    End Enum

    Private Enum ACTTables

        ACTIVITY_TABLE
        CONTACT_TABLE
        EMAIL_TABLE
        GROUP_TABLE
        LISTS_TABLE
        NOTEHISTORY_TABLE
        SALES_TABLE

    End Enum

#End Region
End Class
#End Region
