Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' The reports (table CONF_REPORTES of the book database): each runs its SQL through the
    ''' procedure usp_RPT_Name made from it, whose parameters are the report's questions.
    ''' </summary>
    Public Class CLS_Conf_ReportesDAL
        Public Const TableName As String = "CONF_REPORTES"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Function GetReport(ByVal ReportId As Integer) As CLS_ReportInfo
            Return FirstOrNothing(Of CLS_ReportInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ReportInfo.FieldsNames.Id), ReportId))
        End Function

        Public Function GetReport(ByVal ReportName As String) As CLS_ReportInfo
            Return FirstOrNothing(Of CLS_ReportInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ReportInfo.FieldsNames.Name), ReportName))
        End Function

        Public Function GetId(ByVal ReportName As String) As Integer
            Dim Report As CLS_ReportInfo = GetReport(ReportName)
            Return If(Report Is Nothing, 0, Report.Id)
        End Function

        Public Function Insert(ByVal ReportInfo As CLS_ReportInfo) As Integer
            ReportInfo.Id = InsertEntity(ConnectionString, TableName, ReportInfo, "Id")
            Return ReportInfo.Id
        End Function

        Public Function Update(ByVal ReportInfo As CLS_ReportInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, ReportInfo, "Id")
        End Function

        Public Function Delete(ByVal ReportId As Integer) As Integer
            ClearQuestions(New CLS_ReportInfo With {.Id = ReportId})
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ReportInfo.FieldsNames.Id), ReportId)
        End Function

        ''' <summary>Marks the report inactive.</summary>
        Public Function DeleteLogic(ByVal ReportId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = 0 WHERE [{2}] = @p0", TableName, CLS_ReportInfo.FieldsNames.IsActive, CLS_ReportInfo.FieldsNames.Id), ReportId)
        End Function

        Public Function ClearQuestions(ByVal ReportInfo As CLS_ReportInfo) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", CLS_ReportQuestionDAL.TableName, CLS_ReportQuestionInfo.FieldsNames.ReportId), ReportInfo.Id)
        End Function

        Public Function HasQuestion(ByVal Id As Integer) As Boolean
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [{1}] = @p0", CLS_ReportQuestionDAL.TableName, CLS_ReportQuestionInfo.FieldsNames.ReportId), Id)) > 0
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [{1}] AS [Id], [{2}] AS [Nombre], [Description] FROM [{0}] WHERE [{3}] = 1 ORDER BY [{2}]",
                                                            TableName, CLS_ReportInfo.FieldsNames.Id, CLS_ReportInfo.FieldsNames.Name, CLS_ReportInfo.FieldsNames.IsActive))
        End Function

        Public Function FindBy(ByVal ReportInfo As CLS_ReportInfo) As List(Of CLS_ReportInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, ReportInfo)
        End Function

        Public Function SimpleHelp_findBy(ByVal ReportInfo As CLS_ReportInfo) As CLS_ReportInfo()
            Return FindBy(ReportInfo).ToArray()
        End Function

        ''' <summary>Creates the procedure that runs the report's query; returns its name.</summary>
        Public Function CreateStoredProcedure(ByVal ReportName As String, ByVal ReportQuery As String) As String
            Dim Procedure As String = eBook.BusinessLayer.CLS_ReportBAL.SPBaseName & ReportName
            Dim Questions As DataTable = GetTable(ConnectionString, String.Format("SELECT [{1}], [{2}] FROM [{0}] WHERE [{3}] = @p0 ORDER BY [{4}]", CLS_ReportQuestionDAL.TableName,
                                                  CLS_ReportQuestionInfo.FieldsNames.FilterNAme, CLS_ReportQuestionInfo.FieldsNames.FieldType, CLS_ReportQuestionInfo.FieldsNames.ReportId, CLS_ReportQuestionInfo.FieldsNames.Id), GetId(ReportName))
            Dim Parameters = Questions.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r(0)) AndAlso r(0).ToString.Trim.StartsWith("@")).
                Select(Function(r) Tuple.Create(r(0).ToString.Trim, r(1).ToString, False))
            Execute(ConnectionString, String.Format("IF OBJECT_ID('{0}') IS NOT NULL DROP PROCEDURE [{1}]", Procedure.Replace("'", "''"), Procedure))
            Execute(ConnectionString, ProcedureDefinition(Procedure, Parameters, ReportQuery))
            Return Procedure
        End Function

        ''' <summary>Creates again the report's procedure from its SQL statement.</summary>
        Public Function UpdateBaseStoredProcedure(ByVal ReportInfo As CLS_ReportInfo) As Boolean
            If String.IsNullOrWhiteSpace(ReportInfo.SQLStatement) Then Return False
            ReportInfo.StoredProcedure = CreateStoredProcedure(ReportInfo.Name, ReportInfo.SQLStatement)
            Update(ReportInfo)
            Return True
        End Function

        ''' <summary>
        ''' Puts the help tables of number, date/text and key fields into the data set, related to
        ''' its first table by the help Id.
        ''' </summary>
        Public Function LoadRelationships(ByVal dsTabEst As DataSet, ByVal dtTabEstNum As DataTable, ByVal dtTabEstDat As DataTable, ByVal dtTabEstCve As DataTable) As DataSet
            Dim Parent As DataTable = dsTabEst.Tables(0)
            For Each Child As DataTable In {dtTabEstNum, dtTabEstDat, dtTabEstCve}
                If Child Is Nothing OrElse Not Child.Columns.Contains("Id") OrElse Not Parent.Columns.Contains("Id") Then Continue For
                Dim Copy As DataTable = Child.Copy()
                Copy.TableName = String.Format("{0}_{1}", Parent.TableName, dsTabEst.Tables.Count)
                dsTabEst.Tables.Add(Copy)
                dsTabEst.Relations.Add(Copy.TableName, Parent.Columns("Id"), Copy.Columns("Id"), False)
            Next
            Return dsTabEst
        End Function

        ''' <summary>Removes the files kept for the report (Crystal, DevExpress and published Excel).</summary>
        Public Function CleanReportFileAttach(ByVal IdReport As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [IdSec] = @p0 AND [ProgramSec] IN ('SrcRpt', 'SrcDxRpt', 'SrcXLSPublish')", CLS_FileAttach.TableName), IdReport)
        End Function
    End Class
End Namespace
