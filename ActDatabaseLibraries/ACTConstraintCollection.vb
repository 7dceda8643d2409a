''' <summary>
''' Keeps an ordered list of ACTConstraint objects on top of CollectionBase. Items are added
''' ready-made or built from table, column and keyword strings, removed by position and read back by
''' position; add and remove failures go to the shared exception handler and are rethrown.
''' </summary>
Public Class ACTConstraintCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub Add(ByVal actConstraint As ACTConstraint)
        Try
            Me.List.Add(actConstraint)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error adding act constraint to collection", ex)
            Throw ex
        End Try
    End Sub

    Public Sub Add(ByVal tableName As String, ByVal columnName As String, ByVal constraintKeyword As String)
        Try
            ' If construction fails, the constructor reports it and then the catch below reports
            ' it again.
            Dim newConstraint As New ACTConstraint(tableName, columnName, constraintKeyword)
            Me.List.Add(newConstraint)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error adding act constraint to collection", ex)
            Throw ex
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try

            ' make sure this index exists
            If (index > Count - 1 Or index < 0) Then
                Throw New ApplicationException("Error removing item " & CStr(index) & " from column collection")
            End If
            List.RemoveAt(index)
        Catch ex As Exception
            MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error removing act constraint from collection", ex)
            Throw ex
        End Try
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ACTConstraint
        Get
            ' Has no bounds check of its own; an out-of-range index fails inside the underlying
            ' list.
            Dim actConstraint As ACTConstraint = CType(List(index), ACTConstraint)
            Return actConstraint
        End Get
    End Property

End Class
