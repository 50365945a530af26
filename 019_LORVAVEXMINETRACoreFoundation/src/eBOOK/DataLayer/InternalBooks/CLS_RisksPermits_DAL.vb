Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>
    ''' Who may see each risk: users, positions or groups (book RisksPermits). Each call may join a
    ''' transaction the caller holds.
    ''' </summary>
    Public Class CLS_RisksPermits_DAL
        Inherits CLS_BookDAL(Of CLS_RisksPermits_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "RisksPermits"
            End Get
        End Property

        Private Shared ReadOnly Fields As String() = {"RiskKey", "EntityCode", "PermitType", "EntityName"}

        ''' <summary>Runs the statement on the caller's transaction, or on its own connection when there is none.</summary>
        Private Function Run(ByVal Transact As CLS_SqlCommandWithTransaction, ByVal Sql As String, ByVal ParamArray Values As Object()) As Object
            If Transact Is Nothing Then Return GetValue(ConnectionString, Sql, Values)
            Using Command As New SqlCommand(Sql, Transact.Connection, Transact.Transaction)
                For i As Integer = 0 To Values.Length - 1
                    Command.Parameters.AddWithValue("@p" & i.ToString(), If(Values(i), DBNull.Value))
                Next
                Return Command.ExecuteScalar()
            End Using
        End Function

        ''' <summary>The permits of the risk (every column, NUM_DOC among them).</summary>
        Public Function GetPermits(ByVal RiskKey As String, ByVal Transact As CLS_SqlCommandWithTransaction) As DataTable
            Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE {1} = @p0", Table(), Column("RiskKey"))
            If Transact Is Nothing Then Return GetTable(ConnectionString, Sql, RiskKey)
            Using Command As New SqlCommand(Sql, Transact.Connection, Transact.Transaction), Adapter As New SqlDataAdapter(Command)
                Command.Parameters.AddWithValue("@p0", RiskKey)
                Dim Result As New DataTable
                Adapter.Fill(Result)
                Return Result
            End Using
        End Function

        ''' <summary>Stores a new permit (Id 0) or writes over it; returns its number.</summary>
        Public Function Save(ByVal Permit As CLS_RisksPermits_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
            Dim Values As New List(Of Object) From {Permit.RiskKey, Permit.EntityCode, CInt(Permit.PermitType), Permit.EntityName}
            If Permit.Id = 0 Then
                Dim Number As Integer = Convert.ToInt32(Run(Transact, String.Format("SELECT COALESCE(MAX([{1}]), 0) + 1 FROM [{0}]", Table(), Functions.DocumentNumberField)))
                Values.InsertRange(0, {Number, Number, Number, 0})
                Run(Transact, String.Format("INSERT INTO [{0}] ([{1}], [{2}], [{3}], [{4}], {5}) VALUES ({6})", Table(), Functions.DocumentNumberField, Functions.DocumentKeyField, Functions.DataIdField, Functions.StatusField,
                                            String.Join(", ", Fields.Select(Function(f) Column(f))), String.Join(", ", Enumerable.Range(0, Values.Count).Select(Function(i) "@p" & i.ToString()))), Values.ToArray())
                Permit.Id = Number
            Else
                Values.Add(Permit.Id)
                Run(Transact, String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @p{3}", Table(),
                                            String.Join(", ", Enumerable.Range(0, Fields.Length).Select(Function(i) String.Format("{0} = @p{1}", Column(Fields(i)), i))), Functions.DocumentNumberField, Fields.Length), Values.ToArray())
            End If
            Return Permit.Id
        End Function

        Public Function Delete(ByVal NumDoc As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Boolean
            Run(Transact, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", Table(), Functions.DocumentNumberField), CInt(NumDoc))
            Return True
        End Function
    End Class
End Namespace
