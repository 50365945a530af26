' Registers the dashboard reports and lookup helpers used by the SAT viewer screens. Each report
' method builds a list of prompt filters and takes a SQL template from the project resources. It
' fills the template's placeholders with the names of other reports or fixed database object
' names, then hands name, query, filters and a description to CLS_ReportsDAL.GetOrCreateReport and
' returns the id it gets back. Group methods call the report or helper methods in a fixed
' sequence. The class holds no instance state: the shared pieces are the report-name constants,
' which serve both as report keys and as text injected into other reports' queries.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace BusinessLayer
''' <summary>
''' Every public method here is callable on its own; the group methods only call them one after
''' another. Any exception is rethrown with the class and method name prefixed to the message.
''' </summary>
Public Class CLS_ReportsBAL
#Region "VisorSAT"
    ''' <summary>
    ''' Key of the common report. The same text is substituted into the templates of the mask,
    ''' versus and per-month detail reports, so changing it changes what those queries refer to.
    ''' </summary>
    Public Const ReportDashboardVisorSATMaster As String = "RPT_VISOR_SAT_COMMON"
    Public Const ReportDashboardVisorSAT As String = "RPT_VISOR_SAT_MASK"
    ''' <summary>
    ''' Key of the versus report. Only its own creation method uses it; no other template in this
    ''' file embeds it.
    ''' </summary>
    Public Const ReportDashboardVisorVersus As String = "RPT_VISOR_SAT_VS_AUDITANET_GUARDATA"
    ''' <summary>
    ''' Used as the portal report's key and also passed as placeholder {1} into the versus template.
    ''' </summary>
    Public Const ReportDashboardPortalSAT As String = "RPT_PORTAL_INGRESO_VISOR_SAT"
    Public Const ReportDashboardVisorDetail As String = "RPT_VISOR_SAT_DETAIL_PER_MONTH"
    ''' <summary>
    ''' Only referenced as placeholder {2} of the versus template; no method in this class registers
    ''' a report under this name.
    ''' </summary>
    Public Const ReportDashboardMetaSAT As String = "RPT_GMETADATOS_SAT"

    ''' <summary>
    ''' Runs the five VisorSAT registrations in sequence and discards their ids. Each callee
    ''' rethrows on failure, so an exception in an early call skips all later ones. Example: if the
    ''' mask report fails, the versus, portal and detail reports are not attempted in that run.
    ''' </summary>
    Public Sub GetOrCreateGroupReportsDashboardVisorSAT()
        GetOrCreateReportDashboardVisorSATMaster()
        GetOrCreateReportDashboardVisorSAT()
        GetOrCreateReportDashboardVisorVersus()
        GetOrCreateReportDashboardVisorPortalSAT()
        GetOrCreateReportDashboardVisorDetailMonth()
    End Sub
    Public Function GetOrCreateReportDashboardVisorSATMaster() As Integer
        Dim reportId As Integer
        Try
            ' All filters are mandatory, start with an empty default and compare with "Igual a".
            ' FieldType selects TEXTO, FECHA or NUMERO, and FilterName is the @-prefixed name the
            ' report exposes.
            Dim listaFiltros = New List(Of CLS_ReportQuestionInfo) From {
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
            }

            Dim ReportStrQuery As String
            ' String.Replace swaps only the literal "{0}" text, so any other braces in the
            ' resource stay untouched. Example: the placeholder becomes RPT_VISOR_SAT_COMMON, the
            ' report's own key.
            ReportStrQuery = My.Resources.Resources.Get_Dashboard_VisorSAT_Master.Replace("{0}", ReportDashboardVisorSATMaster)

            ' The four-argument overload receives the filter list; the report is keyed by
            ' ReportDashboardVisorSATMaster and the description text is stored as given.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisorSATMaster, ReportStrQuery, listaFiltros, "Reporte para el dashboard de VisorVersus (SAT vs Auditanet / Guardata) & VisorSAT")
        Catch ex As Exception
            ' Wraps the failure as a new Exception whose message reads like
            ' "CLS_ReportsBAL.GetOrCreateReportDashboardVisorSATMaster: <original message>"
            ' followed by a line break. The original exception's type is not kept in the rethrown
            ' object.
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    Public Function GetOrCreateReportDashboardVisorSAT() As Integer
        Dim reportId As Integer
        Try
            Dim listaFiltros = New List(Of CLS_ReportQuestionInfo) From {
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
            }

            Dim ReportStrQuery As String
            ' Two chained literal replacements: {0} gets RPT_VISOR_SAT_COMMON and {1} gets
            ' RPT_VISOR_SAT_MASK. Because Replace is used rather than String.Format, the template
            ' may contain unescaped braces elsewhere.
            ReportStrQuery = My.Resources.Resources.Get_Dashboard_VisorSAT.Replace("{0}", ReportDashboardVisorSATMaster).Replace("{1}", ReportDashboardVisorSAT)

            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisorSAT, ReportStrQuery, listaFiltros, "Reporte de Auditanet o Guardata para el Dashboards VisorIngresoSAT")
        Catch ex As Exception
            ' Unlike the sibling methods, the prefix comes from ex.TargetSite.Name. That is the
            ' method where the exception was raised, which can be a data-layer method rather than
            ' this one, and no class name or trailing line break is added.
            Throw New Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the versus report with four required filters: type, origin and a start and end
    ''' date. There is no module prompt.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisorVersus() As Integer
        Dim reportId As Integer
        Try
            ' Same type, origin and date filters as the common report, so one set of user answers
            ' can drive both.
            Dim listaFiltros = New List(Of CLS_ReportQuestionInfo) From {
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
            }
            Dim ReportStrQuery As String
            ' String.Format treats every brace pair in the resource as a placeholder. Literal
            ' braces in the template must be doubled and no index above {2} may appear, or a
            ' FormatException is thrown and rewrapped below. Example: {0}=RPT_VISOR_SAT_COMMON,
            ' {1}=RPT_PORTAL_INGRESO_VISOR_SAT, {2}=RPT_GMETADATOS_SAT.
            ReportStrQuery = String.Format(My.Resources.Resources.Get_Dashboard_Visor_Versus, ReportDashboardVisorSATMaster, ReportDashboardPortalSAT, ReportDashboardMetaSAT)
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisorVersus, ReportStrQuery, listaFiltros, "Reporte para el dashboard de VisorVersus el cual compara SAT vs Auditanet y/o Guardata")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the per-month detail report, filtered by type, origin, year, month and module
    ''' instead of a date range.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisorDetailMonth() As Integer
        Dim reportId As Integer
        Try
            ' Here @MODULO is typed TEXTO, while the common and mask reports declare the same name
            ' as NUMERO. @ANIO is NUMERO and @MES is TEXTO.
            Dim listaFiltros = New List(Of CLS_ReportQuestionInfo) From {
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
                        .FilterPrompt = "AÑO: ",
                        .FilterName = "@ANIO",
                        .FieldType = "NUMERO",
                        .CompareOperator = "Igual a"},
                 New CLS_ReportQuestionInfo() With {
                         .Obligatorio = True,
                         .DefaultValue = "",
                         .FilterPrompt = "MES: ",
                         .FilterName = "@MES",
                         .FieldType = "TEXTO",
                         .CompareOperator = "Igual a"},
                New CLS_ReportQuestionInfo() With {
                         .Obligatorio = True,
                         .DefaultValue = "",
                         .FilterPrompt = "MODULO: ",
                         .FilterName = "@MODULO",
                         .FieldType = "TEXTO",
                         .CompareOperator = "Igual a"}
            }
            Dim ReportStrQuery As String
            ' Only placeholder {0} is supplied (RPT_VISOR_SAT_COMMON), so the template must use no
            ' higher index and must escape literal braces.
            ReportStrQuery = String.Format(My.Resources.Resources.Get_Dashboard_VisorSAT_Detail, ReportDashboardVisorSATMaster)
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisorDetail, ReportStrQuery, listaFiltros, "Reporte que permite visualizar los CFDI's del modulo del visor del regimen general")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the portal report with just the start and end date filters.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisorPortalSAT() As Integer
        Dim reportId As Integer
        Try
            Dim listaFiltros = New List(Of CLS_ReportQuestionInfo) From {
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
          }
            ' The resource query is passed unchanged, with no placeholder substitution, so any
            ' braces in it reach the data layer as written.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardPortalSAT, My.Resources.Resources.Get_Portal_Visor_SAT, listaFiltros, "Reporte para el dashboard de VisorSAT el cual muestra los datos del Portal SAT")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function
