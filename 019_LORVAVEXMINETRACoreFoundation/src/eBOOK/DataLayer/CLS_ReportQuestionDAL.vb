Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>The questions (filters) a report asks before it runs (table REPORT_QUESTIONS).</summary>
    Public Class CLS_ReportQuestionDAL
        Public Const TableName As String = "REPORT_QUESTIONS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Function Insert(ByVal Question As CLS_ReportQuestionInfo) As Integer
            Question.Id = InsertEntity(ConnectionString, TableName, Question, "Id")
            Return Question.Id
        End Function

        Public Function Delete(ByVal QuestionId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ReportQuestionInfo.FieldsNames.Id), QuestionId)
        End Function

        Public Function FindBy(ByVal Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Variable)
        End Function

        Public Function GetVariable(ByVal Id As Integer) As CLS_ReportQuestionInfo
            Return FirstOrNothing(Of CLS_ReportQuestionInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ReportQuestionInfo.FieldsNames.Id), Id))
        End Function

        Public Function GetSimpleHelpQuestionTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [{1}] AS [Id], [{2}] AS [Variable], [{3}] AS [Reporte] FROM [{0}] ORDER BY [{3}], [{1}]",
                                                            TableName, CLS_ReportQuestionInfo.FieldsNames.Id, CLS_ReportQuestionInfo.FieldsNames.FilterNAme, CLS_ReportQuestionInfo.FieldsNames.ReportId))
        End Function
    End Class
End Namespace
