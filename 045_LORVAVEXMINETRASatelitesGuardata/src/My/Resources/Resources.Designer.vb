Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Guardata.Core.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aud_query_ImpSumarizado() As String
            Get
                Return ResourceManager.GetString("aud_query_ImpSumarizado", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aud_query_impuestos() As String
            Get
                Return ResourceManager.GetString("aud_query_impuestos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aud_query_impuestos_locales() As String
            Get
                Return ResourceManager.GetString("aud_query_impuestos_locales", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aud_query_ValorImpSumarizado() As String
            Get
                Return ResourceManager.GetString("aud_query_ValorImpSumarizado", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property aud_query_valorimpuestos() As String
            Get
                Return ResourceManager.GetString("aud_query_valorimpuestos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Barcode_Progress() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barcode_Progress", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Bitacora() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bitacora", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CatalogoPaises() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CatalogoPaises", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property CatalogosSAT() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CatalogosSAT", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property cfdi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cfdi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Chart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cloud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cloud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Company_icon2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Company_icon2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Compras_Producto_80_20_05() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Producto_80_20_05", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Compras_Producto_80_20_05_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Producto_80_20_05_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Compras_Proveedores_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Proveedores_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Compras_Proveedores_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Proveedores_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Compras_Totales02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Totales02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Compras_Totales02_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Totales02_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Configuration_Wizard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Configuration_Wizard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property content_tree_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("content_tree_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Dash_EmpresaVsSATAnual() As String
            Get
                Return ResourceManager.GetString("Dash_EmpresaVsSATAnual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visor_General_Totalizado_Versus_Anual() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visor_General_Totalizado_Versus_Anual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visor_SAT() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visor_SAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visor_SAT_Detail() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visor_SAT_Detail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visor_SAT_Versus() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visor_SAT_Versus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Ingreso_Egreso() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Ingreso_Egreso", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Pago() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visores_Emitidas_Recibidas_Detalle_Mensual_Pago", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visores_Emitidas_Recibidas_Ingreso_Egreso() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visores_Emitidas_Recibidas_Ingreso_Egreso", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visores_Emitidas_Recibidas_Pago() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visores_Emitidas_Recibidas_Pago", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dashboard_Visores_Monitor_Global() As String
            Get
                Return ResourceManager.GetString("Dashboard_Visores_Monitor_Global", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Documents_Check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Documents_Check_Out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check_Out", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Documents_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Documents_Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Search", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Drive_Cloud_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Drive_Cloud_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DuplicadosGMaestra() As String
            Get
                Return ResourceManager.GetString("DuplicadosGMaestra", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property email_templates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("email_templates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EquivalenciasGuardata() As String
            Get
                Return ResourceManager.GetString("EquivalenciasGuardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExportXML() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExportXML", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FondoGuardata() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FondoGuardata", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Function_SQL_DateFromParts() As String
            Get
                Return ResourceManager.GetString("Function_SQL_DateFromParts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Function_SQL_EOMonth() As String
            Get
                Return ResourceManager.GetString("Function_SQL_EOMonth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Function_SQL_Limit_Precision() As String
            Get
                Return ResourceManager.GetString("Function_SQL_Limit_Precision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Function_SQL_Round_SAT() As String
            Get
                Return ResourceManager.GetString("Function_SQL_Round_SAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Function_SQL_String_Split() As String
            Get
                Return ResourceManager.GetString("Function_SQL_String_Split", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property g_query_ImpSumarizado() As String
            Get
                Return ResourceManager.GetString("g_query_ImpSumarizado", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property g_query_impuestos() As String
            Get
                Return ResourceManager.GetString("g_query_impuestos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property g_query_ValorImpSumarizado() As String
            Get
                Return ResourceManager.GetString("g_query_ValorImpSumarizado", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property g_query_valorimpuestos() As String
            Get
                Return ResourceManager.GetString("g_query_valorimpuestos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property g_query_valorimpuestos_locales() As String
            Get
                Return ResourceManager.GetString("g_query_valorimpuestos_locales", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_Visor_General_Totalizado_Versus() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_Visor_General_Totalizado_Versus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_Visor_Versus() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_Visor_Versus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Detail() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Detail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Generate_RFC_Regimenes() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Generate_RFC_Regimenes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Master() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Master", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Monitor() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Monitor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Regimenes_Aplicables() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Regimenes_Aplicables", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisoresSAT_Versus() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisoresSAT_Versus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisorSAT() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisorSAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisorSAT_Detail() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisorSAT_Detail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Dashboard_VisorSAT_Master() As String
            Get
                Return ResourceManager.GetString("Get_Dashboard_VisorSAT_Master", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Get_Portal_Visor_SAT() As String
            Get
                Return ResourceManager.GetString("Get_Portal_Visor_SAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GetComprobante_Guardata() As String
            Get
                Return ResourceManager.GetString("GetComprobante_Guardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GetDeducciones_Guardata() As String
            Get
                Return ResourceManager.GetString("GetDeducciones_Guardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GetgMaestra_Guardata() As String
            Get
                Return ResourceManager.GetString("GetgMaestra_Guardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GetPercepciones_Guardata() As String
            Get
                Return ResourceManager.GetString("GetPercepciones_Guardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Group", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property guardata_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("guardata_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Guardata_ComprobanteConPagoLineal() As String
            Get
                Return ResourceManager.GetString("Guardata_ComprobanteConPagoLineal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GuardataRPTver11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property GuardataRPTver12() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver12", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property GuardataRPTver13() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver13", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property GuardataRPTver14() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver14", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property internet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("internet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OlapCube20150804171813() As String
            Get
                Return ResourceManager.GetString("OlapCube20150804171813", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Order() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Order", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PDF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pdf_v() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pdf_v", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReciboGuardataRPT_V12_08() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_08", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property ReciboGuardataRPT_V12_09() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_09", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property ResumenIngresoVsEgreso02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ResumenIngresoVsEgreso02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property ResumenIngresoVsEgreso03_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ResumenIngresoVsEgreso03_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property RPT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rpt_aud_products01_0_2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_aud_products01_0_2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property RPT_FacturakPagos_11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property rpt_gdt_products01_0_2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_gdt_products01_0_2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property RPT_GetComprobantes() As String
            Get
                Return ResourceManager.GetString("RPT_GetComprobantes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RPT_USP_GetDeduccionesGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetDeduccionesGuardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RPT_USP_GetPercepcionesGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetPercepcionesGuardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RPT_USP_GetReciboGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetReciboGuardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_FacturasDIOT() As String
            Get
                Return ResourceManager.GetString("scr_FacturasDIOT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_Guardata_ResumenMensual() As String
            Get
                Return ResourceManager.GetString("scr_Guardata_ResumenMensual", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_Guardata_ResumenMensualCancelados() As String
            Get
                Return ResourceManager.GetString("scr_Guardata_ResumenMensualCancelados", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_PagosDIOT() As String
            Get
                Return ResourceManager.GetString("scr_PagosDIOT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_PartidasPedimentos_DIOT() As String
            Get
                Return ResourceManager.GetString("scr_PartidasPedimentos_DIOT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_PartidasPedimentos_DIOT1() As String
            Get
                Return ResourceManager.GetString("scr_PartidasPedimentos_DIOT1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_ResumenAnualGuardata() As String
            Get
                Return ResourceManager.GetString("scr_ResumenAnualGuardata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scr_ResumenAnualPagosG() As String
            Get
                Return ResourceManager.GetString("scr_ResumenAnualPagosG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_BulkInsertToTables() As String
            Get
                Return ResourceManager.GetString("SP_BulkInsertToTables", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property sp_FacturasDIOT_AUDITANET() As String
            Get
                Return ResourceManager.GetString("sp_FacturasDIOT_AUDITANET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_get_CompanyGuardata_Info() As String
            Get
                Return ResourceManager.GetString("SP_get_CompanyGuardata_Info", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_GuardataGetQRCode() As String
            Get
                Return ResourceManager.GetString("SP_GuardataGetQRCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property sp_PagosDIOT_AUDITANET() As String
            Get
                Return ResourceManager.GetString("sp_PagosDIOT_AUDITANET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_RPT_Operacion() As String
            Get
                Return ResourceManager.GetString("SP_RPT_Operacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_RPT_PAGOSEMITIDOSEXCEL_GUARDATA() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSEMITIDOSEXCEL_GUARDATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_RPT_PAGOSRECIBIDOSEXCEL_GUARDATA() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL_GUARDATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property stamp_up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stamp_up", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Symbol_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sync() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sync", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_GET_COMERCIOEXTERIOR() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GET_COMERCIOEXTERIOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property USP_RPT_GETFACTURASPAGOS() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETFACTURASPAGOS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property USP_RPT_GETPAGOS() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETPAGOS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_GUARDATA_RANGOFECHA() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GUARDATA_RANGOFECHA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_GuardataRetenciones() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GuardataRetenciones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ventas_Cliente_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Cliente_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Ventas_Cliente_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Cliente_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Ventas_Producto_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Producto_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Ventas_Producto_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Producto_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Ventas_Totales03() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Totales03", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Ventas_Totales03_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Totales03_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property xml() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("xml", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XML_Data_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("XML_Data_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
