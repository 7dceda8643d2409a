Option Explicit On

Imports netact
Imports netactole
Imports System
Imports System.Data
Imports System.Data.Common
Imports MetaDataExceptionManagement

'/ Object to act on actobject in ACT
Friend Class ACTObject

    '***************************************************************
    ' OVERVIEW:       This class is intended to perform all of the  
    '                 necessary operations on an ACT object
    '                 This class should primarily be responsible
    '                 for performing actions on an aCtOBJect
    ' PARAMS:         None
    ' RETURNS:        N/A
    '
    '***************************************************************

#Region "Declarations"
    '/ Object being acted upon
    Private moACTobj As Object
    '/ Current row being acted upon
    Private moDataRow As DataRow
    '/ Meta information about the current object
    Public Fields As ACTFields
#End Region


    '***************************************************************
    ' OVERVIEW:       Create a new act object
    ' PARAMS:         None
    ' RETURNS:        N/A
    '
    '***************************************************************
    Public Sub New(ByRef actObj As Object)
        ' Errors are logged through HandleMethodException and then rethrown, so the caller
        ' still sees the failure; every method in this class follows that pattern.
        Try
            '/ Instantiate a new ACTObject
            moACTobj = actObj
            ' Fields is built from the same ACT object, and every field position, ACT id and
            ' column name used later comes from it.
            Fields = New ACTFields(actObj)
        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error creating new act object", ex)
            Throw ex
        End Try
    End Sub

