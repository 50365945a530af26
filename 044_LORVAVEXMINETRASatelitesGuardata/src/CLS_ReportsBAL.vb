' Registers the SQL-statement reports behind the SAT viewer dashboards, creating each one or
' refreshing the stored copy. Each GetOrCreate method loads a report by its constant name and
' rewrites its name, description, SQL text and stored-procedure name. It saves the report with its
' list of mandatory filter questions and returns an id. The SQL text comes from embedded
' resources, with placeholders replaced by report names so one query can refer to another report.
' GetQueryVersion reads a version tag from that SQL and puts it in the description.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.My.Resources

Public Class CLS_ReportsBAL

#Region "  CONSTANTS  "

    ''' <summary>
    ''' Name of the shared report. The VisorSAT and Versus queries both embed this name in place of
    ''' their {0} placeholder.
    ''' </summary>
    Public Const ReportDashboardVisorSATMaster As String = "RPT_VISOR_SAT_COMMON"
    Public Const ReportDashboardVisorSAT As String = "RPT_VISOR_SAT_MASK"
    Public Const ReportDashboardVisorVersus As String = "RPT_VISOR_SAT_VS_AUDITANET_GUARDATA"
    ''' <summary>
    ''' Name under which the portal report is stored. Its query text has no report names substituted
    ''' into it.
    ''' </summary>
    Public Const ReportDashboardPortalSAT As String = "RPT_PORTAL_INGRESO_VISOR_SAT"

