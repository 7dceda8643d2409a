' A typed list of table-name strings built on CollectionBase. Failures in adding or removing are
' passed to HandleMethodException and then rethrown, and the indexer casts each stored item back
' to String.
Option Strict On
Imports System
Imports MetaDataExceptionManagement.ExceptionHandler

Public Class ACTTableNameCollection
    Inherits System.Collections.CollectionBase
    Public Sub Add(ByVal tableName As String)
        Try
            List.Add(tableName)
        Catch exc As Exception
            HandleMethodException("Error adding table name to collection", exc)
            Throw (exc)
        End Try

    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' Only indexes from 0 to Count - 1 are accepted. With 3 names, index 3 or -1 raises
            ' the error below before RemoveAt is reached.
            If index > Count - 1 Or index < 0 Then
                Throw (New System.ApplicationException("Error removing item " & CStr(index) & " from child table collection"))
            End If
            List.RemoveAt(index)
        Catch exc As Exception
            HandleMethodException("Error removing table name from collection", exc)
            Throw (exc)
        End Try

    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return CStr(List.Item(index))
        End Get
    End Property
End Class
