Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' The SAT viewers' dashboards (general regime: VisorSAT; simplified regime: VisoresSAT) and their
    ''' buttons, stored from this library's dashboard resources through CLS_Dashboards_DAL. The names
    ''' are those the satellites' menus and the viewers' reports look up.
    ''' </summary>
    Public Class CLS_DashboardsBAL

        Public Const DashboardVisorSAT As String = "Dashboard_Visor_Ingreso_SAT_AuditaNet"
        Public Const DashboardVisorVersus As String = "Dashboard_Visor_Ingreso_SAT_Versus"
        Public Const DashboardVisorDetalleMensual As String = "Dashboard_Visor_General_SAT_Det_Mensual"
        Public Const DashboardVisorVersusTotalizado As String = "Dashboard_Visor_General_SAT_Versus_Totalizado"
        Public Const DashboardVisoresMonitor As String = "Dashboard_Visores_SAT_Monitor_Global"
        Public Const DashboardVisoresVersusIngresoEgreso As String = "Dashboard_Visores_SAT_Versus_Ingreso_Egreso"
        Public Const DashboardVisoresVersusPago As String = "Dashboard_Visores_SAT_Versus_Pago"
        Public Const DashboardVisoresDetalleIngresoEgreso As String = "Dashboard_Visores_SAT_Detalle_Mensual_Ingreso_Egreso"
        Public Const DashboardVisoresDetallePago As String = "Dashboard_Visores_SAT_Detalle_Mensual_Pago"

        Private ReadOnly DAL As New CLS_Dashboards_DAL

        Private Shared Function Question(name As String, prompt As String, fieldType As String) As CLS_DashboardQuestionInfo
            Return New CLS_DashboardQuestionInfo With {.Obligatorio = True, .DefaultValue = "", .FilterName = name, .FilterPrompt = prompt, .FieldType = fieldType, .CompareOperator = "Igual a"}
        End Function

        ''' <summary>The filters of the matching RPT_VISOR_SAT_* / RPT_VISORES_SAT_* reports (CLS_ReportsBAL).</summary>
        Private Shared Function Questions(ParamArray names As String()) As List(Of CLS_DashboardQuestionInfo)
            Return names.Select(Function(n) Question("@" & n, n.Replace("_", " ") & ": ",
                                                     If(n.StartsWith("FHA_"), "FECHA", If(n.StartsWith("ANIO"), "NUMERO", "TEXTO")))).ToList
        End Function

        Public Sub CreateGroupDashboardsVisorSAT()
            DAL.GetOrCreateDefaultDashboard(DashboardVisorSAT, My.Resources.Resources.Dashboard_Visor_SAT, Questions("TIPO", "ORIGEN", "FHA_INIT", "FHA_END"), "Visor de ingresos similar al del Portal SAT")
            DAL.GetOrCreateDefaultDashboard(DashboardVisorVersus, My.Resources.Resources.Dashboard_Visor_SAT_Versus, Questions("TIPO", "ORIGEN", "FHA_INIT", "FHA_END"), "Visor comparativo Portal SAT, AuditaNet & Guardata")
            DAL.GetOrCreateDefaultDashboard(DashboardVisorDetalleMensual, My.Resources.Resources.Dashboard_Visor_SAT_Detail, Questions("TIPO", "ORIGEN", "ANIO", "MES", "MODULO"), "Comprobantes del mes de un modulo")
            DAL.GetOrCreateDefaultDashboard(DashboardVisorVersusTotalizado, My.Resources.Resources.Dashboard_Visor_General_Totalizado_Versus_Anual, Questions("TIPO", "ORIGEN", "FHA_INIT", "FHA_END"), "Visor comparativo totalizado del regimen general")
        End Sub

        ''' <summary>The viewers of the general regime get the button that syncs them with the SAT portal.</summary>
        Public Sub CreateGroupProcessesDashboardsVisorSAT()
            For Each name In {DashboardVisorSAT, DashboardVisorVersus, DashboardVisorVersusTotalizado}
                GetOrCreateProcessSyncPortalSATVisorRegimenGeneral(New CLS_DashboardBAL().GetId(name), 0, "ANRM")
            Next
        End Sub

        Public Sub CreateGroupDashboardsVisoresSAT()
            DAL.GetOrCreateDefaultDashboard(DashboardVisoresMonitor, My.Resources.Resources.Dashboard_Visores_Monitor_Global, Questions("ANIO_INICIO", "ANIO_FINAL"), "Monitor de los visores del regimen simplificado de confianza")
            DAL.GetOrCreateDefaultDashboard(DashboardVisoresVersusIngresoEgreso, My.Resources.Resources.Dashboard_Visores_Emitidas_Recibidas_Ingreso_Egreso, Questions("ANIO_INICIO", "ANIO_FINAL", "ORIGEN", "TIPO_CFDI"), "Ingreso y egreso del regimen simplificado de confianza")
            DAL.GetOrCreateDefaultDashboard(DashboardVisoresVersusPago, My.Resources.Resources.Dashboard_Visores_Emitidas_Recibidas_Pago, Questions("ANIO_INICIO", "ANIO_FINAL", "ORIGEN", "TIPO_CFDI"), "Pago del regimen simplificado de confianza")
            DAL.GetOrCreateDefaultDashboard(DashboardVisoresDetalleIngresoEgreso, My.Resources.Resources.Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Ingreso_Egreso, Questions("FACTURA_DIRECCION", "TIPO_CFDI", "REGIMEN", "ANIO", "MES", "MODULO"), "Detalle mensual de ingreso y egreso")
            DAL.GetOrCreateDefaultDashboard(DashboardVisoresDetallePago, My.Resources.Resources.Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Pago, Questions("FACTURA_DIRECCION", "TIPO_CFDI", "REGIMEN", "ANIO", "MES", "MODULO"), "Detalle mensual de pagos")
        End Sub

        ''' <summary>Each versus viewer of the simplified regime opens its monthly detail with the selected row's values.</summary>
        Public Sub CreateGroupProcessesDashboardsVisoresSAT()
            Dim dashboardBAL As New CLS_DashboardBAL
            For Each pair In {({DashboardVisoresVersusIngresoEgreso, DashboardVisoresDetalleIngresoEgreso}), ({DashboardVisoresVersusPago, DashboardVisoresDetallePago})}
                DAL.GetOrCreateProcessIntoDashboard("CFDI", New CLS_ButtonInfo With {
                    .IdConfiguracion = dashboardBAL.GetId(pair(0)),
                    .Code = "OPENMONTH" & pair(1).ToUpperInvariant,
                    .Prompt = "Ver Comprobantes",
                    .Description = "Visualiza los comprobantes que componen el módulo",
                    .ProcessType = CLS_ButtonInfo.eType.Minetra,
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Dash,
                    .OptionTypeId = dashboardBAL.GetId(pair(1)).ToString,
                    .MinetraParameters = "FILTER_RESP01=&FACTURA_DIRECCION;FILTER_RESP02=&TIPO_CFDI;FILTER_RESP03=&REGIMEN;FILTER_RESP04=&ANIO;FILTER_RESP05=&MES;FILTER_RESP06=&MODULO",
                    .Order = 0})
            Next
        End Sub

        ''' <summary>Runs the satellite's program with the given parameters (ANRM: sync with the SAT portal).</summary>
        Public Function GetOrCreateProcessSyncPortalSATVisorRegimenGeneral(dashboardId As Integer, position As Short, exeParameters As String) As Integer
            Return DAL.GetOrCreateProcessIntoDashboard("BtnSyncSAT", New CLS_ButtonInfo With {
                .IdConfiguracion = dashboardId,
                .Code = "SYNCSATDASH",
                .Prompt = "Sincronizar Portal SAT",
                .Description = "Sincronizar el Portal Ingreso SAT",
                .ProcessType = CLS_ButtonInfo.eType.Exe,
                .ExeFullPath = LORVAVEX.EVRERA.[GLOBAL].SateliteProductName & ".exe",
                .ExeParameters = exeParameters,
                .Order = position})
        End Function
    End Class
End Namespace