#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Runs the four registrations in sequence, master first. This method does not catch, so an
    ''' exception from one registration stops the ones after it.
    ''' </summary>
    Public Sub GetOrCreateGroupReportsDashboardVisorSAT()
        GetOrCreateReportDashboardVisorSATMaster()
        GetOrCreateReportDashboardVisorSAT()
        GetOrCreateReportDashboardVisorVersus()
        GetOrCreateReportDashboardVisorPortalSAT()
    End Sub

    Public Function GetOrCreateReportDashboardVisorSATMaster()
        Try
            Dim messageOut As Integer = 0

            Dim l_ReportName As String = ReportDashboardVisorSATMaster
            ' Replace swaps only the literal {0} token, so any other braces in the SQL text are
            ' left as they are. Here the query receives its own report name.
            Dim QueryStatement As String = Get_Dashboard_VisorSAT_Master.Replace("{0}", l_ReportName)

            ' A new CLS_ReportBAL per call serves both the lookup and the later save.
            Dim l_ReportBAL As New CLS_ReportBAL
            Dim l_ReportInfo As CLS_ReportInfo = l_ReportBAL.GetReport(l_ReportName)

            ' An unknown name, or a record without a positive Id, starts a fresh CLS_ReportInfo.
            ' An existing record is reused, so its Id carries through to Save.
            If l_ReportInfo Is Nothing OrElse l_ReportInfo.Id <= 0 Then
                l_ReportInfo = New CLS_ReportInfo()
            End If

            l_ReportInfo.Name = l_ReportName
            ' The description begins with the query's version in parentheses, for example
            ' "(v2.3.1) Reporte ...", or "(v1.0.0)" when the SQL carries no tag.
            l_ReportInfo.Description = String.Format("({0}) Reporte para el dashboard de VisorVersus (SAT vs Auditanet / Guardata) & VisorSAT", GetQueryVersion(QueryStatement))
            l_ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQLStatement
            l_ReportInfo.SQLStatement = QueryStatement
            ' The procedure name is the fixed prefix plus the report name, giving
            ' usp_RPT_RPT_VISOR_SAT_COMMON for this report.
            l_ReportInfo.StoredProcedure = "usp_RPT_" & l_ReportName

            ' Saving happens only when ActualizarPorChk is set on the loaded or new record;
            ' otherwise the fields set above stay in memory. All six questions are mandatory
            ' equality filters, and @OUTPUTABLE is the one the other reports lack.
            If l_ReportInfo.ActualizarPorChk Then
                messageOut = l_ReportBAL.Save(l_ReportInfo, New List(Of CLS_ReportQuestionInfo) From {
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "TIPO: ", .FilterName = "@TIPO", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "ORIGEN: ", .FilterName = "@ORIGEN", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA INICIAL: ", .FilterName = "@FHA_INIT", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA FINAL: ", .FilterName = "@FHA_END", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "MODULO: ", .FilterName = "@MODULO", .FieldType = "NUMERO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "SALIDA: ", .FilterName = "@OUTPUTABLE", .FieldType = "TEXTO", .CompareOperator = "Igual a"}
                })
            End If

            ' A positive Id overrides the Save result. An existing report with Id 12 returns 12; a
            ' new record with Id 0 returns what Save gave, or 0 when nothing was saved.
            If l_ReportInfo.Id > 0 Then
                messageOut = l_ReportInfo.Id
            End If

            Return messageOut

        Catch ex As Exception
            ' Rethrows with the name of the method where the failure arose as a prefix, so callers
            ' can see which step broke.
            Throw New Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    Public Function GetOrCreateReportDashboardVisorSAT()
        Try
            Dim messageOut As Integer = 0

            Dim l_ReportName As String = ReportDashboardVisorSAT
            ' This query gets two names: {0} becomes the master report and {1} becomes this report
            ' itself.
            Dim QueryStatement As String = Get_Dashboard_VisorSAT.Replace("{0}", ReportDashboardVisorSATMaster).Replace("{1}", ReportDashboardVisorSAT)

            Dim l_ReportBAL As New CLS_ReportBAL
            Dim l_ReportInfo As CLS_ReportInfo = l_ReportBAL.GetReport(l_ReportName)

            If l_ReportInfo Is Nothing OrElse l_ReportInfo.Id <= 0 Then
                l_ReportInfo = New CLS_ReportInfo()
            End If

            l_ReportInfo.Name = l_ReportName
            l_ReportInfo.Description = String.Format("({0}) Reporte de Auditanet o Guardata para el Dashboards VisorIngresoSAT", GetQueryVersion(QueryStatement))
            l_ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQLStatement
            l_ReportInfo.SQLStatement = QueryStatement
            l_ReportInfo.StoredProcedure = "usp_RPT_" & l_ReportName

            ' Same filters as the master except @OUTPUTABLE, so five in all.
            If l_ReportInfo.ActualizarPorChk Then
                messageOut = l_ReportBAL.Save(l_ReportInfo, New List(Of CLS_ReportQuestionInfo) From {
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "TIPO: ", .FilterName = "@TIPO", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "ORIGEN: ", .FilterName = "@ORIGEN", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA INICIAL: ", .FilterName = "@FHA_INIT", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA FINAL: ", .FilterName = "@FHA_END", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "MODULO: ", .FilterName = "@MODULO", .FieldType = "NUMERO", .CompareOperator = "Igual a"}
                })
            End If

            If l_ReportInfo.Id > 0 Then
                messageOut = l_ReportInfo.Id
            End If

            Return messageOut

        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    Public Function GetOrCreateReportDashboardVisorVersus()
        Try
            Dim messageOut As Integer = 0

            Dim l_ReportName As String = ReportDashboardVisorVersus
            ' Only {0} is substituted, with the master report's name.
            Dim QueryStatement As String = Get_Dashboard_Visor_Versus.Replace("{0}", ReportDashboardVisorSATMaster)

            Dim l_ReportBAL As New CLS_ReportBAL
            Dim l_ReportInfo As CLS_ReportInfo = l_ReportBAL.GetReport(l_ReportName)

            If l_ReportInfo Is Nothing OrElse l_ReportInfo.Id <= 0 Then
                l_ReportInfo = New CLS_ReportInfo()
            End If

            l_ReportInfo.Name = l_ReportName
            l_ReportInfo.Description = String.Format("({0}) Reporte para el dashboard de VisorVersus el cual compara SAT vs Auditanet y/o Guardata", GetQueryVersion(QueryStatement))
            l_ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQLStatement
            l_ReportInfo.SQLStatement = QueryStatement
            l_ReportInfo.StoredProcedure = "usp_RPT_" & l_ReportName

            ' Four filters: type, origin and the date range, with no module parameter.
            If l_ReportInfo.ActualizarPorChk Then
                messageOut = l_ReportBAL.Save(l_ReportInfo, New List(Of CLS_ReportQuestionInfo) From {
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "TIPO: ", .FilterName = "@TIPO", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "ORIGEN: ", .FilterName = "@ORIGEN", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA INICIAL: ", .FilterName = "@FHA_INIT", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA FINAL: ", .FilterName = "@FHA_END", .FieldType = "FECHA", .CompareOperator = "Igual a"}
                })
            End If

            If l_ReportInfo.Id > 0 Then
                messageOut = l_ReportInfo.Id
            End If

            Return messageOut

        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    Public Function GetOrCreateReportDashboardVisorPortalSAT()
        Try
            Dim messageOut As Integer = 0

            Dim l_ReportName As String = ReportDashboardPortalSAT
            ' The portal query is used exactly as stored in resources, with no placeholder
            ' replacement.
            Dim QueryStatement As String = Get_Portal_Visor_SAT

            Dim l_ReportBAL As New CLS_ReportBAL
            Dim l_ReportInfo As CLS_ReportInfo = l_ReportBAL.GetReport(l_ReportName)

            If l_ReportInfo Is Nothing OrElse l_ReportInfo.Id <= 0 Then
                l_ReportInfo = New CLS_ReportInfo()
            End If

            l_ReportInfo.Name = l_ReportName
            l_ReportInfo.Description = String.Format("({0}) Reporte para el dashboard de VisorSAT el cual muestra los datos del Portal SAT", GetQueryVersion(QueryStatement))
            l_ReportInfo.ReportType = CLS_ReportInfo.eReportType.SQLStatement
            l_ReportInfo.SQLStatement = QueryStatement
            l_ReportInfo.StoredProcedure = "usp_RPT_" & l_ReportName

            ' Only the start and end dates are asked for.
            If l_ReportInfo.ActualizarPorChk Then
                messageOut = l_ReportBAL.Save(l_ReportInfo, New List(Of CLS_ReportQuestionInfo) From {
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA INICIAL: ", .FilterName = "@FHA_INIT", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                    New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "FECHA FINAL: ", .FilterName = "@FHA_END", .FieldType = "FECHA", .CompareOperator = "Igual a"}
                })
            End If

            If l_ReportInfo.Id > 0 Then
                messageOut = l_ReportInfo.Id
            End If

            Return messageOut

        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    ''' <summary>Obtiene la versión que se encuentra en una consulta/procedimiento</summary>
    ''' <param name="query">Texto a analizar</param>
    ''' <returns>String con la versión en el query, o si no la especifica: v1.0.0</returns>
    Public Function GetQueryVersion(query As String)
        ' In multiline mode, the first line that starts with -- and reaches a !v or !V followed by
        ' three digit groups gives the match. For "--Version: !v2.3.1" the match is split on ! and
        ' the last piece, "v2.3.1", is kept. With no match the value is empty, the split yields
        ' one empty piece, and the fallback below applies.
        Dim version As String = System.Text.RegularExpressions.Regex.Match(query, "^--\w*:*\s{0,}![vV]\d{1,}.\d{1,}.\d{1,}\b", System.Text.RegularExpressions.RegexOptions.Multiline).Value.Split("!"c).Last
        ' The letter case of the v is kept as written, so a tag of !V2.0.1 yields V2.0.1.
        Return If(Not String.IsNullOrEmpty(version), version, "v1.0.0")
    End Function
End Class
