Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK

    ''' <summary>
    ''' Runs the reports of the books.
    ''' </summary>
    Public Class CLS_Report

        ''' <summary>
        ''' Connection of the books database; the project's when empty.
        ''' </summary>
        Public Property connectionString As String = String.Empty

        ''' <summary>
        ''' Runs the report with the answers given, in the order of its questions, asking for the
        ''' ones missing, and shows its rows (in the Crystal format attached under FileAttachId when
        ''' one is given). Returns the report's id, or 0 when the user cancels.
        ''' </summary>
        Public Function PerformReport(ByVal ReportId As Integer, ByVal Parameters As ArrayList, Optional ByVal SessionId As Integer = 0, Optional ByVal FileAttachId As Integer = 0) As Integer
            Dim reports As New CLS_ReportBAL()
            If Not String.IsNullOrEmpty(connectionString) Then reports.ConnectionString = connectionString
            Dim report As CLS_ReportInfo = reports.GetReport(ReportId)
            If report Is Nothing OrElse report.Id <= 0 Then Throw New Exception(String.Format("No existe el informe {0}.", ReportId))

            Dim status As Boolean
            Dim answers As Hashtable = LoadReportAnswers(Nothing, reports.GetReportVariables(ReportId), Parameters, status)
            If Not status Then Return 0

            Dim rows As DataTable
            If Not String.IsNullOrWhiteSpace(report.StoredProcedure) Then
                rows = reports.GetReportTableFromStoredProcedure(report, answers)
            Else
                rows = reports.GetReportTable(report.SQLStatement, answers)
            End If

            If FileAttachId > 0 Then
                Dim files As New CLS_FileAttach()
                If Not String.IsNullOrEmpty(connectionString) Then files.ConnectionString = connectionString
                Dim format As String = files.DownloadFileData(files.GetFileAttach(FileAttachId, True), IO.Path.GetTempPath())
                Dim source As New DataSet()
                source.Tables.Add(rows)
                Using viewer As New Forms.xEBR170010 With {.RPTPath = format, .ReportSource = source}
                    viewer.ShowDialog()
                End Using
                Return report.Id
            End If

            Using viewer As New Form()
                viewer.Text = report.Name
                viewer.Size = New Size(800, 500)
                viewer.StartPosition = FormStartPosition.CenterScreen
                viewer.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = rows})
                viewer.ShowDialog()
            End Using
            Return report.Id
        End Function

        ''' <summary>
        ''' Opens a Crystal report file with the values of its parameters, reading its tables
        ''' through the connection given (the project's books database when none is given).
        ''' </summary>
        Public Shared Function LoadRPT(ByVal RptFilePath As String, Optional ByVal Parameters As Hashtable = Nothing, Optional ByVal ConnectionString As String = Nothing) As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
            report.Load(RptFilePath, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)

            If String.IsNullOrEmpty(ConnectionString) AndAlso LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            If Not String.IsNullOrEmpty(ConnectionString) Then
                Dim connection As New System.Data.SqlClient.SqlConnectionStringBuilder(ConnectionString)
                Dim logOn As New CrystalDecisions.Shared.TableLogOnInfo()
                With logOn.ConnectionInfo
                    .ServerName = connection.DataSource
                    .DatabaseName = connection.InitialCatalog
                    .IntegratedSecurity = connection.IntegratedSecurity
                    .UserID = connection.UserID
                    .Password = connection.Password
                End With
                For Each table As CrystalDecisions.CrystalReports.Engine.Table In report.Database.Tables
                    table.ApplyLogOnInfo(logOn)
                Next
            End If

            If Parameters IsNot Nothing Then
                For Each parameter As DictionaryEntry In Parameters
                    report.SetParameterValue(CStr(parameter.Key), parameter.Value)
                Next
            End If
            Return report
        End Function

        ''' <summary>
        ''' The answers to a report's questions, keyed by the question's variable. Answers given
        ''' in order fill the questions without asking; otherwise the user answers them. Status
        ''' turns False when the user cancels.
        ''' </summary>
        Public Shared Function LoadReportAnswers(ByVal Owner As Form, ByVal Questions As List(Of CLS_ReportQuestionInfo), ByVal Answers As ArrayList, ByRef Status As Boolean) As Hashtable
            Dim result As New Hashtable
            Status = True
            If Questions Is Nothing OrElse Questions.Count = 0 Then Return result

            If Answers IsNot Nothing AndAlso Answers.Count >= Questions.Count Then
                For index As Integer = 0 To Questions.Count - 1
                    result(Questions(index).FilterName) = Answers(index)
                Next
                Return result
            End If

            Using dialog As New Forms.xEBR230013(Questions, Answers)
                If dialog.ShowDialog(Owner) = DialogResult.OK Then
                    result = dialog.Answers
                Else
                    Status = False
                End If
            End Using
            Return result
        End Function

    End Class

End Namespace
