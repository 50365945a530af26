Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient

Namespace Clases
''' <summary>
''' Holds one connection and one transaction per database so the three can be finished together
''' through CloseWithCommit or CloseWithRollBack.
''' </summary>
Public Class CLS_CHKConnections

#Region "Propiedades"

    Public Property ConnectionEbook As SqlConnection
    Public Property TransactionEbook As SqlTransaction
    Public Property ConnectionEstuder As SqlConnection
    Public Property TransactionEstuder As SqlTransaction
    Public Property ConnectionPassword As SqlConnection
    Public Property TransactionPassword As SqlTransaction
    ''' <summary>Connection strings of the three databases; empty ones are taken from the configuration (CONFIG).</summary>
    Public Property SystemConnectionString As String
    Public Property EstuderConnectionString As String
    Public Property PassConnectionString As String
#End Region

    Public Sub StartConnectionsAndTransactions()
        Try
            ConnectionEbook = New SqlConnection(If(String.IsNullOrEmpty(SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, SystemConnectionString))
            ConnectionEbook.Open()
            ConnectionEstuder = New SqlConnection(If(String.IsNullOrEmpty(EstuderConnectionString), [GLOBAL].CONFIG.EstuderConnectionString, EstuderConnectionString))
            ConnectionEstuder.Open()
            ConnectionPassword = New SqlConnection(If(String.IsNullOrEmpty(PassConnectionString), [GLOBAL].CONFIG.PassConnectionString, PassConnectionString))
            ConnectionPassword.Open()
            ' All three connections are opened before any transaction begins. Each transaction
            ' belongs to its own connection and must be passed with commands against that
            ' database.
            TransactionEbook = ConnectionEbook.BeginTransaction(IsolationLevel.ReadCommitted)
            TransactionEstuder = ConnectionEstuder.BeginTransaction(IsolationLevel.ReadCommitted)
            TransactionPassword = ConnectionPassword.BeginTransaction(IsolationLevel.ReadCommitted)
        Catch ex As Exception
            CloseConnections()
            Throw New Exception(String.Format("ERROR.StartConnectionAndTransaction : {0}", ex.Message))
        End Try
    End Sub

    Private Sub CloseConnections()
        If ConnectionEbook IsNot Nothing Then ConnectionEbook.Dispose()
        If ConnectionEstuder IsNot Nothing Then ConnectionEstuder.Dispose()
        If ConnectionPassword IsNot Nothing Then ConnectionPassword.Dispose()
    End Sub

    Public Sub CloseWithCommit()
        Try
            ' The commits are separate, not one distributed transaction. If a later commit throws,
            ' the earlier ones are already permanent and the remaining commits are skipped. The
            ' Finally block closes the connections, which ends any open transaction, and clears
            ' SqlHelper.CHKConnections, whether or not an exception occurs.
            TransactionEbook.Commit()
            TransactionEstuder.Commit()
            TransactionPassword.Commit()
        Catch ex As Exception
            Throw New Exception(String.Format("ERROR.CloseWithCommit : {0}", ex.Message))
        Finally
            CloseConnections()
            SqlHelper.CHKConnections = Nothing
        End Try
    End Sub

    Public Sub CloseWithRollBack()
        Try
            ' The same order as the commits applies. A failing rollback skips the remaining
            ' rollbacks; their transactions end when the Finally block closes the connections.
            TransactionEbook.Rollback()
            TransactionEstuder.Rollback()
            TransactionPassword.Rollback()
        Catch ex As Exception
            Throw New Exception(String.Format("ERROR.CloseWithRollBack : {0}", ex.Message))
        Finally
            CloseConnections()
            SqlHelper.CHKConnections = Nothing
        End Try
    End Sub

End Class
End Namespace