#Region "Public Methods"

    '***************************************************************
    ' OVERVIEW:       Fill the passed in row with values from an ACT object
    '                 for load operations do not use DataRow.LoadRow which automatically applies
    '                 changes
    ' PARAMS:         A pointer to a row from a content table
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub FillRow(ByRef loadRow As DataRow)
        '/ Initialize the list of data from ACT
        Dim actData(Fields.GetCount) As String
        Dim actFieldIds() As Integer
        Dim iField As Integer
        Dim strColumnName As String
        Dim ex As Exception

        '/ is there any way to do a GetData on all columns 
        Try
            '/ Loop through every field and add it to the output string
            For iField = 0 To Fields.GetCount - 1
                actData(iField) = ""
            Next
            '/ Get the list of field ids
            Me.Fields.GetACTIdsAsIntegerArray(actFieldIds)
            ' The loop below reads actData by the same index as Fields.GetDataColumnName, so
            ' the id array must follow the Fields order.
            moACTobj.GetDataEx(actFieldIds, actData)
            '/ Loop through every field
            For iField = 0 To Fields.GetCount - 1
                '/ Get the dataset column for the corresponding act field
                strColumnName = Fields.GetDataColumnName(iField)
                '/ Only fill the row in if the column is found and the number of bytes is more than 0
                If Not IsNothing(strColumnName) AndAlso _
                    actData(iField).Length > 0 AndAlso _
                    loadRow.Table.Columns.Contains(strColumnName) Then
                    ' Empty values and columns the table lacks are skipped, so the row keeps
                    ' what it held; values are set directly, so an attached row is left with
                    ' pending changes.
                    loadRow(strColumnName) = actData(iField)
                End If
            Next
        Catch ex
            ExceptionHandler.HandleMethodException("Error filling row", ex)
            Throw ex
        End Try
    End Sub

    '***************************************************************
    ' OVERVIEW:       Fill the passed in row with values from an ACT object
    '                 for load operations do not use DataRow.LoadRow which automatically applies
    '                 changes
    ' PARAMS:         A pointer to a row from a content table
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub FillRowInTable(ByRef dataTbl As DataTable)

        ' Defaults to Add, so a column missing from the table is taken from the master schema
        ' rather than dropped.
        Me.FillRowInTable(dataTbl, MissingSchemaAction.Add)

    End Sub
    '***************************************************************
    ' OVERVIEW:       Fill the passed in row with values from an ACT object
    '                 for load operations do not use DataRow.LoadRow which automatically applies
    '                 changes
    ' PARAMS:         A pointer to a row from a content table
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub FillRowInTable(ByRef dataTbl As DataTable, ByVal missingSchema As MissingSchemaAction)

        Try
            ' An empty mapping with Passthrough sends every field to the column of the same
            ' name.
            Dim tableMap As New DataTableMapping

            Me.FillRowInTable(dataTbl, tableMap, MissingMappingAction.Passthrough, missingSchema)

        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error filling row in table", ex)
            Throw ex
        End Try

    End Sub

    '***************************************************************
    ' OVERVIEW:       Fill the passed in row with values from an ACT object
    '                 for load operations do not use DataRow.LoadRow which automatically applies
    '                 changes
    ' PARAMS:         A pointer to a row from a content table
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub FillRowInTable(ByRef dataTbl As DataTable, _
                        ByRef tableMap As DataTableMapping, _
                        ByVal missingMap As MissingMappingAction, _
                        ByVal missingSchema As MissingSchemaAction)

        ' ReDim gives GetCount + 1 slots, indexes 0 to GetCount; only 0 to GetCount - 1 are
        ' seeded and read.
        Dim actData() As String
        Dim actFieldIds() As Integer
        Dim iField As Integer
        Dim strColumnName As String
        Dim strSourceColumn As String
        Dim aDataRow As DataRow
        Dim masterSchema As DataTable
        Dim ex As Exception

        '/ is there any way to do a GetData on all columns 
        Try

            '/ Initialize the list of data from ACT
            ReDim actData(Fields.GetCount)
            '/ Loop through every field and add it to the output string
            For iField = 0 To Fields.GetCount - 1
                ' Each slot read below needs a string for the Length test, so all are seeded
                ' before GetDataEx fills them.
                actData(iField) = ""
            Next
            '/ Get the list of field ids
            Me.Fields.GetACTIdsAsIntegerArray(actFieldIds)
            ' Ids and buffer are passed in parallel, and the loop reads actData(iField) beside
            ' Fields.GetDataColumnName(iField), so the id array must follow the Fields order.
            moACTobj.GetDataEx(actFieldIds, actData)

            ' New up a datarow in the DataTable
            aDataRow = dataTbl.NewRow

            '/ Loop through every field
            For iField = 0 To Fields.GetCount - 1
                '/ Get the dataset column for the corresponding act field
                strColumnName = Fields.GetDataColumnName(iField)
                '/ Only fill the row in if the column is found and the number of bytes is more than 0
                If Not IsNothing(strColumnName) AndAlso _
                    actData(iField).Length > 0 Then
                    ' No mappings with Passthrough means ACT column names are used directly as
                    ' table column names.
                    If (IsNothing(tableMap) Or tableMap.ColumnMappings.Count = 0) _
                        And (missingMap = MissingMappingAction.Passthrough) Then
                        ' With Ignore, a column the table lacks is skipped without error.
                        If aDataRow.Table.Columns.Contains(strColumnName) Then
                            aDataRow(strColumnName) = actData(iField)
                        ElseIf (missingSchema = MissingSchemaAction.Add) _
                            Or (missingSchema = MissingSchemaAction.AddWithKey) Then
                            ' Add and AddWithKey copy the column definition from the master
                            ' schema for this table name; a name the master schema lacks is an
                            ' error rather than a new untyped column.
                            masterSchema = ACTDataAdapter.GetSchemaTable(dataTbl.TableName)
                            If masterSchema.Columns.Contains(strColumnName) Then
                                dataTbl.Columns.Add(strColumnName, masterSchema.Columns(strColumnName).DataType)
                                aDataRow(strColumnName) = actData(iField)
                            Else
                                Throw New ApplicationException("Error adding column to schema, column " + strColumnName + " not found in master schema")
                            End If
                        ElseIf missingSchema = MissingSchemaAction.Error Then
                            Throw New ApplicationException("Error column " + strColumnName + " is not contained in table " + aDataRow.Table.TableName)
                        End If
                    Else
                        ' Mappings are keyed by the ACT column name; the value goes into the
                        ' mapped DataSetColumn, which must already exist in the table, since
                        ' missingSchema is not consulted for mapped columns.
                        If tableMap.ColumnMappings.Contains(strColumnName) Then
                            strSourceColumn = tableMap.ColumnMappings(strColumnName).DataSetColumn
                            aDataRow(strSourceColumn) = actData(iField)
                        ElseIf missingMap = MissingMappingAction.Passthrough Then
                            If aDataRow.Table.Columns.Contains(strColumnName) Then
                                aDataRow(strColumnName) = actData(iField)
                            ElseIf (missingSchema = MissingSchemaAction.Add) _
                                Or (missingSchema = MissingSchemaAction.AddWithKey) Then
                                masterSchema = ACTDataAdapter.GetSchemaTable(dataTbl.TableName)
                                If masterSchema.Columns.Contains(strColumnName) Then
                                    dataTbl.Columns.Add(strColumnName, masterSchema.Columns(strColumnName).DataType)
                                    aDataRow(strColumnName) = actData(iField)
                                Else
                                    Throw New ApplicationException("Error adding column to schema, column " + strColumnName + " not found in master schema")
                                End If
                            ElseIf missingSchema = MissingSchemaAction.Error Then
                                    Throw New ApplicationException("Error column " + strColumnName + " is not contained in table " + aDataRow.Table.TableName)
                            End If

                        ElseIf missingMap = MissingMappingAction.Error Then
                            Throw New ApplicationException("Error missing mapping value for source column " + strColumnName)
                        End If
                    End If
                End If
            Next

            ' aDataRow is never added itself; its values are loaded with AcceptChanges, so the
            ' table gets an Unchanged row, and if the table has a primary key an existing row
            ' with the same key is overwritten instead of duplicated.
            dataTbl.LoadDataRow(aDataRow.ItemArray, True)

            '/ Need to add the members for group objects
            If moACTobj.name = "Group" Then
                ' For groups the row must be an ACT_GroupRow, so dataTbl must be the typed
                ' group table.
                Me.FillInMembers(aDataRow)
            End If

        Catch ex
            ExceptionHandler.HandleMethodException("Error filling row in table", ex)
            Throw ex
        End Try

    End Sub

    '***************************************************************
    ' OVERVIEW:       Insert the passed in record into the ACT database
    ' PARAMS:         A pointer to aDataRow to insert into ACT
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub InsertIntoACT(ByRef actDb As ACTConnection, ByRef aDataRow As DataRow)

        Dim tableMap As DataTableMapping

        Try
            tableMap = New DataTableMapping
            '/ Insert the row into ACT, defaulting column mapping to identity if the table map is not passed in this
            Me.InsertIntoACT(actDb, aDataRow, tableMap, MissingMappingAction.Passthrough)


        Catch ex As Exception
            ExceptionHandler.HandleMethodException("Error inserting into act", ex)
            Throw ex
        End Try
    End Sub

    '***************************************************************
    ' OVERVIEW:       Insert the passed in record into the ACT database
    ' PARAMS:         A pointer to aDataRow to insert into ACT
    ' RETURNS:        N/A
    '***************************************************************
    Public Sub InsertIntoACT(ByRef actDb As ACTConnection, ByRef aDataRow As DataRow _
                            , ByRef tableMap As DataTableMapping, ByVal missingMap As MissingMappingAction)
        ' Checked before the Try because the Catch writes RowError on this row.
        If IsNothing(aDataRow) Then
            Throw New ArgumentNullException("Null datarow is not allowed")
        End If

        Dim strVal As String
        Dim iField As Integer
        Dim ncol As Integer
        Dim primaryKeyName As String
        Dim isMAppingIncluded As Boolean
        Dim cancelUpdate As Boolean
        Dim isNew As Boolean
        Dim sourcePK As String
        Dim insertPK As Boolean
        Dim insertPKName As String
        Dim dataCol As DataColumn
        Dim dsColName As String
        Dim sourceColName As String
        Dim ex As Exception

        Try

            ' The update block below runs only while cancelUpdate is True; setting it False
            ' before that block skips writing this row to ACT at all.
            isMAppingIncluded = False
            isNew = False
            'cancel update is the flag to not make the actual update to ACT
            'defaulted to true
            cancelUpdate = True
            insertPK = True

            '/ Get the name of the primary field in ACT
            primaryKeyName = Me.Fields.GetDataColumnNameFromACTId(Me.Fields.GetPrimaryKey)

            '/ If this is false we will use this to determine
            '/ whether the column has changed or not and only
            '/ update the column if it has changed.
            If IsNothing(tableMap) Or (tableMap.ColumnMappings.Count = 0 _
                And missingMap = MissingMappingAction.Passthrough) Then
                insertPKName = primaryKeyName
                insertPK = False
            Else
                If tableMap.ColumnMappings.Contains(primaryKeyName) Then
                    insertPKName = tableMap.ColumnMappings(primaryKeyName).DataSetColumn
                Else
                    ' When mappings exist but none covers the primary key, Ignore skips the
                    ' row silently, while Passthrough and Error both throw.
                    If missingMap = MissingMappingAction.Ignore Then
                        cancelUpdate = False
                    Else
                        Throw New ApplicationException("Error no valid mapping column found for source primary key " + sourceColName)
                    End If
                End If
            End If

            '/ Only do this if cancel update is not specified
            If cancelUpdate Then

                '/ This actually moves the pointer to the record in ACT
                '/ this returns back the character to us
                If aDataRow.IsNull(insertPKName) _
                    Or IsNothing(aDataRow.Item(insertPKName)) _
                    Or IsDBNull(aDataRow.Item(insertPKName)) Then
                    ' A row without a key value always becomes a new ACT record.
                    moACTobj.Add()
                    isNew = True
                Else
                    sourcePK = aDataRow.Item(insertPKName)
                    moACTobj.[GoTo](sourcePK)
                    ' GoTo leaves the object at EOF when the key is not found, so an unknown
                    ' key also becomes a new record rather than an error.
                    If moACTobj.IsEOF Then
                        moACTobj.Add()
                        isNew = True
                    Else
                        '/ Begin editing the record
                        moACTobj.Edit()
                    End If
                End If

                ' An add or edit failure is only recorded as a column error on the key column;
                ' the column loop still runs.
                If moACTobj.[Error] Then
                    aDataRow.SetColumnError(insertPKName, "Error adding or editing row for load: " & ACTConnection.GetErrorText(moACTobj.LastError))
                End If

                '/ Loop through every item in the array
                For ncol = aDataRow.ItemArray.GetLowerBound(0) To aDataRow.ItemArray.GetUpperBound(0)
                    dataCol = aDataRow.Table.Columns(ncol)
                    dsColName = dataCol.ColumnName
                    cancelUpdate = True
                    If (IsNothing(tableMap) Or tableMap.ColumnMappings.Count = 0) _
                        And missingMap = MissingMappingAction.Passthrough Then
                        '/no need to evaluate mapping info
                        '/ Process the column if it is not the primary key (redundant since the primary key is set immutable)
                        insertPK = False
                        sourceColName = dsColName
                    ElseIf tableMap.ColumnMappings.IndexOfDataSetColumn(dsColName) >= 0 Then
                        sourceColName = tableMap.ColumnMappings.GetByDataSetColumn(dsColName).SourceColumn
                    Else
                        If missingMap = MissingMappingAction.Passthrough Then
                            sourceColName = dsColName
                        ElseIf missingMap = MissingMappingAction.Error Then
                            Throw New ApplicationException("Error mapping dataset column " + dsColName + " to source column")
                        Else
                            cancelUpdate = False
                        End If
                    End If

                    ' The ACT primary key column and the typed dataset key named TableName +
                    ' "_Id" are never copied from the row into ACT.
                    If cancelUpdate _
                        And Not sourceColName = primaryKeyName _
                        And Not sourceColName = aDataRow.Table.TableName + "_Id" Then

                        '/    Make sure the name passed in is valid, null is
                        '/    allowed to pass as well
                        If Not Me.Fields.IsValidColumnName(sourceColName) Then
                            Throw New ApplicationException("Invalid source column value specified")
                        End If

                        '/    If the source column name is null then the column is null in the
                        '/    dataset value
                        iField = Me.Fields.GetACTIdFromDataColumnName(sourceColName)
                        ' A null value clears the field on an existing record. On a new record
                        ' nulls are left unset, except the Public/Private field, which
                        ' defaults to 1 in both ACT and the row, so the row itself is changed
                        ' here.
                        If aDataRow.IsNull(dsColName) _
                            Or IsNothing(aDataRow.Item(dsColName)) Then

                            '/    Only want to change the type field if its a new record,
                            '/    other wise respect the fact that the field is null
                            If isNew Then
                                If sourceColName = "Public/Private" Then
                                    moACTobj.Data(iField) = "1"
                                    aDataRow.Item(dsColName) = "1"
                                End If
                            Else
                                moACTobj.Data(iField) = ""
                            End If
                        Else
                            If IsDBNull(aDataRow.Item(dsColName)) Then
                                strVal = ""
                            Else
                                strVal = aDataRow.Item(dsColName)
                            End If
                            moACTobj.Data(iField, strVal)
                        End If

                        '/    Check for errors
                        If moACTobj.[Error] Then
                            aDataRow.SetColumnError(dsColName, "Error loading column into ACT database: " & ACTConnection.GetErrorText(moACTobj.LastError))
                            Exit For
                        End If
                    ElseIf isNew And cancelUpdate Then
                        ' On a new record a skipped key column gets a fresh id from
                        ' GetUniqueId, stored in both the row and ACT, so a later load of the
                        ' same row finds it through GoTo.
                        strVal = actDb.GetUniqueId
                        aDataRow.Item(dsColName) = strVal
                        moACTobj.Data(Me.Fields.GetACTIdFromDataColumnName(sourceColName)) = strVal
                    End If
                Next

                '/ Need to add the members for group objects
                If moACTobj.Name = "Group" Then
                    ' InsertGroupMembers takes the row as an ACT_GroupRow, so group rows must
                    ' come from the typed group table.
                    Me.InsertGroupMembers(aDataRow, moACTobj)
                End If

                '/ All fields filled in for the row, update back to ACT
                moACTobj.Update()
                If (moACTobj.[Error]) Then
                    aDataRow.RowError = "Error updating row to ACT database: " & ACTConnection.GetErrorText(moACTobj.LastError)
                End If

            End If 'canceled update

        Catch ex
            ' RowError marks the row for callers that check HasErrors; ncol in the message
            ' shows which column the loop had reached.
            aDataRow.RowError = "Error loading row into table: " + ex.Message
            ExceptionHandler.HandleMethodException("Error loading row, column " & CStr(ncol), ex)
            Throw ex
        End Try

    End Sub

    '***************************************************************
    ' OVERVIEW:       Insert members of a group or relationship into act
    ' PARAMS:         A pointer to aDataRow to insert into into, the object that this 
    '                   datarow represents
    ' RETURNS:        N/A
    '***************************************************************
    Public Function InsertGroupMembers(ByVal aDataRow As ACT_Schema.ACT_GroupRow _
                                        , ByRef actGroup As netactole.Group) As Integer
        Dim groupMembers As netactole.Members
        Dim strContact As String
        Dim arContactList As ArrayList
        Dim nInd As Integer
        Dim nIndex As Integer
        Dim bAddedMembers As Boolean
        Dim dataRows() As DataRow
        Dim aChildRow As ACT_Schema.ACT_GroupMembersRow
        Dim ex As Exception
        Dim ex1 As Exception

        ' Membership is replaced, not merged: current ACT members are removed, then every
        ' child row's ContactID is added. The old ids stay in arContactList so they can be
        ' re-added if a later step fails.
        Try

            bAddedMembers = False

            '/ Get current members in act
            arContactList = New ArrayList

            '/ Load contacts into the temp array
            groupMembers = actGroup.Members
            If Not IsNothing(groupMembers) Then
                groupMembers.MoveFirst()
                While Not groupMembers.IsEOF
                    strContact = groupMembers.Data(1)
                    arContactList.Add(strContact)
                    groupMembers.MoveNext()
                End While

                '/ Remove these contacts from the group
                For nIndex = 0 To arContactList.Count - 1
                    ' Ids are collected first and removed afterwards, so the Members cursor is
                    ' not walked while the group changes.
                    actGroup.RemoveContact(arContactList.Item(nIndex))
                Next
            End If

            ' Set only after the removal loop completes; a failure before this point skips the
            ' restore.
            bAddedMembers = True

            ' The relation name must match the typed dataset. No child rows leaves the group
            ' with no members, since an empty array makes the loop run zero times.
            dataRows = aDataRow.GetChildRows("ACT_Group_ACT_GroupMembers")

            For nInd = dataRows.GetLowerBound(0) To dataRows.GetUpperBound(0)
                aChildRow = dataRows(nInd)
                strContact = aChildRow.ContactID

                '/    Add the contact to the act list
                actGroup.AddContact(strContact)
            Next

        Catch ex
            aDataRow.RowError = "Error loading members into group: " + ex.Message
            ' A failure while restoring is rethrown in place of the original error.
            Try
                If bAddedMembers Then
                    For nIndex = 0 To arContactList.Count - 1
                        actGroup.AddContact(arContactList.Item(nIndex))
                    Next
                End If
            Catch ex1
                ExceptionHandler.HandleMethodException("Error reloading members into group", ex1)
                Throw ex1
            End Try

            ExceptionHandler.HandleMethodException("Error loading members into group", ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Adds one ACT_GroupMembers row per current ACT member of the group, linked to groupRow.
    ''' groupRow's table must belong to a DataSet, because the member table is found or added
    ''' there.
    ''' </summary>
    Private Sub FillInMembers(ByRef groupRow As ACT_Schema.ACT_GroupRow)

        Dim Field(2) As Integer
        Dim FieldName(2) As String
        Dim contactID As String
        Dim groupID As String
        Dim groupDataSet As DataSet
        Dim newRow As ACT_Schema.ACT_GroupMembersRow
        Dim groupMembers As netactole.Members
        Dim groupMemTable As ACT_Schema.ACT_GroupMembersDataTable
        Dim ex As Exception

        Try

            groupDataSet = groupRow.Table.DataSet
            '/ Check to see if the table exists already
            If groupDataSet.Tables.Contains("ACT_GroupMembers") Then
                groupMemTable = groupDataSet.Tables("ACT_GroupMembers")
            Else
                ' Created on demand so callers need not add the member table first.
                groupMemTable = New ACT_Schema.ACT_GroupMembersDataTable
                groupDataSet.Tables.Add(groupMemTable)
            End If
            groupMembers = Me.moACTobj.Members
            groupID = Me.moACTobj.Data(ACTFields.GroupFieldIDs.GF_UniqueID)

            ' Members are read only when the group has a unique id and a Members collection;
            ' the RecordCount check keeps MoveFirst off an empty group.
            If Not IsNothing(groupID) And Not IsNothing(groupMembers) Then
                If groupMembers.RecordCount > 0 Then
                    groupMembers.MoveFirst()
                    While Not groupMembers.IsEOF()
                        contactID = groupMembers.Data(1)
                        If Not IsNothing(contactID) Then
                            newRow = groupMemTable.NewRow
                            newRow.ACT_GroupRow = groupRow
                            newRow.ContactID = contactID
                            ' Loaded with AcceptChanges so member rows start Unchanged and are
                            ' not seen as pending inserts.
                            groupMemTable.LoadDataRow(newRow.ItemArray, True)
                        End If
                        groupMembers.MoveNext()
                    End While
                End If
            End If

        Catch ex
            ExceptionHandler.HandleMethodException("Error filling in members", ex)
            Throw ex
        End Try

    End Sub

#End Region

End Class
