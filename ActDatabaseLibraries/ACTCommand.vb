' Describes a query as plain data: a command holds the columns to select, a primary table, child
' tables, constraints and a flag for whether all constraints must hold. Its columns are kept in a
' typed list of table and column name pairs. Every collection and column member wraps its work the
' same way: it reports the error through ExceptionHandler.HandleMethodException with a message,
' then rethrows it so the caller still sees the failure.
Imports MetaDataExceptionManagement

Public Class ACTCommand

    Public SelectColumns As ACTColumnCollection
    Public PrimaryTable As String
    Public ChildTables As ACTTableNameCollection
    Public Constraints As ACTConstraintCollection

    Public MustContainAllConstraints As Boolean

End Class

Public Class ACTColumnCollection
    Inherits CollectionBase

    Public Sub New()

        MyBase.New()

    End Sub

    Public Sub Add(ByVal actColumn As ACTColumn)

        Try

            List.Add(actColumn)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error adding column to list", ex)
            Throw ex

        End Try

    End Sub

    Public Sub Add(ByVal tableName As String, ByVal columnName As String)

        Try

            Dim newColumn As New ACTColumn(tableName, columnName)
            List.Add(newColumn)

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error adding column to list", ex)
            Throw ex

        End Try

    End Sub

    Public Sub Remove(ByVal index As Integer)

        Try

            ' Rejects indexes outside 0 to Count - 1 before touching the list; with three items,
            ' index 3 fails because 3 > 2. The thrown exception is caught just below, so it is
            ' reported and rethrown like any other failure.
            If index > Count - 1 Or index < 0 Then
                Throw New ApplicationException("Error removing item " & CStr(index) & " from column collection")
            Else
                List.RemoveAt(index)
            End If

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error removing item from list", ex)
            Throw ex

        End Try

    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ACTColumn

        Get

            Try

                ' The untyped list entry is cast back to ACTColumn, which holds because both Add
                ' overloads here store only ACTColumn instances. An out-of-range index fails in
                ' the underlying list and is reported before the rethrow.
                Item = CType(List.Item(index), ACTColumn)

            Catch ex As Exception

                Call ExceptionHandler.HandleMethodException("Error adding retrieving item from list", ex)
                Throw ex

            End Try

        End Get

    End Property

End Class

Public Class ACTColumn

    Public TableName As String
    Public ColumnName As String

    ''' <summary>
    ''' Leaves TableName as Nothing, so a column built this way carries only its column name.
    ''' </summary>
    Public Sub New(ByVal actColumnName As String)

        Try

            ColumnName = actColumnName

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error creating new act column", ex)
            Throw ex

        End Try

    End Sub

    Public Sub New(ByVal actTableName As String, ByVal actColumnName As String)

        Try

            TableName = actTableName
            ColumnName = actColumnName

        Catch ex As Exception

            Call ExceptionHandler.HandleMethodException("Error creating new act column", ex)
            Throw ex

        End Try

    End Sub

End Class