#End Region

#Region "Visores SAT"
    ''' <summary>
    ''' Key of the Visores master. It is injected into the versus and detail templates of this
    ''' region.
    ''' </summary>
    Public Const ReportDashboardVisoresSATMaster As String = "RPT_VISORES_SAT_MASTER"
    Public Const ReportDashboardVisoresSATVersus As String = "RPT_VISORES_SAT_VERSUS_SUMMARY"
    Public Const ReportDashboardVisoresSATDetail As String = "RPT_VISORES_SAT_DETAIL_PER_MONTH"
    ''' <summary>
    ''' Key of the monitor report; no other template here references it.
    ''' </summary>
    Public Const ReportDashboardVisoresSATMonitor As String = "RPT_VISORES_SAT_MONITOR_GLOBAL"
    Public Const ReportDashboardVisoresSATLastUpdate As String = "RPT_VISORES_SAT_LASTUPDATE"
    ''' <summary>
    ''' Key of the applicable-regimes report. It is embedded as {3} in both the versus and monitor
    ''' templates.
    ''' </summary>
    Public Const ReportDashboardVisoresSATRegimenesAplicables As String = "RPT_VISORES_SAT_REGIMENES_APLICABLES"

    ''' <summary>
    ''' Registers the six Visores SAT reports, starting with the regimes report and then the master,
    ''' before the reports whose templates embed those names. As with the other group method, the
    ''' ids are discarded and the first exception stops the remaining calls.
    ''' </summary>
    Public Sub CreateGroupReportsDashboardVisoresSAT()
        GetOrCreateReportDashboardVisoresSATRegimenesAplicables()
        GetOrCreateReportDashboardVisoresSATMaster()
        GetOrCreateReportDashboardVisoresSATVersus()
        GetOrCreateReportDashboardVisoresSATDetail()
        GetOrCreateReportDashboardVisoresSATMonitor()
        GetOrCreateReportDashboardVisoresSATLastUpdate()
    End Sub


    Public Function GetOrCreateReportDashboardVisoresSATMaster() As Integer
        Dim reportId As Integer
        Try
            ' One facade instance serves both GetHelpId calls in the list below.
            Dim helpFacade As New CLS_HELP
            ' The help key "AYUDA-gOrigenFiltradoSinNomina" is the same text as "AYUDA-" plus the
            ' table and helper names used by GetOrCreateHelpergOrigenClientesYProveedores.
            ' "AYUDA-gTipoComprobanteFiltradoIEP" likewise joins the names used by
            ' GetOrCreateHelpergTipoCFDIIngresoEgresoPago.
            Dim filtros As New List(Of CLS_ReportQuestionInfo) From {New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Origen: ", .FilterName = "@ORIGEN", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-gOrigenFiltradoSinNomina")},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Tipo CFDI: ", .FilterName = "@TIPO_CFDI", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-gTipoComprobanteFiltradoIEP")},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Regimen: ", .FilterName = "@REGIMEN", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Fecha Inicial: ", .FilterName = "@FECHA_INICIO", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Fecha Final: ", .FilterName = "@FECHA_FINAL", .FieldType = "FECHA", .CompareOperator = "Igual a"},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Modulo: ", .FilterName = "@MODULO", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                                                              New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Resumir: ", .FilterName = "@ES_RESUMIDO", .FieldType = "NUMERO", .CompareOperator = "Igual a"}
                                                        }
            ' The master template is passed as stored, with no placeholder substitution.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATMaster, My.Resources.Resources.Get_Dashboard_VisoresSAT_Master, filtros, "Reporte similar a los visores SAT del regimen simplificado de confianza usando los satelites de LORVAVEX")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the versus summary with a year range, an origin and a CFDI type. All four filters
    ''' are required.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisoresSATVersus() As Integer
        Dim reportId As Integer
        Try
            Dim helpFacade As New CLS_HELP
            ' Both year prompts share the "AYUDA-Anios" help key.
            Dim filtros As New List(Of CLS_ReportQuestionInfo) From {New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Año Inicial: ", .FilterName = "@ANIO_INICIO", .FieldType = "NUMERO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-Anios")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Año Final: ", .FilterName = "@ANIO_FINAL", .FieldType = "NUMERO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-Anios")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Origen: ", .FilterName = "@ORIGEN", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-gOrigenFiltradoSinNomina")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Tipo CFDI: ", .FilterName = "@TIPO_CFDI", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = helpFacade.GetHelpId("AYUDA-gTipoComprobanteFiltradoIEP")}
                                                              }
            ' Four positional values: {0}="PROC_VISORES_SAT_LAST_UPDATE" (the same name the
            ' last-update report builds into "usp_PROC_VISORES_SAT_LAST_UPDATE"),
            ' {1}="VisoresSAT_ENC", {2}=RPT_VISORES_SAT_MASTER,
            ' {3}=RPT_VISORES_SAT_REGIMENES_APLICABLES.
            Dim reportQuery = String.Format(My.Resources.Resources.Get_Dashboard_VisoresSAT_Versus, "PROC_VISORES_SAT_LAST_UPDATE", "VisoresSAT_ENC", ReportDashboardVisoresSATMaster, ReportDashboardVisoresSATRegimenesAplicables)
            ' Keyed by RPT_VISORES_SAT_VERSUS_SUMMARY, which the monitor template later receives
            ' as its {0}.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATVersus, reportQuery, filtros, "Reporte comparativo entre PortalSAT, AuditaNet & Guardata")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the detail report, filtered by invoice direction, CFDI type, regime, year, month
    ''' and module. All six are required.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisoresSATDetail() As Integer
        Dim reportId As Integer
        Try
            ' A new CLS_HELP is built for each help lookup here, rather than a shared facade. Here
            ' @ANIO is typed TEXTO, not NUMERO as in the year prompts of the versus and monitor
            ' reports.
            Dim filtros As New List(Of CLS_ReportQuestionInfo) From {New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Factura Dirección: ", .FilterName = "@FACTURA_DIRECCION", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Tipo CFDI: ", .FilterName = "@TIPO_CFDI", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = New CLS_HELP().GetHelpId("AYUDA-gTipoComprobanteFiltradoIEP")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Regimen: ", .FilterName = "@REGIMEN", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Año: ", .FilterName = "@ANIO", .FieldType = "TEXTO", .CompareOperator = "Igual a", .HelpId = New CLS_HELP().GetHelpId("AYUDA-Anios")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Mes: ", .FilterName = "@MES", .FieldType = "TEXTO", .CompareOperator = "Igual a"},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Modulo: ", .FilterName = "@MODULO", .FieldType = "TEXTO", .CompareOperator = "Igual a"}
                                                                    }
            ' Two values: {0}="PROC_VISORES_SAT_LAST_UPDATE" and {1}=RPT_VISORES_SAT_MASTER.
            Dim reportQuery = String.Format(My.Resources.Resources.Get_Dashboard_VisoresSAT_Detail, "PROC_VISORES_SAT_LAST_UPDATE", ReportDashboardVisoresSATMaster)
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATDetail, reportQuery, filtros, "Reporte que permite visualizar los CFDI's del modulo")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the monitor report, filtered only by an initial and final year.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisoresSATMonitor() As Integer
        Dim reportId As Integer
        Try
            ' Both prompts are NUMERO, mandatory and linked to the "AYUDA-Anios" help.
            Dim filtros As New List(Of CLS_ReportQuestionInfo) From {
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Año Inicial: ", .FilterName = "@ANIO_INICIO", .FieldType = "NUMERO", .CompareOperator = "Igual a", .HelpId = New CLS_HELP().GetHelpId("AYUDA-Anios")},
                                                                     New CLS_ReportQuestionInfo() With {.Obligatorio = True, .DefaultValue = "", .FilterPrompt = "Año Final: ", .FilterName = "@ANIO_FINAL", .FieldType = "NUMERO", .CompareOperator = "Igual a", .HelpId = New CLS_HELP().GetHelpId("AYUDA-Anios")}
                                                                    }
            ' Four values: {0}=RPT_VISORES_SAT_VERSUS_SUMMARY, {1} and {2} are the fixed names
            ' "Dashboard_Visores_SAT_Versus_Ingreso_Egreso" and
            ' "Dashboard_Visores_SAT_Versus_Pago", and {3}=RPT_VISORES_SAT_REGIMENES_APLICABLES.
            Dim reportQuery = String.Format(My.Resources.Resources.Get_Dashboard_VisoresSAT_Monitor, ReportDashboardVisoresSATVersus, "Dashboard_Visores_SAT_Versus_Ingreso_Egreso", "Dashboard_Visores_SAT_Versus_Pago", ReportDashboardVisoresSATRegimenesAplicables)
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATMonitor, reportQuery, filtros, "Reporte que permite comprobar cada visor del SAT mediante un estatus de cuadre")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Builds its query inline instead of from a resource, and registers it without filters.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisoresSATLastUpdate() As Integer
        Dim reportId As Integer
        Try
            ' Each AppendLine ends with a line break, so the four statements reach the data layer
            ' as separate lines.
            Dim reportQuery As New System.Text.StringBuilder
            ' A SQL line comment, so it is part of the stored text but not executed.
            reportQuery.AppendLine("--VERSION: !V1.0.0")
            reportQuery.AppendLine("DECLARE @LAST_UPDATE DATE")
            ' String.Format yields "EXEC usp_PROC_VISORES_SAT_LAST_UPDATE @LAST_UPDATE_DATE =
            ' @LAST_UPDATE OUTPUT". The procedure writes its result into the DATE variable
            ' declared on the line before.
            reportQuery.AppendLine(String.Format("EXEC usp_{0} @LAST_UPDATE_DATE = @LAST_UPDATE OUTPUT", "PROC_VISORES_SAT_LAST_UPDATE"))
            ' Returns that single value as one row with one column, FECHA_DE_CORTE. The value is
            ' NULL if the procedure leaves the variable unset.
            reportQuery.AppendLine("SELECT @LAST_UPDATE [FECHA_DE_CORTE]")
            ' This uses the three-argument overload of GetOrCreateReport, which takes no filter
            ' list.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATLastUpdate, reportQuery.ToString, "Reporte que obtiene la fecha de corte del visor del regimen simplificado de confianza")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

    ''' <summary>
    ''' Registers the regimes report without filters. The group method calls it first among the
    ''' Visores reports.
    ''' </summary>
    Public Function GetOrCreateReportDashboardVisoresSATRegimenesAplicables() As Integer
        Dim reportId As Integer
        Try
            ' Only {0} is supplied, as "VisoresSATData_ENC", so the template's literal braces must
            ' be doubled.
            Dim reportQuery As String = String.Format(My.Resources.Resources.Get_Dashboard_VisoresSAT_Regimenes_Aplicables, "VisoresSATData_ENC")
            ' Same three-argument overload as the last-update report: name, query and description
            ' only.
            reportId = (New CLS_ReportsDAL).GetOrCreateReport(ReportDashboardVisoresSATRegimenesAplicables, reportQuery, "Genera los regimenes aplicables para los visores SAT")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
        Return reportId
    End Function

