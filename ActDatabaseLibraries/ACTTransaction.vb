' Maps IDbTransaction onto the ACT database's batch-update calls on the connection's actDb object.
' The constructor begins a batch, first locking the database unless the isolation level is
' ReadUncommitted or Chaos. Commit ends the batch and releases the lock under the same test.
' Dispose commits any unfinished batch, and Rollback always throws.
Option Strict On

Imports System
Imports System.Data
Imports MetaDataExceptionManagement.ExceptionHandler
Public Class ACTTransaction
    Implements IDbTransaction
    Private connect As ACTConnection
    Private isoLevel As IsolationLevel
    ''' <summary>
    ''' Set once EndBatchUpdate succeeds, so Dispose does not end the batch a second time.
    ''' </summary>
    Private lbFinishedTransaction As Boolean
    Public ReadOnly Property Connection() As IDbConnection Implements IDbTransaction.Connection
        Get
            Return (connect)
        End Get
    End Property
    Public ReadOnly Property IsolationLevel() As System.Data.IsolationLevel Implements IDbTransaction.IsolationLevel
        Get
            Return isoLevel
        End Get
    End Property
    Public Sub Commit() Implements IDbTransaction.Commit
        Try
            If Not connect.actDb.EndBatchUpdate Then
                Throw (New ApplicationException("Error commiting batch transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
            End If
            ' This flag is set before unlocking, so a failed Unlock still leaves the batch marked
            ' finished and Dispose will not retry the commit.
            lbFinishedTransaction = True
            ' Mirrors the constructor's branch, so Unlock is called only when the constructor took
            ' the lock.
            If Not (isoLevel = IsolationLevel.ReadUncommitted Or isoLevel = IsolationLevel.Chaos) Then
                If Not connect.actDb.Unlock Then
                    Throw (New ApplicationException("Error unlocking database transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
                End If
            End If
        Catch exc As Exception
            HandleMethodException("Error updating records: " & ACTConnection.GetErrorText(connect.actDb.LastError), exc)
            Throw (exc)
        End Try

    End Sub
    Public Sub Dispose() Implements IDbTransaction.Dispose
        ' Disposing without an explicit Commit still ends the batch, so pending updates are kept
        ' rather than discarded.
        If Not (lbFinishedTransaction) Then
            Commit()
        End If
    End Sub
    Public Sub Rollback() Implements IDbTransaction.Rollback
        Throw (New ApplicationException("ACT does not support rolling back transactions"))
    End Sub

    ''' <summary>
    ''' Cast to Short for BeginBatchUpdate to choose between an unlocked and a locked batch.
    ''' </summary>
    Private Enum BatchLockEnum
        Unlocked = 0
        Locked = 1
    End Enum

    Public Sub New(ByVal connection As ACTConnection)
        ' Nothing converts to 0 for this enum, which is neither ReadUncommitted nor Chaos, so this
        ' constructor takes the locked branch.
        Me.New(connection, Nothing)
    End Sub
    Public Sub New(ByVal connection As ACTConnection, ByVal isolation As IsolationLevel)
        If IsNothing(connection) Then
            Throw (New ArgumentNullException("Null connection object is not allowed"))
        End If
        If IsNothing(isolation) Then
            isolation = IsolationLevel.Unspecified
        End If
        ' Records whether Lock succeeded, so the Catch block releases only a lock this constructor
        ' actually took.
        Dim lbLocked As Boolean = False
        Try
            connect = connection
            isoLevel = isolation
            lbFinishedTransaction = False
            'lock database if isolation is greater than ReadUncommitted
            If isoLevel = IsolationLevel.ReadUncommitted Or isoLevel = IsolationLevel.Chaos Then
                If Not connect.actDb.BeginBatchUpdate(CShort(BatchLockEnum.Unlocked)) Then
                    Throw (New ApplicationException("Error beginning update transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
                End If
            Else
                If Not connect.actDb.Lock Then
                    Throw (New ApplicationException("Error locking database for transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
                End If
                lbLocked = True
                ' Lock returning True is checked again against IsLocked before the locked batch
                ' begins.
                If Not connect.actDb.IsLocked Then
                    Throw (New ApplicationException("Error beginning locked transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
                End If
                If Not connect.actDb.BeginBatchUpdate(CShort(BatchLockEnum.Locked)) Then
                    Throw (New ApplicationException("Error beginning locked update transaction: " & ACTConnection.GetErrorText(connect.actDb.LastError)))
                End If
            End If
        Catch exc As Exception
            HandleMethodException("Error beginning transaction", exc)
            ' Without this Unlock, a failure in IsLocked or BeginBatchUpdate would leave the
            ' database locked with no transaction object to release it.
            If lbLocked Then
                connect.actDb.Unlock()
            End If
            Throw (exc)
        End Try
    End Sub
End Class
