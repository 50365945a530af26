' Maintains stored procedures the application relies on. It installs or updates a bulk-insert
' procedure directly in the system database, and it registers named procedure definitions with
' their parameters through the business layer. An existence check decides whether the bulk-insert
' script creates or alters its procedure. ExecuteDefaultProcedure works from the record that
' GetOrCreateDefaultProcedure stores under the same name.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports System.Text

Namespace DataLayer

    Public Class CLS_DefaultProceduresDAL

        ''' <summary>
        ''' Set from the system connection string in the constructor and used by the existence check
        ''' and the bulk-insert script.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ConnectionString = CONFIG.SystemConnectionString
        End Sub
        ''' <summary>
        ''' Runs the embedded bulk-insert script. When the procedure already exists, every CREATE
        ''' PROCEDURE becomes ALTER PROCEDURE so the script does not fail on an existing object.
        ''' </summary>
        Public Sub VerifyBulkUploadProcedure()
            Dim query = My.Resources.SP_BulkInsertToTables

            If IsStoredProcedureExists("SP_BULKINSERTTOTABLES") Then
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
            End If

            SqlHelper.ExecuteNonQuery(query, ConnectionString)
        End Sub
        ''' <summary>
        ''' Looks up the name in sysobjects; the batch returns 1 or 0, which converts to True or
        ''' False. Apostrophes are doubled so the name stays inside its SQL literal.
        ''' </summary>
        Private Function IsStoredProcedureExists(ByVal storeProcedureName As String) As Boolean
            Try
                Dim validationQuery As New StringBuilder()
                validationQuery.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(storeProcedureName, "'", "''") & "') BEGIN")
                validationQuery.AppendLine("SELECT 1")
                validationQuery.AppendLine("END")
                validationQuery.AppendLine("ELSE BEGIN")
                validationQuery.AppendLine("SELECT 0")
                validationQuery.AppendLine("END")
                Return Convert.ToBoolean(SqlHelper.ExecuteScalar(validationQuery.ToString(), ConnectionString))
            Catch ex As Exception
                Throw New Exception(String.Format("IsStoredProcedureExists: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Creates or updates the procedure record named procedureName and takes Save's return
        ''' value as its id, then attaches each parameter to that id. The description is the query
        ''' version in parentheses followed by the optional description, trimmed.
        ''' </summary>
        Public Function GetOrCreateDefaultProcedure(ByVal procedureName As String,
                                                    ByVal procedureQuery As String,
                                                    ByVal parameters As List(Of CLS_ProgramParametersInfo),
                                                    Optional ByVal procedureDescription As String = Nothing) As Integer
            Try
                Dim newId As Integer = 0
                Dim ProceduresDbBal As New CLS_ProceduresDbBAL
                Dim dbVerInfo As CLS_ProceduresDbInfo = ProceduresDbBal.GetEntityObjectsByName(procedureName)
                Dim paramsBal As New CLS_ProgramParametersBAL

                If dbVerInfo Is Nothing Then dbVerInfo = New CLS_ProceduresDbInfo
                dbVerInfo.Code = procedureName
                dbVerInfo.Name = procedureName
                dbVerInfo.Description = String.Format("({0}) {1}", New CLS_ReportsDAL().GetQueryVersion(procedureQuery), procedureDescription).Trim
                dbVerInfo.StoredProcedure = procedureQuery
                newId = ProceduresDbBal.Save(dbVerInfo)
                If parameters IsNot Nothing Then
                    For Each param In parameters
                        Dim paramId As Integer = 0
                        ' A stored parameter with the same name under this procedure lends its id
                        ' so Save targets it; otherwise the id stays 0. The caller's parameter
                        ' object is then saved after its Id and ProcedureId are overwritten.
                        Dim paramInfo As CLS_ProgramParametersInfo = paramsBal.GetEntityObjects(param.Name, newId)
                        If paramInfo Is Nothing Then paramInfo = New CLS_ProgramParametersInfo
                        If paramInfo IsNot Nothing Then paramId = paramInfo.Id
                        paramInfo = param
                        paramInfo.Id = paramId
                        paramInfo.ProcedureId = newId
                        paramsBal.Save(paramInfo)
                    Next
                End If

                Return newId
            Catch ex As Exception
                Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message, Environment.NewLine))
            End Try
        End Function
        ''' <summary>
        ''' Loads the stored definition by name and returns the Boolean from
        ''' UpdateBaseStoredProcedure.
        ''' </summary>
        Public Function ExecuteDefaultProcedure(ByVal procedureName As String) As Boolean
            Try
                Dim ProceduresDbBal As New CLS_ProceduresDbBAL
                Dim dbVerInfo As CLS_ProceduresDbInfo = ProceduresDbBal.GetEntityObjects(procedureName)
                Return ProceduresDbBal.UpdateBaseStoredProcedure(dbVerInfo)
            Catch ex As Exception
                Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message, Environment.NewLine))
            End Try
        End Function

    End Class

End Namespace
