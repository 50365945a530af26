' Registers four dashboard reports in the report catalog, each built from an embedded SQL
' resource. Each GetOrCreate method looks its report up by name through CLS_ReportBAL, reuses the
' record or starts a new CLS_ReportInfo, and overwrites its name, description, type, SQL and
' stored procedure name. It then saves the report with its filter questions, but only when
' ActualizarPorChk is true. Each description starts with a version read from a comment line in the
' SQL by GetQueryVersion. GetOrCreateGroupReportsDashboardVisorSAT runs all four, master first;
' the master's name is written into two of the other queries.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Text.RegularExpressions

Namespace BusinessLayer

    Public Class CLS_ReportsBAL

        ''' <summary>
        ''' Report names double as catalog lookup keys and as the suffix of the stored procedure
        ''' name, so "usp_RPT_RPT_VISOR_SAT_COMMON" is derived from the first one.
        ''' </summary>
        Public Const ReportDashboardVisorSATMaster As String = "RPT_VISOR_SAT_COMMON"
        Public Const ReportDashboardVisorSAT As String = "RPT_VISOR_SAT_MASK"
        Public Const ReportDashboardVisorVersus As String = "RPT_VISOR_SAT_VS_AUDITANET_GUARDATA"
        Public Const ReportDashboardPortalSAT As String = "RPT_PORTAL_INGRESO_VISOR_SAT"

        Sub New()

        End Sub

        ''' <summary>
        ''' Calls the four builders in a fixed order and discards their returned ids. An exception
        ''' from any one stops the rest, because each builder rethrows.
        ''' </summary>
        Public Sub GetOrCreateGroupReportsDashboardVisorSAT()
            Me.GetOrCreateReportDashboardVisorSATMaster()
            Me.GetOrCreateReportDashboardVisorSAT()
            Me.GetOrCreateReportDashboardVisorVersus()
            Me.GetOrCreateReportDashboardVisorPortalSAT()
        End Sub

        ''' <summary>
        ''' Returns the id of the master report. The placeholder {0} in its SQL resource is replaced
        ''' with the report's own name.
        ''' </summary>
        Public Function GetOrCreateReportDashboardVisorSATMaster()

            Try

                Dim result As Integer = 0
                Dim reportName As String = ReportDashboardVisorSATMaster
                Dim sqlCommand As String = My.Resources.Get_Dashboard_VisorSAT_Master.Replace("{0}", reportName)
                Dim reports As New CLS_ReportBAL
                Dim report As CLS_ReportInfo = reports.GetReport(reportName)

                ' A report found with a positive Id is updated in place, so it keeps its catalog
                ' Id. A missing report, or one with Id 0 or below, is replaced by a fresh object.
                If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo()

                report.Name = reportName
                ' The description starts with the query version in parentheses, for example
                ' "(v2.3.1) Reporte ..."; when the SQL carries no version comment it becomes
                ' "(v1.0.0) ...".
                report.Description = String.Format("({0}) Reporte para el dashboard de VisorVersus (SAT vs Auditanet / Guardata) & VisorSAT", Me.GetQueryVersion(sqlCommand))
                report.ReportType = CLS_ReportInfo.eReportType.Horizontal
                report.SQLStatement = sqlCommand
                report.StoredProcedure = "usp_RPT_" & reportName

                ' When ActualizarPorChk is false, nothing is saved. The fields set above only
                ' change the object in memory, and result stays 0.
                If report.ActualizarPorChk Then
                    ' The master report is saved with six required filter questions: TIPO, ORIGEN,
                    ' FHA_INIT, FHA_END, MODULO and OUTPUTABLE. All of them use the "Igual a"
                    ' comparison and have empty defaults.
                    result = reports.Save(report, New List(Of CLS_ReportQuestionInfo) From {
                          New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "TIPO: ",
                                .FilterName = "@TIPO",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "ORIGEN: ",
                                .FilterName = "@ORIGEN",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA INICIAL: ",
                                .FilterName = "@FHA_INIT",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA FINAL: ",
                                .FilterName = "@FHA_END",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "MODULO: ",
                                .FilterName = "@MODULO",
                                .FieldType = "NUMERO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "SALIDA: ",
                                .FilterName = "@OUTPUTABLE",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"}
                    })
                End If

                ' A positive Id on the report object takes priority over the value returned by
                ' Save. Otherwise the Save result is returned, or 0 when Save did not run.
                If report.Id > 0 Then result = report.Id

                Return result

            Catch ex As Exception
                ' The rethrown message is prefixed with the name of the method where the exception
                ' was raised, so a caller can tell which step failed.
                Throw New Exception($"{ex.TargetSite.Name}: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' Builds the VisorSAT report. Its SQL receives the master report's name in {0} and its own
        ''' name in {1}.
        ''' </summary>
        Public Function GetOrCreateReportDashboardVisorSAT()

            Try

                Dim result As Integer = 0
                Dim reportName As String = ReportDashboardVisorSAT
                Dim sqlCommand As String = My.Resources.Get_Dashboard_VisorSAT.Replace("{0}", ReportDashboardVisorSATMaster).Replace("{1}", ReportDashboardVisorSAT)
                Dim reports As New CLS_ReportBAL
                Dim report As CLS_ReportInfo = reports.GetReport(reportName)

                If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo()

                report.Name = reportName
                report.Description = String.Format("({0}) Reporte de Auditanet o Guardata para el Dashboards VisorIngresoSAT", Me.GetQueryVersion(sqlCommand))
                report.ReportType = CLS_ReportInfo.eReportType.Horizontal
                report.SQLStatement = sqlCommand
                report.StoredProcedure = "usp_RPT_" & reportName

                If report.ActualizarPorChk Then
                    ' Saved with the same first five questions as the master report. The
                    ' OUTPUTABLE question is left out.
                    result = reports.Save(report, New List(Of CLS_ReportQuestionInfo) From {
                          New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "TIPO: ",
                                .FilterName = "@TIPO",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "ORIGEN: ",
                                .FilterName = "@ORIGEN",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA INICIAL: ",
                                .FilterName = "@FHA_INIT",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA FINAL: ",
                                .FilterName = "@FHA_END",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "MODULO: ",
                                .FilterName = "@MODULO",
                                .FieldType = "NUMERO",
                                .CompareOperator = "Igual a"}
                    })
                End If

                If report.Id > 0 Then result = report.Id

                Return result

            Catch ex As Exception
                Throw New Exception($"{ex.TargetSite.Name}: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' Builds the versus report. Its SQL receives only the master report's name, in {0}.
        ''' </summary>
        Public Function GetOrCreateReportDashboardVisorVersus()

            Try

                Dim result As Integer = 0
                Dim reportName As String = ReportDashboardVisorVersus
                Dim sqlCommand As String = My.Resources.Get_Dashboard_Visor_Versus.Replace("{0}", ReportDashboardVisorSATMaster)
                Dim reports As New CLS_ReportBAL
                Dim report As CLS_ReportInfo = reports.GetReport(reportName)

                If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo()

                report.Name = reportName
                report.Description = String.Format("({0}) Reporte para el dashboard de VisorVersus el cual compara SAT vs Auditanet y/o Guardata", Me.GetQueryVersion(sqlCommand))
                report.ReportType = CLS_ReportInfo.eReportType.Horizontal
                report.SQLStatement = sqlCommand
                report.StoredProcedure = "usp_RPT_" & reportName

                If report.ActualizarPorChk Then
                    ' The versus report takes four questions: TIPO, ORIGEN and the start and end
                    ' dates. It has no MODULO or OUTPUTABLE.
                    result = reports.Save(report, New List(Of CLS_ReportQuestionInfo) From {
                          New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "TIPO: ",
                                .FilterName = "@TIPO",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "ORIGEN: ",
                                .FilterName = "@ORIGEN",
                                .FieldType = "TEXTO",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA INICIAL: ",
                                .FilterName = "@FHA_INIT",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA FINAL: ",
                                .FilterName = "@FHA_END",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"}
                    })
                End If

                If report.Id > 0 Then result = report.Id

                Return result

            Catch ex As Exception
                Throw New Exception($"{ex.TargetSite.Name}: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' Builds the portal report. Its SQL resource is used as is, with no placeholder
        ''' substitution.
        ''' </summary>
        Public Function GetOrCreateReportDashboardVisorPortalSAT()

            Try

                Dim result As Integer = 0
                Dim reportName As String = ReportDashboardPortalSAT
                Dim sqlCommand As String = My.Resources.Get_Portal_Visor_SAT
                Dim reports As New CLS_ReportBAL
                Dim report As CLS_ReportInfo = reports.GetReport(reportName)

                If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo()

                report.Name = reportName
                report.Description = String.Format("({0}) Reporte para el dashboard de VisorSAT el cual muestra los datos del Portal SAT", Me.GetQueryVersion(sqlCommand))
                report.ReportType = CLS_ReportInfo.eReportType.Horizontal
                report.SQLStatement = sqlCommand
                report.StoredProcedure = "usp_RPT_" & reportName

                If report.ActualizarPorChk Then
                    ' Only the start and end date questions are registered for the portal report.
                    result = reports.Save(report, New List(Of CLS_ReportQuestionInfo) From {
                          New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA INICIAL: ",
                                .FilterName = "@FHA_INIT",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"},
                        New CLS_ReportQuestionInfo() With {
                                .Obligatorio = True,
                                .DefaultValue = "",
                                .FilterPrompt = "FECHA FINAL: ",
                                .FilterName = "@FHA_END",
                                .FieldType = "FECHA",
                                .CompareOperator = "Igual a"}
                    })
                End If

                If report.Id > 0 Then result = report.Id

                Return result

            Catch ex As Exception
                Throw New Exception($"{ex.TargetSite.Name}: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' Finds the first line, anywhere in the query, that starts with "--", optional word
        ''' characters and colons, optional spaces, then "!v" and three digit groups. It returns the
        ''' text after the last "!". For example, "--Version: !v2.3.1" yields "v2.3.1".
        ''' </summary>
        Public Function GetQueryVersion(query As String)
            Dim v As String = Regex.Match(query, "^--\w*:*\s{0,}![vV]\d{1,}.\d{1,}.\d{1,}\b", RegexOptions.Multiline).Value.Split("!"c).Last()
            ' With no match, Value is the empty string and the split yields a single empty
            ' element. In that case the default "v1.0.0" is returned.
            Return If(String.IsNullOrEmpty(v), "v1.0.0", v)
        End Function

    End Class

End Namespace
