Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>
    ''' The risks of the risk centre (book Risks), each known by its key. Saving may join a
    ''' transaction the caller holds.
    ''' </summary>
    Public Class CLS_Risks_DAL
        Inherits CLS_BookDAL(Of CLS_Risks_Info)

        Public Const RisksBookName As String = "Risks"

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return RisksBookName
            End Get
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_Risks_Info
            Return GetById(Id)
        End Function

        Public Function GetEntityObjectByName(ByVal RiskName As String) As CLS_Risks_Info
            Return Record(Column("Name") & " = @p0", RiskName)
        End Function

        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_Risks_Info
            Return FromRow(Row)
        End Function

        ''' <summary>The number of the risk with this key (0 when none).</summary>
        Public Function GetId(ByVal Key As String) As Integer
            Dim Risk As CLS_Risks_Info = Record(Column("Key") & " = @p0", Key)
            Return If(Risk Is Nothing, 0, Risk.Id)
        End Function

        Public Function GetAllRisks() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 ORDER BY [{2}]", Table(), Functions.StatusField, Functions.DocumentNumberField))
        End Function

        Public Function GetAllRisksByLevel(ByVal RiskLevel As CLS_Risks_Info.eRiskLevel) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 AND {2} = @p0 ORDER BY [{3}]", Table(), Functions.StatusField, Column("RiskLevel"), Functions.DocumentNumberField), CInt(RiskLevel))
        End Function

        Public Function Insert(ByVal EntityObject As CLS_Risks_Info) As Integer
            Return InsertRecord(EntityObject)
        End Function

        Public Function Update(ByVal EntityObject As CLS_Risks_Info) As Integer
            Return UpdateRecord(EntityObject)
        End Function

        Public Function Delete(ByVal RiskKey As String) As Boolean
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE {1} = @p0", Table(), Column("Key")), RiskKey) > 0
        End Function

        ''' <summary>The risk's columns other than its number, in a fixed order.</summary>
        Private Shared ReadOnly Fields As String() = {"Key", "Name", "Description", "RiskLevel", "ModuleName", "Category", "IdProcess", "AlertRule", "Url", "Notify"}

        Private Function Run(ByVal Transact As CLS_SqlCommandWithTransaction, ByVal Sql As String, ByVal Values As Object()) As Object
            Using Command As New SqlCommand(Sql, Transact.Connection, Transact.Transaction)
                For i As Integer = 0 To Values.Length - 1
                    Command.Parameters.AddWithValue("@p" & i.ToString(), If(Values(i), DBNull.Value))
                Next
                Return Command.ExecuteScalar()
            End Using
        End Function

        Private Shared Function RiskValues(ByVal Risk As CLS_Risks_Info) As Object()
            With Risk
                Return {.Key, .Name, .Description, CInt(.RiskLevel), .ModuleName, .Category, .IdProcess, .AlertRule, .Url, .Notify}
            End With
        End Function

        ''' <summary>Stores the risk inside the caller's transaction; returns its number.</summary>
        Public Function Insert(ByVal EntityObject As CLS_Risks_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
            Dim Name As String = Table()
            Dim Number As Integer = Convert.ToInt32(Run(Transact, String.Format("SELECT COALESCE(MAX([{1}]), 0) + 1 FROM [{0}]", Name, Functions.DocumentNumberField), {}))
            Dim Values As New List(Of Object) From {Number, Number, Number, 0}
            Values.AddRange(RiskValues(EntityObject))
            Run(Transact, String.Format("INSERT INTO [{0}] ([{1}], [{2}], [{3}], [{4}], {5}) VALUES ({6})", Name, Functions.DocumentNumberField, Functions.DocumentKeyField, Functions.DataIdField, Functions.StatusField,
                                        String.Join(", ", Fields.Select(Function(f) Column(f))), String.Join(", ", Enumerable.Range(0, Values.Count).Select(Function(i) "@p" & i.ToString()))), Values.ToArray())
            EntityObject.Id = Number
            Return Number
        End Function

        Public Function Update(ByVal EntityObject As CLS_Risks_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
            Dim Values As New List(Of Object)(RiskValues(EntityObject)) From {EntityObject.Id}
            Dim Sets As String = String.Join(", ", Enumerable.Range(0, Fields.Length).Select(Function(i) String.Format("{0} = @p{1}", Column(Fields(i)), i)))
            Run(Transact, String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @p{3}", Table(), Sets, Functions.DocumentNumberField, Fields.Length), Values.ToArray())
            Return 1
        End Function

        Public Function Delete(ByVal Key As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Boolean
            Run(Transact, String.Format("DELETE FROM [{0}] WHERE {1} = @p0", Table(), Column("Key")), {Key})
            Return True
        End Function
    End Class
End Namespace
