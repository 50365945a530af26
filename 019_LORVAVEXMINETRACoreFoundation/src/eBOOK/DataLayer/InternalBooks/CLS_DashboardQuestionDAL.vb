Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The questions a dashboard asks, linked to it by ReportId (table DASHBOARD_QUESTIONS).</summary>
    Public Class CLS_DashboardQuestionDAL
        Public Const TableName As String = "DASHBOARD_QUESTIONS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Function Insert(ByVal Question As CLS_DashboardQuestionInfo) As Integer
            Question.Id = InsertEntity(ConnectionString, TableName, Question, "Id")
            Return Question.Id
        End Function

        Public Function Delete(ByVal QuestionId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_DashboardQuestionInfo.FieldsNames.Id), QuestionId)
        End Function

        ''' <summary>Removes every question of the dashboard.</summary>
        Public Function ClearQuestions(ByVal Dashboard As CLS_DashboardInfo) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_DashboardQuestionInfo.FieldsNames.ReportId), Dashboard.Id)
        End Function

        Public Function FindBy(ByVal Question As CLS_DashboardQuestionInfo) As List(Of CLS_DashboardQuestionInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Question)
        End Function
    End Class
End Namespace
