namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string Cuadres {
            get {
                return ResourceManager.GetString("Cuadres", resourceCulture);
            }
        }
        
        internal static string SP_BulkInsertToTables {
            get {
                return ResourceManager.GetString("SP_BulkInsertToTables", resourceCulture);
            }
        }
        
        internal static string SP_REPORT_EGRESOS_EVVETRA {
            get {
                return ResourceManager.GetString("SP_REPORT_EGRESOS_EVVETRA", resourceCulture);
            }
        }
        
        internal static string SP_RPT_PAGOSAUDITANET {
            get {
                return ResourceManager.GetString("SP_RPT_PAGOSAUDITANET", resourceCulture);
            }
        }
        
        internal static string SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET {
            get {
                return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET", resourceCulture);
            }
        }
        
        internal static string scr_CorreccionDuplicadosDocRel {
            get {
                return ResourceManager.GetString("scr_CorreccionDuplicadosDocRel", resourceCulture);
            }
        }
        
        internal static byte[] UsoCFDI4_0 {
            get {
                return ((byte[])(ResourceManager.GetObject("UsoCFDI4_0", resourceCulture)));
            }
        }
        
        internal static string Dash_EmpresaVsSATAnual {
            get {
                return ResourceManager.GetString("Dash_EmpresaVsSATAnual", resourceCulture);
            }
        }
        
        internal static string Dash_MetadatosVSCFDI {
            get {
                return ResourceManager.GetString("Dash_MetadatosVSCFDI", resourceCulture);
            }
        }
        
        internal static string Dashboard_AN_CFDI_Parcialidades {
            get {
                return ResourceManager.GetString("Dashboard_AN_CFDI_Parcialidades", resourceCulture);
            }
        }
        
        internal static string Dashboard_AN_Clave_Producto_Servicio {
            get {
                return ResourceManager.GetString("Dashboard_AN_Clave_Producto_Servicio", resourceCulture);
            }
        }
        
        internal static string Dashboard_AN_Uso_CFDI_General {
            get {
                return ResourceManager.GetString("Dashboard_AN_Uso_CFDI_General", resourceCulture);
            }
        }
        
        internal static string Dashboard_AN_Uso_CFDI_Incidencias {
            get {
                return ResourceManager.GetString("Dashboard_AN_Uso_CFDI_Incidencias", resourceCulture);
            }
        }
        
        internal static string Dashboard_ClaveProdServ_ComprasVentas {
            get {
                return ResourceManager.GetString("Dashboard_ClaveProdServ_ComprasVentas", resourceCulture);
            }
        }
        
        internal static string Dashboard_ClaveProdServ_ComprasVentas_80_20 {
            get {
                return ResourceManager.GetString("Dashboard_ClaveProdServ_ComprasVentas_80_20", resourceCulture);
            }
        }
        
        internal static string Dashboard_ERPvsAuditaNET {
            get {
                return ResourceManager.GetString("Dashboard_ERPvsAuditaNET", resourceCulture);
            }
        }
        
        internal static string Dashboard_Visor_Versus_Metadatos {
            get {
                return ResourceManager.GetString("Dashboard_Visor_Versus_Metadatos", resourceCulture);
            }
        }
        
        internal static string EventRegisterName {
            get {
                return ResourceManager.GetString("EventRegisterName", resourceCulture);
            }
        }
        
        internal static string EventSource {
            get {
                return ResourceManager.GetString("EventSource", resourceCulture);
            }
        }
        
        internal static string MonitorConfigFileName {
            get {
                return ResourceManager.GetString("MonitorConfigFileName", resourceCulture);
            }
        }
        
        internal static string ProgramDescription {
            get {
                return ResourceManager.GetString("ProgramDescription", resourceCulture);
            }
        }
        
        internal static string ProgramName {
            get {
                return ResourceManager.GetString("ProgramName", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap auditanetICON {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("auditanetICON", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Auditar {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Auditar", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Busqueda_Avanzada_SAT {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Busqueda_Avanzada_SAT", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Chart {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Chart", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Configuration_Wizard {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Configuration_Wizard", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Descarga_e_importacion {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Descarga_e_importacion", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap EmptyTableRowSeparator_32x32 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("EmptyTableRowSeparator_32x32", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap ImportacionDescarga {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("ImportacionDescarga", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap Reports_icon {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Reports_icon", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap XML_Data_2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("XML_Data_2", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap analisis_de_metadatos {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("analisis_de_metadatos", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap analisis_metados_descargados {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("analisis_metados_descargados", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap auditanetBackground {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("auditanetBackground", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap auditar_nomina {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("auditar_nomina", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap catalogode_clasificacion_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("catalogode_clasificacion_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap cfdi_emitido {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("cfdi_emitido", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap cfdi_general {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("cfdi_general", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap cfdi_incidencias {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("cfdi_incidencias", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap cfdi_recibido {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("cfdi_recibido", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap client_80_20 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("client_80_20", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap clientes {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("clientes", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap complementos_pago_emitidos {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("complementos_pago_emitidos", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap complementos_pago_recibidos {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("complementos_pago_recibidos", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap comprobantes_cancelados {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("comprobantes_cancelados", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap comprobantes_de_pago {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("comprobantes_de_pago", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap comprobantes_importados_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("comprobantes_importados_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap comprobantes_rango {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("comprobantes_rango", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap configuracion_fiel {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("configuracion_fiel", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap configuracion_general {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("configuracion_general", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap datos_dela_empresa {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("datos_dela_empresa", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap descarga_de_solicitudes {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("descarga_de_solicitudes", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap descarga_por_navegador {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("descarga_por_navegador", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap envio_de_solicitud {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("envio_de_solicitud", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap excel_sheet {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("excel_sheet", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap fechas_analizadas {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("fechas_analizadas", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap historial_de_solicitudes {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("historial_de_solicitudes", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap import_box {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("import_box", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap importacion_2000 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("importacion_2000", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap importacion_solicitudes {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("importacion_solicitudes", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap ingr_egre {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("ingr_egre", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap monitor_multiempresa {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("monitor_multiempresa", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap monitor_solicitudes {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("monitor_solicitudes", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap nominas_importadas_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("nominas_importadas_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap paq_down {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("paq_down", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap pdf_v {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("pdf_v", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap per_ded_sumarizados {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("per_ded_sumarizados", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap percepciones_y_deducciones {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("percepciones_y_deducciones", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap procesos_iniciales {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("procesos_iniciales", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap product_service {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("product_service", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap productos {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("productos", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap productos_por_proveedor {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("productos_por_proveedor", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap proveedores {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("proveedores", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap recibo_de_nomina_duplicados {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("recibo_de_nomina_duplicados", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap recibos_nomina_detallados {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("recibos_nomina_detallados", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap report_comp_80 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("report_comp_80", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap report_ven_80 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("report_ven_80", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap report_vent {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("report_vent", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_anual_clienteproveedor {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_anual_clienteproveedor", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_anual_productos_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_anual_productos_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_compras_anual {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_compras_anual", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_devolucion_iva_sar {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_devolucion_iva_sar", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_empresa_vs_sat_anual {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_empresa_vs_sat_anual", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap reporte_proveedores8020 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("reporte_proveedores8020", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap resumen_anual_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("resumen_anual_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap resumen_de_descargas {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("resumen_de_descargas", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap resumenanual_de_pagos {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("resumenanual_de_pagos", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap sheets {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("sheets", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap simple_excel {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("simple_excel", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap simple_pdf {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("simple_pdf", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap simple_report {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("simple_report", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap simple_xml {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("simple_xml", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap sync {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("sync", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap trabajadores {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("trabajadores", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap verificacion_cancelados_sat {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("verificacion_cancelados_sat", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap verificacion_tablas {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("verificacion_tablas", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap xml {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("xml", resourceCulture)));
            }
        }
        
        internal static string sp_AuditaNet_ComprobantesSAT {
            get {
                return ResourceManager.GetString("sp_AuditaNet_ComprobantesSAT", resourceCulture);
            }
        }
        
        internal static string sp_AuditaNet_ComplementosPagoSAT {
            get {
                return ResourceManager.GetString("sp_AuditaNet_ComplementosPagoSAT", resourceCulture);
            }
        }
        
        internal static string usp_RPT_AUDITANET_RANGOFECHA {
            get {
                return ResourceManager.GetString("usp_RPT_AUDITANET_RANGOFECHA", resourceCulture);
            }
        }
        
        internal static string scr_CorreccionPagosId {
            get {
                return ResourceManager.GetString("scr_CorreccionPagosId", resourceCulture);
            }
        }
        
        internal static string scr_ComprobantesAuditaNet_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_ComprobantesAuditaNet_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string scr_ComprobantesGuardata_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_ComprobantesGuardata_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string scr_PagosAuditaNet_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_PagosAuditaNet_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string scr_PagosGuardata_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_PagosGuardata_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string scr_NotasCreditoAuditaNet_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_NotasCreditoAuditaNet_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string scr_NotasCreditoGuardata_Cancelaciones {
            get {
                return ResourceManager.GetString("scr_NotasCreditoGuardata_Cancelaciones", resourceCulture);
            }
        }
        
        internal static string script_SATProcessTABLES {
            get {
                return ResourceManager.GetString("script_SATProcessTABLES", resourceCulture);
            }
        }
        
        internal static string script_CreateTablesLN {
            get {
                return ResourceManager.GetString("script_CreateTablesLN", resourceCulture);
            }
        }
        
        internal static string UpdateOrInsertLN {
            get {
                return ResourceManager.GetString("UpdateOrInsertLN", resourceCulture);
            }
        }
        
        internal static string fn_Articulo69_EstatusRFC {
            get {
                return ResourceManager.GetString("fn_Articulo69_EstatusRFC", resourceCulture);
            }
        }
        
        internal static string BodyListasNegrasResumen {
            get {
                return ResourceManager.GetString("BodyListasNegrasResumen", resourceCulture);
            }
        }
        
        internal static string usp_RPT_PAGOS_ERP {
            get {
                return ResourceManager.GetString("usp_RPT_PAGOS_ERP", resourceCulture);
            }
        }
        
        internal static string sp_PAGOSERP_CONCILIAR {
            get {
                return ResourceManager.GetString("sp_PAGOSERP_CONCILIAR", resourceCulture);
            }
        }
        
        internal static string usp_RPT_PAGOSERP_AUDITANET {
            get {
                return ResourceManager.GetString("usp_RPT_PAGOSERP_AUDITANET", resourceCulture);
            }
        }
        
        internal static string usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET {
            get {
                return ResourceManager.GetString("usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET", resourceCulture);
            }
        }
        
        internal static string usp_RPT_PAGOS_AUDITANET {
            get {
                return ResourceManager.GetString("usp_RPT_PAGOS_AUDITANET", resourceCulture);
            }
        }
        
        internal static string usp_RPT_REPORTERESUMIDOANUALPAGOS {
            get {
                return ResourceManager.GetString("usp_RPT_REPORTERESUMIDOANUALPAGOS", resourceCulture);
            }
        }
        
        internal static string usp_RPT_ERPPAGOSEJECUTIVO {
            get {
                return ResourceManager.GetString("usp_RPT_ERPPAGOSEJECUTIVO", resourceCulture);
            }
        }
        
        internal static string usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS {
            get {
                return ResourceManager.GetString("usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS", resourceCulture);
            }
        }
        
        internal static string usp_REPORTEPARCIALIDADESPAGOS {
            get {
                return ResourceManager.GetString("usp_REPORTEPARCIALIDADESPAGOS", resourceCulture);
            }
        }
        
        internal static string usp_CONCILIACIONMANUAL_GETPENDIENTES {
            get {
                return ResourceManager.GetString("usp_CONCILIACIONMANUAL_GETPENDIENTES", resourceCulture);
            }
        }
        
        internal static string usp_CONCILIACIONMANUAL_GETSUGERENCIAS {
            get {
                return ResourceManager.GetString("usp_CONCILIACIONMANUAL_GETSUGERENCIAS", resourceCulture);
            }
        }
        
        internal static string usp_CONCILIACIONMANUAL_MAKECONCILIACION {
            get {
                return ResourceManager.GetString("usp_CONCILIACIONMANUAL_MAKECONCILIACION", resourceCulture);
            }
        }
        
        internal static string GetFacturasCliente {
            get {
                return ResourceManager.GetString("GetFacturasCliente", resourceCulture);
            }
        }
        
        internal static string GetFacturasSupplier {
            get {
                return ResourceManager.GetString("GetFacturasSupplier", resourceCulture);
            }
        }
        
        internal static string GetProductsClient {
            get {
                return ResourceManager.GetString("GetProductsClient", resourceCulture);
            }
        }
        
        internal static string GetProductsSupplier {
            get {
                return ResourceManager.GetString("GetProductsSupplier", resourceCulture);
            }
        }
        
        internal static string Get_Dashboard_AN_CFDI_Parcialidades {
            get {
                return ResourceManager.GetString("Get_Dashboard_AN_CFDI_Parcialidades", resourceCulture);
            }
        }
        
        internal static string Get_Dashboard_AN_Clave_Producto_Servicio {
            get {
                return ResourceManager.GetString("Get_Dashboard_AN_Clave_Producto_Servicio", resourceCulture);
            }
        }
        
        internal static string Get_Dashboard_AN_Uso_CFDI_Common {
            get {
                return ResourceManager.GetString("Get_Dashboard_AN_Uso_CFDI_Common", resourceCulture);
            }
        }
        
        internal static string Get_Report_Analisis_Descargado {
            get {
                return ResourceManager.GetString("Get_Report_Analisis_Descargado", resourceCulture);
            }
        }
        
        internal static string Get_Report_ClaveProdServ_ComprasVentas {
            get {
                return ResourceManager.GetString("Get_Report_ClaveProdServ_ComprasVentas", resourceCulture);
            }
        }
        
        internal static string Get_Report_ClaveProdServ_ComprasVentas_DescripcionProdServ_80_20 {
            get {
                return ResourceManager.GetString("Get_Report_ClaveProdServ_ComprasVentas_DescripcionProdServ_80_20", resourceCulture);
            }
        }
        
        internal static string Get_Report_ClaveProdServ_ComprasVentas_EntidadesFederativas_80_20 {
            get {
                return ResourceManager.GetString("Get_Report_ClaveProdServ_ComprasVentas_EntidadesFederativas_80_20", resourceCulture);
            }
        }
        
        internal static string Get_Report_ClaveProdServ_ComprasVentas_RFCRazones_80_20 {
            get {
                return ResourceManager.GetString("Get_Report_ClaveProdServ_ComprasVentas_RFCRazones_80_20", resourceCulture);
            }
        }
        
        internal static string Get_Subset_AN_Tipo_Relacion_Detail {
            get {
                return ResourceManager.GetString("Get_Subset_AN_Tipo_Relacion_Detail", resourceCulture);
            }
        }
        
        internal static string Get_Subset_AN_Tipo_Relacion_Main {
            get {
                return ResourceManager.GetString("Get_Subset_AN_Tipo_Relacion_Main", resourceCulture);
            }
        }
        
        internal static string Get_Visor_gMetadatos {
            get {
                return ResourceManager.GetString("Get_Visor_gMetadatos", resourceCulture);
            }
        }
        
        internal static string RPT_PagosERPvsAuditaNET {
            get {
                return ResourceManager.GetString("RPT_PagosERPvsAuditaNET", resourceCulture);
            }
        }
        
        internal static string RPT_USP_GetDeduccionesAuditaNET {
            get {
                return ResourceManager.GetString("RPT_USP_GetDeduccionesAuditaNET", resourceCulture);
            }
        }
        
        internal static string RPT_USP_GetPercepcionesAuditaNET {
            get {
                return ResourceManager.GetString("RPT_USP_GetPercepcionesAuditaNET", resourceCulture);
            }
        }
        
        internal static string RPT_USP_GetReciboNomina {
            get {
                return ResourceManager.GetString("RPT_USP_GetReciboNomina", resourceCulture);
            }
        }
        
        internal static string ReporteComparativo_Cliente_Proveedor {
            get {
                return ResourceManager.GetString("ReporteComparativo_Cliente_Proveedor", resourceCulture);
            }
        }
        
        internal static string SP_AUD_GETIMPUESTOSXCOMPROBANTE {
            get {
                return ResourceManager.GetString("SP_AUD_GETIMPUESTOSXCOMPROBANTE", resourceCulture);
            }
        }
        
        internal static string SP_GetQRCode {
            get {
                return ResourceManager.GetString("SP_GetQRCode", resourceCulture);
            }
        }
        
        internal static string SP_get_Company_Info {
            get {
                return ResourceManager.GetString("SP_get_Company_Info", resourceCulture);
            }
        }
        
        internal static string aud_query_productosanual {
            get {
                return ResourceManager.GetString("aud_query_productosanual", resourceCulture);
            }
        }
        
        internal static string rpt_aud_DevolucionIVASAT {
            get {
                return ResourceManager.GetString("rpt_aud_DevolucionIVASAT", resourceCulture);
            }
        }
        
        internal static string scr_AuditaNET_BusquedaAvanzada {
            get {
                return ResourceManager.GetString("scr_AuditaNET_BusquedaAvanzada", resourceCulture);
            }
        }
        
        internal static string scr_AuditaNET_ResumenMensualCancelados {
            get {
                return ResourceManager.GetString("scr_AuditaNET_ResumenMensualCancelados", resourceCulture);
            }
        }
        
        internal static string scr_AuditaNet_ResumenMensual {
            get {
                return ResourceManager.GetString("scr_AuditaNet_ResumenMensual", resourceCulture);
            }
        }
        
        internal static string scr_Auditar2 {
            get {
                return ResourceManager.GetString("scr_Auditar2", resourceCulture);
            }
        }
        
        internal static string scr_Auditar3 {
            get {
                return ResourceManager.GetString("scr_Auditar3", resourceCulture);
            }
        }
        
        internal static string scr_Auditar4 {
            get {
                return ResourceManager.GetString("scr_Auditar4", resourceCulture);
            }
        }
        
        internal static string scr_AuditarConImpuestos {
            get {
                return ResourceManager.GetString("scr_AuditarConImpuestos", resourceCulture);
            }
        }
        
        internal static string scr_AuditarNomina {
            get {
                return ResourceManager.GetString("scr_AuditarNomina", resourceCulture);
            }
        }
        
        internal static string scr_Auditar_FenreVik {
            get {
                return ResourceManager.GetString("scr_Auditar_FenreVik", resourceCulture);
            }
        }
        
        internal static string scr_ComprobantesDetalladoSAT {
            get {
                return ResourceManager.GetString("scr_ComprobantesDetalladoSAT", resourceCulture);
            }
        }
        
        internal static string scr_Create_NonClustered_Indexes {
            get {
                return ResourceManager.GetString("scr_Create_NonClustered_Indexes", resourceCulture);
            }
        }
        
        internal static string scr_Guardata_BusquedaAvanzada {
            get {
                return ResourceManager.GetString("scr_Guardata_BusquedaAvanzada", resourceCulture);
            }
        }
        
        internal static string scr_ResumenAnual {
            get {
                return ResourceManager.GetString("scr_ResumenAnual", resourceCulture);
            }
        }
        
        internal static string scr_ResumenAnualPagos {
            get {
                return ResourceManager.GetString("scr_ResumenAnualPagos", resourceCulture);
            }
        }
        
        internal static string scr_ResumenAnualPagos2 {
            get {
                return ResourceManager.GetString("scr_ResumenAnualPagos2", resourceCulture);
            }
        }
        
        internal static string usp_RPT_AuditanetRetenciones {
            get {
                return ResourceManager.GetString("usp_RPT_AuditanetRetenciones", resourceCulture);
            }
        }
        
        internal static string usp_RPT_ComprobantesPendientesImportarMetadatos {
            get {
                return ResourceManager.GetString("usp_RPT_ComprobantesPendientesImportarMetadatos", resourceCulture);
            }
        }
        
        internal static string usp_RPT_GET_COMERCIOEXTERIORSAT {
            get {
                return ResourceManager.GetString("usp_RPT_GET_COMERCIOEXTERIORSAT", resourceCulture);
            }
        }
        
        internal static string usp_RPT_GET_FACTURABYPAGOSSAT {
            get {
                return ResourceManager.GetString("usp_RPT_GET_FACTURABYPAGOSSAT", resourceCulture);
            }
        }
        
        internal static string usp_RPT_GET_PAGOSSAT {
            get {
                return ResourceManager.GetString("usp_RPT_GET_PAGOSSAT", resourceCulture);
            }
        }
        
        internal static string usp_RPT_MetadatosVSCFDI {
            get {
                return ResourceManager.GetString("usp_RPT_MetadatosVSCFDI", resourceCulture);
            }
        }
        
        internal static string usp_TruncateTable {
            get {
                return ResourceManager.GetString("usp_TruncateTable", resourceCulture);
            }
        }
        
        internal static byte[] Ventas_Cliente_80_20 {
            get {
                return ((byte[])(ResourceManager.GetObject("Ventas_Cliente_80_20", resourceCulture)));
            }
        }
        
        internal static byte[] Compras_Proveedores_80_20 {
            get {
                return ((byte[])(ResourceManager.GetObject("Compras_Proveedores_80_20", resourceCulture)));
            }
        }
        
        internal static byte[] Ventas_Totales03 {
            get {
                return ((byte[])(ResourceManager.GetObject("Ventas_Totales03", resourceCulture)));
            }
        }
        
        internal static byte[] Compras_Totales02 {
            get {
                return ((byte[])(ResourceManager.GetObject("Compras_Totales02", resourceCulture)));
            }
        }
        
        internal static byte[] ResumenIngresoVsEgreso01 {
            get {
                return ((byte[])(ResourceManager.GetObject("ResumenIngresoVsEgreso01", resourceCulture)));
            }
        }
        
        internal static byte[] Ventas_producto_80_20 {
            get {
                return ((byte[])(ResourceManager.GetObject("Ventas_producto_80_20", resourceCulture)));
            }
        }
        
        internal static byte[] Compras_Producto_80_20_04 {
            get {
                return ((byte[])(ResourceManager.GetObject("Compras_Producto_80_20_04", resourceCulture)));
            }
        }
        
        internal static byte[] ReportComparativoClientes {
            get {
                return ((byte[])(ResourceManager.GetObject("ReportComparativoClientes", resourceCulture)));
            }
        }
        
        internal static byte[] ReportComparativoSuppliers {
            get {
                return ((byte[])(ResourceManager.GetObject("ReportComparativoSuppliers", resourceCulture)));
            }
        }
        
        internal static byte[] rpt_aud_products01_0_2 {
            get {
                return ((byte[])(ResourceManager.GetObject("rpt_aud_products01_0_2", resourceCulture)));
            }
        }
        
        internal static string CuboProductos {
            get {
                return ResourceManager.GetString("CuboProductos", resourceCulture);
            }
        }
        
        internal static string Get_ReportePaper {
            get {
                return ResourceManager.GetString("Get_ReportePaper", resourceCulture);
            }
        }
        
        internal static string Get_ReportePaper02 {
            get {
                return ResourceManager.GetString("Get_ReportePaper02", resourceCulture);
            }
        }
        
        internal static byte[] RPT_Paper14 {
            get {
                return ((byte[])(ResourceManager.GetObject("RPT_Paper14", resourceCulture)));
            }
        }
        
        internal static string script_gMaestraSAT_NUM_DOCs {
            get {
                return ResourceManager.GetString("script_gMaestraSAT_NUM_DOCs", resourceCulture);
            }
        }
        
        internal static string AuditoriaNuevo_OPT {
            get {
                return ResourceManager.GetString("AuditoriaNuevo_OPT", resourceCulture);
            }
        }
    }
}
