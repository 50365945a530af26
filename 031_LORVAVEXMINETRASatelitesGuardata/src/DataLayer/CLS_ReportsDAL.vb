Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace DataLayer
    ''' <summary>
    ''' Stores the dashboard reports of the Visor SAT and Visores SAT books in the report catalogue
    ''' by name: an existing report keeps its Id and is rewritten only when its ActualizarPorChk is set.
    ''' </summary>
    Public Class CLS_ReportsDAL

        Public Function GetOrCreateReport(reportName As String, reportQuery As String, description As String) As Integer
            Return GetOrCreateReport(reportName, reportQuery, Nothing, description)
        End Function

        ''' <summary>
        ''' The description is stored as "(version) description", the version read from the query's
        ''' "--VERSION: !vX.Y.Z" header. Returns the report's Id, or 0 when it is neither stored nor saved.
        ''' </summary>
        Public Function GetOrCreateReport(reportName As String, reportQuery As String, questions As List(Of CLS_ReportQuestionInfo), description As String) As Integer
            Dim result As Integer = 0
            Dim reports As New CLS_ReportBAL
            Dim report As CLS_ReportInfo = reports.GetReport(reportName)
            If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo()

            report.Name = reportName
            report.Description = String.Format("({0}) {1}", GetQueryVersion(reportQuery), description).Trim
            report.ReportType = CLS_ReportInfo.eReportType.Horizontal
            report.SQLStatement = reportQuery
            report.StoredProcedure = "usp_RPT_" & reportName

            If report.ActualizarPorChk Then result = reports.Save(report, If(questions, New List(Of CLS_ReportQuestionInfo)))
            If report.Id > 0 Then result = report.Id
            Return result
        End Function

        ''' <summary>
        ''' The text after "!" of the first header line such as "--VERSION: !V1.0.0", or "v1.0.0" when
        ''' the query has none.
        ''' </summary>
        Public Function GetQueryVersion(query As String) As String
            Dim v As String = Regex.Match(If(query, ""), "^--\w*:*\s{0,}![vV]\d{1,}.\d{1,}.\d{1,}\b", RegexOptions.Multiline).Value.Split("!"c).Last()
            Return If(String.IsNullOrEmpty(v), "v1.0.0", v)
        End Function

    End Class
End Namespace
