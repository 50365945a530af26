' Opens a SQL Server connection as soon as it is constructed and starts a read-committed
' transaction on it. ExecuteDatable, ExecuteScalar and ExecuteNonQuery hand the current
' Transaction to SqlHelper, so their statements join that one unit of work. The caller ends the
' work with CommitTransaction or RollBackTransaction. Both then close and dispose the connection
' in a Finally block, even when the commit or rollback throws. Dispose releases the transaction
' and connection if neither was called, and the disposed flag makes any later call do nothing.
Imports System.Data.SqlClient

Namespace DataAccess

Public Class CLS_SqlCommandWithTransaction
    Implements IDisposable

#Region "Properties"

    Public Property Connection As SqlConnection
    Public Property Transaction As SqlTransaction

#End Region 'Properties

#Region "Functions/Subs"


    Private disposed As Boolean = False

    Sub New(ConnectionString As String)
        Me.Initialize(ConnectionString)
    End Sub


    ''' <summary>
    ''' A failure to open the connection or begin the transaction is printed to the console and
    ''' rethrown as a plain Exception that carries only the message text. The original exception
    ''' type and stack trace therefore do not reach the constructor's caller.
    ''' </summary>
    Private Sub Initialize(ConnectionString As String)
        Try
            Me.Connection = New SqlConnection(ConnectionString)
            Me.Connection.Open()

            Me.Transaction = Me.Connection.BeginTransaction(IsolationLevel.ReadCommitted)
        Catch ex As Exception
            Dim sz As String = String.Format("Erro: {0}", ex.Message)
            Console.WriteLine(sz)
            Throw New Exception(sz)
        End Try

    End Sub

    Public Function ExecuteDatable(ByVal SelectStatement As String) As DataTable
        Return SqlHelper.ExecuteDatatable(SelectStatement, Transaction)
    End Function

    Public Function ExecuteScalar(ByVal SqlStatement As String) As Object
        Return SqlHelper.ExecuteScalar(SqlStatement, Me.Connection, Transaction)
    End Function

    Public Function ExecuteNonQuery(ByVal SqlStatement As String) As Integer
        Return SqlHelper.ExecuteNonQuery(SqlStatement, Me.Connection, Transaction, 0)
    End Function

    Public Sub CommitTransaction()
        Try
            If Not (Me.Transaction Is Nothing) Then
                Me.Transaction.Commit()
                Me.Transaction.Dispose()
            End If
        Catch ex As Exception
            Dim sz As String = String.Format("Erro: {0}", ex.Message)
            Console.WriteLine(sz)
            Throw New Exception(sz)
        Finally
            ' This runs whether Commit succeeded or threw, so the connection is shut after either
            ' outcome.
            Me.CommitAndClose()
        End Try
    End Sub

    Public Sub RollBackTransaction()
        Try
            If Not (Me.Transaction Is Nothing) Then
                Me.Transaction.Rollback()
                Me.Transaction.Dispose()
            End If
        Catch ex As Exception
            Dim sz As String = String.Format("Erro: {0}", ex.Message)
            Console.WriteLine(sz)
            Throw New Exception(sz)
        Finally
            Me.CommitAndClose()
        End Try
    End Sub

    ''' <summary>
    ''' Closes and disposes the connection only when it is still open. A connection that is already
    ''' closed is left for Dispose, which disposes it regardless of state.
    ''' </summary>
    Private Sub CommitAndClose()
        If Not (Me.Connection Is Nothing) Then
            If Me.Connection.State = ConnectionState.Open Then
                Me.Connection.Close()
                Me.Connection.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The transaction is disposed only when disposing is True. The connection is closed if it is
    ''' open and is then always disposed.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Tratar recursos geridos, 
                If Not Me.Transaction Is Nothing Then
                    Me.Transaction.Dispose()
                End If
            End If

            If Not Me.Connection Is Nothing Then
                If Me.Connection.State = ConnectionState.Open Then
                    Me.Connection.Close()
                End If
            End If

            If Not Me.Connection Is Nothing Then
                Me.Connection.Dispose()
            End If
        End If
        Me.disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region 'Functions/Subs

End Class

End Namespace