#End Region

#Region "Helpers"
    ''' <summary>
    ''' Creates the lookup helpers in sequence: origin, the two CFDI-type variants, then the two
    ''' year ranges. An exception in one stops the calls after it, and the ids returned are
    ''' discarded.
    ''' </summary>
    Public Sub CreateGroupHelpers()
        'FILTROS
        GetOrCreateHelpergOrigenClientesYProveedores()
        GetOrCreateHelpergTipoCFDIIngresoEgresoPago()
        GetOrCreateHelpergTipoCFDIIngresoEgreso()
        ' Example: minimum 2022 and maximum 0, so the filter becomes NumeroAnio >= 2022 and
        ' NumeroAnio <= YEAR(GETDATE()). It is stored under helper "FiltradoVisorER_IE" with
        ' filter "FiltroAAnioEntreVisorER_IE".
        GetOrCreateHelperEjercicioEntre(2022, 0, "FiltradoVisorER_IE", "FiltroAAnioEntreVisorER_IE")
        ' Same shape, starting at 2023, under "FiltradoVisorER_P" and "FiltroAAnioEntreVisorER_P".
        GetOrCreateHelperEjercicioEntre(2023, 0, "FiltradoVisorER_P", "FiltroAAnioEntreVisorER_P")
    End Sub

    ''' <summary>
    ''' Builds a year-range helper over the "Anios" table. Zero for either bound is replaced by the
    ''' SQL expression YEAR(GETDATE()), so that bound follows the current year when the filter runs.
    ''' Any other value, negative included, is written as its decimal text.
    ''' </summary>
    Public Function GetOrCreateHelperEjercicioEntre(ejercicioMin As Integer, ejercicioMax As Integer, helperName As String, filterName As String) As Integer
        Try
            Dim ejercicioMinString As String = ejercicioMin.ToString
            ' Only exactly zero triggers the substitution; min 0 and max 0 give a range of just
            ' the current year.
            If ejercicioMin = 0 Then
                ejercicioMinString = "YEAR(GETDATE())"
            End If
            Dim ejercicioMaxString As String = ejercicioMax.ToString
            If ejercicioMax = 0 Then
                ejercicioMaxString = "YEAR(GETDATE())"
            End If
            ' GetOrCreateFilter is evaluated first, inside the object initializer. Its id becomes
            ' FilterId of the CLS_TabEstInfo, which then goes with table "Anios" and helperName to
            ' GetOrCreateHelper. The helper shows one column, NumeroAnio, headed "Ejercicio".
            Return GetOrCreateHelper("Anios", New CLS_TabEstInfo With {.Header1 = "Ejercicio",
                                     .Field1 = "NumeroAnio",
                                     .FilterId = GetOrCreateFilter(filterName, "Anios", New List(Of CLS_TemplateFilters_Detail) From {
                                         New CLS_TemplateFilters_Detail() With {.FieldName = "NumeroAnio", .FieldDescription = "NumeroAnio", .FieldBookType = "NUMERO", .DefValue = ejercicioMinString.ToString, .SectionType = "E", .Concatena = "Y", .[Operator] = ">="},
                                         New CLS_TemplateFilters_Detail() With {.FieldName = "NumeroAnio", .FieldDescription = "NumeroAnio", .FieldBookType = "NUMERO", .DefValue = ejercicioMaxString.ToString, .SectionType = "E", .Concatena = "Y", .[Operator] = "<="}
                                     })
                    }, helperName)
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Builds the "gOrigen" helper named "FiltradoSinNomina". Its filter "FiltroAOrigenSN" has two
    ''' rows matching Nombre = "Clientes" and Nombre = "Proveedores", both with Concatena "O".
    ''' </summary>
    Public Function GetOrCreateHelpergOrigenClientesYProveedores() As Integer
        Try
            ' The filter id is fetched while the initializer runs, before GetOrCreateHelper is
            ' called. The helper lists Nombre and Descripcion columns under the same headers.
            Return GetOrCreateHelper("gOrigen",
                               New CLS_TabEstInfo() With {
                                  .Header1 = "Nombre", .Field1 = "Nombre",
                                  .Header2 = "Descripcion", .Field2 = "Descripcion",
                                  .FilterId = GetOrCreateFilter("FiltroAOrigenSN", "gOrigen", New List(Of CLS_TemplateFilters_Detail) From {
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Clientes", .SectionType = "E", .Concatena = "O", .[Operator] = "="},
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Proveedores", .SectionType = "E", .Concatena = "O", .[Operator] = "="}
                                             })},
                        "FiltradoSinNomina")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Builds the "gTipoComprobante" helper named "FiltradoIEP" with filter "FiltroATipoCFDIIEP".
    ''' It has three rows matching Nombre "Ingreso", "Egreso" and "Pago", each joined with Concatena
    ''' "O".
    ''' </summary>
    Public Function GetOrCreateHelpergTipoCFDIIngresoEgresoPago() As Integer
        Try
            ' The table and helper name joined after "AYUDA-" give the help key the Visores
            ' reports look up for their CFDI-type prompts.
            Return GetOrCreateHelper("gTipoComprobante",
                               New CLS_TabEstInfo() With {
                                  .Header1 = "Nombre", .Field1 = "Nombre",
                                  .Header2 = "Descripcion", .Field2 = "Descripcion",
                                  .FilterId = GetOrCreateFilter("FiltroATipoCFDIIEP", "gTipoComprobante", New List(Of CLS_TemplateFilters_Detail) From {
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Ingreso", .SectionType = "E", .Concatena = "O", .[Operator] = "="},
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Egreso", .SectionType = "E", .Concatena = "O", .[Operator] = "="},
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Pago", .SectionType = "E", .Concatena = "O", .[Operator] = "="}
                                             })},
                        "FiltradoIEP")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function
    ''' <summary>
    ''' Same table and columns as the method above, but named "FiltradoIE", with filter
    ''' "FiltroATipoCFDIIE" holding only the "Ingreso" and "Egreso" rows.
    ''' </summary>
    Public Function GetOrCreateHelpergTipoCFDIIngresoEgreso() As Integer
        Try
            ' Shares table "gTipoComprobante" with the three-value helper. Only the helper name
            ' and filter name tell the two apart.
            Return GetOrCreateHelper("gTipoComprobante",
                               New CLS_TabEstInfo() With {
                                  .Header1 = "Nombre", .Field1 = "Nombre",
                                  .Header2 = "Descripcion", .Field2 = "Descripcion",
                                  .FilterId = GetOrCreateFilter("FiltroATipoCFDIIE", "gTipoComprobante", New List(Of CLS_TemplateFilters_Detail) From {
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Ingreso", .SectionType = "E", .Concatena = "O", .[Operator] = "="},
                                                                New CLS_TemplateFilters_Detail() With {.FieldName = "Nombre", .FieldDescription = "Nombre", .FieldBookType = "TEXTO", .DefValue = "Egreso", .SectionType = "E", .Concatena = "O", .[Operator] = "="}
                                             })},
                        "FiltradoIE")
        Catch ex As Exception
            Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

#End Region

End Class
End Namespace
