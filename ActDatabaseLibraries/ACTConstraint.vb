''' <summary>
''' Holds one column constraint: an ACTColumn built from table and column names, plus a constraint
''' keyword. Every overload ends in the three-argument constructor, which reports any failure to the
''' shared exception handler and rethrows it.
''' </summary>
Public Class ACTConstraint

    Public Column As ACTColumn
    Public Constraint As String

    Public Sub New(ByVal columnName As String, ByVal constraintKeyword As String)
        ' Passes an empty table name, so the constraint names only the column.
        Me.New("", columnName, constraintKeyword)
    End Sub

    Public Sub New(ByVal tableName As String, ByVal columnName As String, ByVal constraintKeyword As String)
        Try
            Column = New ACTColumn(tableName, columnName)
            Constraint = constraintKeyword
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating new ACT Constraint", ex)
            Throw ex
        End Try
    End Sub

    Public Sub New(ByVal actColumn As ACTColumn, ByVal constraintKeyword As String)
        ' A Nothing column fails here, before the constructor body runs.
        Me.New(actColumn.TableName, actColumn.ColumnName, constraintKeyword)
    End Sub

End Class
