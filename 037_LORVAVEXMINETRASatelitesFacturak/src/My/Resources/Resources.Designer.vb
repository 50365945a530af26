Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Resources", GetType(Resources).Assembly)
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
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _1420594796_RunControl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1420594796_RunControl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property aud_query_ImpSumarizado() As String
            Get
                Return ResourceManager.GetString("aud_query_ImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property aud_query_impuestos() As String
            Get
                Return ResourceManager.GetString("aud_query_impuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property aud_query_ValorImpSumarizado() As String
            Get
                Return ResourceManager.GetString("aud_query_ValorImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property aud_query_valorimpuestos() As String
            Get
                Return ResourceManager.GetString("aud_query_valorimpuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AyudaDeMetodosDePago() As String
            Get
                Return ResourceManager.GetString("AyudaDeMetodosDePago", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Barcode_Progress() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Barcode_Progress", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bitacora() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bitacora", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_2_0() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_2_0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_2_2() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_2_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_0() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_2() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cadenaoriginal_3_3() As String
            Get
                Return ResourceManager.GetString("cadenaoriginal_3_3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caja_Diseño_FK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caja_Diseño_FK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Caja_Diseño_VN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Caja_Diseño_VN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cancelled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cancelled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CatalogoRetenciones() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CatalogoRetenciones", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Colonia() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Colonia", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Estado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Estado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_FraccionArancelaria() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_FraccionArancelaria", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_INCOTERM() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_INCOTERM", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Localidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Localidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_MotivoTraslado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_MotivoTraslado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_Municipio() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_Municipio", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CCE_UnidadAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCE_UnidadAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cceestados() As String
            Get
                Return ResourceManager.GetString("cceestados", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ccepaises() As String
            Get
                Return ResourceManager.GetString("ccepaises", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CertfSATBulkInsert() As String
            Get
                Return ResourceManager.GetString("CertfSATBulkInsert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiClaveProdServ() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiClaveProdServ", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiClaveUnidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiClaveUnidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiCodigoPostal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiCodigoPostal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiCodigoPostal2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiCodigoPostal2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiFormaPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiFormaPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiImpuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiImpuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiMetodoPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiMetodoPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiMoneda() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiMoneda", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiNumPedimentoAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiNumPedimentoAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiPais() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiPais", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiPatenteAduanal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiPatenteAduanal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiRegimenFiscal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiRegimenFiscal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTasaOCuota() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTasaOCuota", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoComprobante() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoComprobante", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoFactor() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoFactor", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiTipoRelacion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiTipoRelacion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CfdiUsoCfdi() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CfdiUsoCfdi", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv2() As String
            Get
                Return ResourceManager.GetString("cfdv2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv22() As String
            Get
                Return ResourceManager.GetString("cfdv22", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv3() As String
            Get
                Return ResourceManager.GetString("cfdv3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv32() As String
            Get
                Return ResourceManager.GetString("cfdv32", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property cfdv33() As String
            Get
                Return ResourceManager.GetString("cfdv33", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CFDValidateStruct() As String
            Get
                Return ResourceManager.GetString("CFDValidateStruct", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Chart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cloud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cloud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property codigopostal() As String
            Get
                Return ResourceManager.GetString("codigopostal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property colonias() As String
            Get
                Return ResourceManager.GetString("colonias", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Company() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Company", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Company_icon2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Company_icon2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Producto_80_20_04() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Producto_80_20_04", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Producto_80_20_04_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Producto_80_20_04_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Proveedores_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Proveedores_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Proveedores_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Proveedores_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Totales02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Totales02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Compras_Totales02_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Compras_Totales02_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Configuration_Wizard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Configuration_Wizard", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property content_tree_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("content_tree_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CreateImportingReportTable() As String
            Get
                Return ResourceManager.GetString("CreateImportingReportTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CreateInvoiceControlTable() As String
            Get
                Return ResourceManager.GetString("CreateInvoiceControlTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Dash_EmpresaVsSATAnual() As String
            Get
                Return ResourceManager.GetString("Dash_EmpresaVsSATAnual", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property DefaultFacturaKiosko() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DefaultFacturaKiosko", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property DIvidendosoUtilidades() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DIvidendosoUtilidades", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property document_import() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("document_import", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Check_Out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Check_Out", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_New() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_New", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Search", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Documents_Timestamp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Documents_Timestamp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Download_certificates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Download_certificates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Drive_Cloud_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Drive_Cloud_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DuplicadosGMaestra() As String
            Get
                Return ResourceManager.GetString("DuplicadosGMaestra", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property email_templates() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("email_templates", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Estados() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Estados", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ExportXML() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExportXML", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property facturak_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("facturak_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property fGetNumericValueString() As String
            Get
                Return ResourceManager.GetString("fGetNumericValueString", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasFirmadas() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasFirmadas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasGenerales() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasGenerales", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasPorFirmar() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasPorFirmar", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FirmasDeFacturasRecibidas() As String
            Get
                Return ResourceManager.GetString("FirmasDeFacturasRecibidas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_documents() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_documents", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_documents1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_documents1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FoliosSATBulkInsert() As String
            Get
                Return ResourceManager.GetString("FoliosSATBulkInsert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FondoGuardata() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FondoGuardata", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property fraccionarancelaria() As String
            Get
                Return ResourceManager.GetString("fraccionarancelaria", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property g_query_ImpSumarizado() As String
            Get
                Return ResourceManager.GetString("g_query_ImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property g_query_impuestos() As String
            Get
                Return ResourceManager.GetString("g_query_impuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property g_query_ValorImpSumarizado() As String
            Get
                Return ResourceManager.GetString("g_query_ValorImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property g_query_valorimpuestos() As String
            Get
                Return ResourceManager.GetString("g_query_valorimpuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GetComprobante_Guardata() As String
            Get
                Return ResourceManager.GetString("GetComprobante_Guardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GetDeducciones_Guardata() As String
            Get
                Return ResourceManager.GetString("GetDeducciones_Guardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GetgMaestra_Guardata() As String
            Get
                Return ResourceManager.GetString("GetgMaestra_Guardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GetPercepciones_Guardata() As String
            Get
                Return ResourceManager.GetString("GetPercepciones_Guardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Group", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Guard_query_ImpSumarizado() As String
            Get
                Return ResourceManager.GetString("Guard_query_ImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Guard_query_impuestos() As String
            Get
                Return ResourceManager.GetString("Guard_query_impuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Guard_query_ValorImpSumarizado() As String
            Get
                Return ResourceManager.GetString("Guard_query_ValorImpSumarizado", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Guard_query_valorimpuestos() As String
            Get
                Return ResourceManager.GetString("Guard_query_valorimpuestos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property guardata_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("guardata_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPT_01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPT_01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver03() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver03", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver04() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver04", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver05() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver05", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver06() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver06", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver07() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver07", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver08() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver08", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver09() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver09", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver10() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver10", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property GuardataRPTver11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GuardataRPTver11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property incoterm() As String
            Get
                Return ResourceManager.GetString("incoterm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Initialize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Initialize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property insertcolonias() As String
            Get
                Return ResourceManager.GetString("insertcolonias", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Invoice009() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invoice009", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Invoices() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invoices", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property liblept1753_x64() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("liblept1753_x64", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property liblept1753_x86() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("liblept1753_x86", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property libtesseract3052_x64() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("libtesseract3052_x64", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property libtesseract3052_x86() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("libtesseract3052_x86", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property localidades() As String
            Get
                Return ResourceManager.GetString("localidades", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Manager_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Manager_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property moneda() As String
            Get
                Return ResourceManager.GetString("moneda", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property municipios() As String
            Get
                Return ResourceManager.GetString("municipios", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property OlapCube20150804171813() As String
            Get
                Return ResourceManager.GetString("OlapCube20150804171813", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Order() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Order", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Paises() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Paises", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ParametrosGuardata() As String
            Get
                Return ResourceManager.GetString("ParametrosGuardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PDF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PDF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PlantillaFacturas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PlantillaFacturas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaFactura() As String
            Get
                Return ResourceManager.GetString("PolizaFactura", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaFacturas01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaFacturas01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaFacturasProveedores() As String
            Get
                Return ResourceManager.GetString("PolizaFacturasProveedores", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PolizaNotaDeCredito() As String
            Get
                Return ResourceManager.GetString("PolizaNotaDeCredito", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaNotasDeCredito01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaNotasDeCredito01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property PolizaProveedores01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaProveedores01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print_Formats() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print_Formats", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Process() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Process", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Recibo_Guardata01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Recibo_Guardata01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Recibo_Guardata02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Recibo_Guardata02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ReciboGuardataRPT_V12_08() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_08", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ReciboGuardataRPT_V12_5() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_5", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ReciboGuardataRPT_V12_6() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_6", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ReciboGuardataRPT_V12_7() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReciboGuardataRPT_V12_7", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ReenviarCorreo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReenviarCorreo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ResumenAnualTodosDEMO() As String
            Get
                Return ResourceManager.GetString("ResumenAnualTodosDEMO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ResumenIngresoVsEgreso01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ResumenIngresoVsEgreso01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property ResumenIngresoVsEgreso01_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ResumenIngresoVsEgreso01_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Retencion_Comprobante_a() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Retencion_Comprobante_a", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RPT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property rpt_aud_products01_0_2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_aud_products01_0_2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_03() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_03", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_04() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_04", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_05() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_05", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_06() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_06", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_07() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_07", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_08() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_08", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_09() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_09", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_10() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_10", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPagos_11() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPagos_11", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property RPT_FacturakPre_Pagos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("RPT_FacturakPre_Pagos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClient() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClient", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsByClientMayor() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsByClientMayor", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_CFDsListado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_CFDsListado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_ConsecutivoFacturas05() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_ConsecutivoFacturas05", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_FormatoEstandarCFDI() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_FormatoEstandarCFDI", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_GetImportResult_v1_0() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_GetImportResult_v1_0", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_GetResultFile_v1_4() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_GetResultFile_v1_4", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_ProdByClient() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_ProdByClient", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Rpt_Fctrk_Retencion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rpt_Fctrk_Retencion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property rpt_FormatoCFDIREcibidos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_FormatoCFDIREcibidos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property rpt_gdt_products01_0_2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("rpt_gdt_products01_0_2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_GetComprobantes() As String
            Get
                Return ResourceManager.GetString("RPT_GetComprobantes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property rpt_PagosFacturas() As String
            Get
                Return ResourceManager.GetString("rpt_PagosFacturas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_USP_GetDeduccionesGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetDeduccionesGuardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_USP_GetPercepcionesGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetPercepcionesGuardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_USP_GetReciboGuardata() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetReciboGuardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatBancos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatBancos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatEstados() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatEstados", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatOrigenRecurso() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatOrigenRecurso", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatPeriodicidadPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatPeriodicidadPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatRegimenFiscal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatRegimenFiscal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatRiesgoPuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatRiesgoPuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoContrato() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoContrato", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoDeduccion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoDeduccion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoHoras() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoHoras", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoIncapacidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoIncapacidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoJornada() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoJornada", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoNomina() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoNomina", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoOtroPago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoOtroPago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoPercepcion() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoPercepcion", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property SatTipoRegimen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SatTipoRegimen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property scr_Guardata_ResumenMensual() As String
            Get
                Return ResourceManager.GetString("scr_Guardata_ResumenMensual", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property scr_Guardata_ResumenMensualCancelados() As String
            Get
                Return ResourceManager.GetString("scr_Guardata_ResumenMensualCancelados", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property scr_ResumenAnualGuardata() As String
            Get
                Return ResourceManager.GetString("scr_ResumenAnualGuardata", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property scr_ResumenAnualPagosG() As String
            Get
                Return ResourceManager.GetString("scr_ResumenAnualPagosG", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ScriptFinalUpdate() As String
            Get
                Return ResourceManager.GetString("ScriptFinalUpdate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ScriptFinalUpdateMenu() As String
            Get
                Return ResourceManager.GetString("ScriptFinalUpdateMenu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Shipping_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shipping_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_GetImportResult() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_GetImportResult", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_GetResultFile() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_GetResultFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Fctrk_Retencion() As String
            Get
                Return ResourceManager.GetString("SP_Fctrk_Retencion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_get_CompanyGuardata_Info() As String
            Get
                Return ResourceManager.GetString("SP_get_CompanyGuardata_Info", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GETCFDI() As String
            Get
                Return ResourceManager.GetString("SP_GETCFDI", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GETCFDIRECIBIDO() As String
            Get
                Return ResourceManager.GetString("SP_GETCFDIRECIBIDO", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GuardataGetQRCode() As String
            Get
                Return ResourceManager.GetString("SP_GuardataGetQRCode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_PagosEmitidosANT() As String
            Get
                Return ResourceManager.GetString("SP_PagosEmitidosANT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_Prepagos() As String
            Get
                Return ResourceManager.GetString("SP_Prepagos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_Fact_Pagos() As String
            Get
                Return ResourceManager.GetString("SP_RPT_Fact_Pagos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_FACTURAS_PAGO_ALM_DROGAS() As String
            Get
                Return ResourceManager.GetString("SP_RPT_FACTURAS_PAGO_ALM_DROGAS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_Guardata_Comprobantes() As String
            Get
                Return ResourceManager.GetString("SP_RPT_Guardata_Comprobantes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOS_SUB() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOS_SUB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOS_SUB2() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOS_SUB2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSEMITIDOSEXCEL() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSEMITIDOSEXCEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSEMITIDOSEXCEL_GUARDATA() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSEMITIDOSEXCEL_GUARDATA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSRECIBIDOSEXCEL() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_RPT_PAGOSRECIBIDOSEXCEL_GUARDATA() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL_GUARDATA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS() As String
            Get
                Return ResourceManager.GetString("SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_VALIDANET_PAGOS_RECIBIDOS() As String
            Get
                Return ResourceManager.GetString("SP_VALIDANET_PAGOS_RECIBIDOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_bigrams() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_bigrams", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_fold() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_fold", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_lm() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_lm", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_nn() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_nn", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_params() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_params", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_cube_word_freq() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_cube_word_freq", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_old_traineddata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_old_traineddata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property spa_traineddata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("spa_traineddata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property stamp_up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("stamp_up", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Suppliers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Suppliers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Symbol_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Symbol_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property tabla_valida() As String
            Get
                Return ResourceManager.GetString("tabla_valida", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property tabla_valida_NH() As String
            Get
                Return ResourceManager.GetString("tabla_valida_NH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Template_Guardata_Facturas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Template_Guardata_Facturas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoContribuyente() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoContribuyente", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property TipoImpuesto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TipoImpuesto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property unidadmedida() As String
            Get
                Return ResourceManager.GetString("unidadmedida", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property usp_RPT_GENERATABLAPRODUCTOXCLIENTES() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GENERATABLAPRODUCTOXCLIENTES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property usp_RPT_GET_COMERCIOEXTERIOR() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GET_COMERCIOEXTERIOR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property USP_RPT_GETFACTURASPAGOS() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETFACTURASPAGOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property USP_RPT_GETPAGOS() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETPAGOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property usp_RPT_GuardataRetenciones() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GuardataRetenciones", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property validanet_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("validanet_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Cliente_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Cliente_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Cliente_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Cliente_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Producto_80_20() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Producto_80_20", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Producto_80_20_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Producto_80_20_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Totales03() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Totales03", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Ventas_Totales03_Guardata() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Ventas_Totales03_Guardata", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Verification() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Verification", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property vista() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vista", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Window_Configuration() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Window_Configuration", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property XML_Data_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("XML_Data_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        '''<summary>
        '''  The resources that the library's code reads and this list lacked.
        '''</summary>
        
        Friend ReadOnly Property CCEEstado() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCEEstado", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property CCEFraccionArancelaria() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CCEFraccionArancelaria", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property CERTIFICATEDB_SSCSCRIPT() As String
            Get
                Return ResourceManager.GetString("CERTIFICATEDB_SSCSCRIPT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CFDNameSpace() As String
            Get
                Return ResourceManager.GetString("CFDNameSpace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CLS_GMaestraBAL_ImportMultigMaestraError() As String
            Get
                Return ResourceManager.GetString("CLS_GMaestraBAL_ImportMultigMaestraError", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CODIGOS_POSTALES() As String
            Get
                Return ResourceManager.GetString("CODIGOS_POSTALES", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXAIU() As String
            Get
                Return ResourceManager.GetString("CONST_AUXAIU", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXCADENAORIGINAL() As String
            Get
                Return ResourceManager.GetString("CONST_AUXCADENAORIGINAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXCADENASELLOCERTIFICADO() As String
            Get
                Return ResourceManager.GetString("CONST_AUXCADENASELLOCERTIFICADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXCOMPROBANTE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXCOMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXDBLQUOTE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXDBLQUOTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXDUPLICATECHECK() As String
            Get
                Return ResourceManager.GetString("CONST_AUXDUPLICATECHECK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXERRORLOG() As String
            Get
                Return ResourceManager.GetString("CONST_AUXERRORLOG", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXERRORMESSAGE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXERRORMESSAGE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXERROR_MESSAGEX() As String
            Get
                Return ResourceManager.GetString("CONST_AUXERROR_MESSAGEX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXFECHA() As String
            Get
                Return ResourceManager.GetString("CONST_AUXFECHA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXFECHAANULACION() As String
            Get
                Return ResourceManager.GetString("CONST_AUXFECHAANULACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXFECHAPREAPROBACIONCOLE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXFECHAPREAPROBACIONCOLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXNOTAS() As String
            Get
                Return ResourceManager.GetString("CONST_AUXNOTAS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXNUMAPROBACIONIMPRESION() As String
            Get
                Return ResourceManager.GetString("CONST_AUXNUMAPROBACIONIMPRESION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXNUMERO() As String
            Get
                Return ResourceManager.GetString("CONST_AUXNUMERO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXNUMEROCOMPROBANTE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXNUMEROCOMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXNUMERODOOZ() As String
            Get
                Return ResourceManager.GetString("CONST_AUXNUMERODOOZ", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXORIGINAL() As String
            Get
                Return ResourceManager.GetString("CONST_AUXORIGINAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXPEMAILTRASLADO() As String
            Get
                Return ResourceManager.GetString("CONST_AUXPEMAILTRASLADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXPENDIENTE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXPENDIENTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXPMOTIVOTRASLADO() As String
            Get
                Return ResourceManager.GetString("CONST_AUXPMOTIVOTRASLADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXRUCDESCAZADO() As String
            Get
                Return ResourceManager.GetString("CONST_AUXRUCDESCAZADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXSERIE() As String
            Get
                Return ResourceManager.GetString("CONST_AUXSERIE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_AUXSINGLEVAR() As String
            Get
                Return ResourceManager.GetString("CONST_AUXSINGLEVAR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTAIU() As String
            Get
                Return ResourceManager.GetString("CONST_CTAIU", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTAIU16OR18() As String
            Get
                Return ResourceManager.GetString("CONST_CTAIU16OR18", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTAIUI() As String
            Get
                Return ResourceManager.GetString("CONST_CTAIUI", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTAIUU() As String
            Get
                Return ResourceManager.GetString("CONST_CTAIUU", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTANULADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTANULADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTBANDERA() As String
            Get
                Return ResourceManager.GetString("CONST_CTBANDERA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCADENAORIGINAL() As String
            Get
                Return ResourceManager.GetString("CONST_CTCADENAORIGINAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCADENASELLOCERTIFICADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTCADENASELLOCERTIFICADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCODIGOFISCAL() As String
            Get
                Return ResourceManager.GetString("CONST_CTCODIGOFISCAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCOMPROBANTE() As String
            Get
                Return ResourceManager.GetString("CONST_CTCOMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCOMPROBANTEPADRE_ID() As String
            Get
                Return ResourceManager.GetString("CONST_CTCOMPROBANTEPADRE_ID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTCUFD() As String
            Get
                Return ResourceManager.GetString("CONST_CTCUFD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTDESCUENTOMONTO() As String
            Get
                Return ResourceManager.GetString("CONST_CTDESCUENTOMONTO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTDESCUENTOPORCIENTO() As String
            Get
                Return ResourceManager.GetString("CONST_CTDESCUENTOPORCIENTO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTDOCUMENTOID() As String
            Get
                Return ResourceManager.GetString("CONST_CTDOCUMENTOID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTDUPLICATECHECK() As String
            Get
                Return ResourceManager.GetString("CONST_CTDUPLICATECHECK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTENVIANDO() As String
            Get
                Return ResourceManager.GetString("CONST_CTENVIANDO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTERRORLOG() As String
            Get
                Return ResourceManager.GetString("CONST_CTERRORLOG", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTERRORMESSAGE() As String
            Get
                Return ResourceManager.GetString("CONST_CTERRORMESSAGE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTERROR_MESSAGEX() As String
            Get
                Return ResourceManager.GetString("CONST_CTERROR_MESSAGEX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHA() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHAANIO() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHAANIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHAANULACION() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHAANULACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHADIA() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHADIA", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHAMES() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHAMES", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHAPREAPROBACIONCOLE() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHAPREAPROBACIONCOLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTFECHAPROCESO() As String
            Get
                Return ResourceManager.GetString("CONST_CTFECHAPROCESO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTHEADER_SYSKEYID() As String
            Get
                Return ResourceManager.GetString("CONST_CTHEADER_SYSKEYID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTIDDETRACCION() As String
            Get
                Return ResourceManager.GetString("CONST_CTIDDETRACCION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTIGV17() As String
            Get
                Return ResourceManager.GetString("CONST_CTIGV17", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTIGV18() As String
            Get
                Return ResourceManager.GetString("CONST_CTIGV18", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTIGV_RETENIDO() As String
            Get
                Return ResourceManager.GetString("CONST_CTIGV_RETENIDO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTIMPUESTOTOTAL() As String
            Get
                Return ResourceManager.GetString("CONST_CTIMPUESTOTOTAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTISLOTESIN() As String
            Get
                Return ResourceManager.GetString("CONST_CTISLOTESIN", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTMAXSERIE() As String
            Get
                Return ResourceManager.GetString("CONST_CTMAXSERIE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTMESSAGEERP() As String
            Get
                Return ResourceManager.GetString("CONST_CTMESSAGEERP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTMODE() As String
            Get
                Return ResourceManager.GetString("CONST_CTMODE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTMONTO() As String
            Get
                Return ResourceManager.GetString("CONST_CTMONTO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTMOTIVOANULACION() As String
            Get
                Return ResourceManager.GetString("CONST_CTMOTIVOANULACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNOTAS() As String
            Get
                Return ResourceManager.GetString("CONST_CTNOTAS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMAPROBACION() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMAPROBACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMAPROBACIONIMPRESION() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMAPROBACIONIMPRESION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMAPROBASIGNADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMAPROBASIGNADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMCONTROL() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMCONTROL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMERO() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMERO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMEROCOMPROBANTE() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMEROCOMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMORDENCOLEGIO() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMORDENCOLEGIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTNUMSERIEEQUIPO() As String
            Get
                Return ResourceManager.GetString("CONST_CTNUMSERIEEQUIPO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTORIGINAL() As String
            Get
                Return ResourceManager.GetString("CONST_CTORIGINAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPCOLEGIO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPCOLEGIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPEDIMENTO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPEDIMENTO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPEMAILTRASLADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPEMAILTRASLADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPFECHATRASLADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPFECHATRASLADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPMOTIVOTRASLADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPMOTIVOTRASLADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPROVEEDORCODIGO() As String
            Get
                Return ResourceManager.GetString("CONST_CTPROVEEDORCODIGO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPROVEEDORDESCRIPCION() As String
            Get
                Return ResourceManager.GetString("CONST_CTPROVEEDORDESCRIPCION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTPUNTOEMISION() As String
            Get
                Return ResourceManager.GetString("CONST_CTPUNTOEMISION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTQUERVISUALIZACION() As String
            Get
                Return ResourceManager.GetString("CONST_CTQUERVISUALIZACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTQuerModificar() As String
            Get
                Return ResourceManager.GetString("CONST_CTQuerModificar", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTREFERENCIANO() As String
            Get
                Return ResourceManager.GetString("CONST_CTREFERENCIANO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTREFSAT() As String
            Get
                Return ResourceManager.GetString("CONST_CTREFSAT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTRETENCION() As String
            Get
                Return ResourceManager.GetString("CONST_CTRETENCION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTRETRYCOUNT() As String
            Get
                Return ResourceManager.GetString("CONST_CTRETRYCOUNT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTRUCDESCAZADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTRUCDESCAZADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTSECUENCIAL() As String
            Get
                Return ResourceManager.GetString("CONST_CTSECUENCIAL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTSELLOCERTIFICADO() As String
            Get
                Return ResourceManager.GetString("CONST_CTSELLOCERTIFICADO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTSOLICITUDENVIO() As String
            Get
                Return ResourceManager.GetString("CONST_CTSOLICITUDENVIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTSTATUS() As String
            Get
                Return ResourceManager.GetString("CONST_CTSTATUS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTSTATUS_ERP() As String
            Get
                Return ResourceManager.GetString("CONST_CTSTATUS_ERP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTTIPOCOMPROBANTE() As String
            Get
                Return ResourceManager.GetString("CONST_CTTIPOCOMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTTOTALNETOXML() As String
            Get
                Return ResourceManager.GetString("CONST_CTTOTALNETOXML", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTTRANSACCIONSAP() As String
            Get
                Return ResourceManager.GetString("CONST_CTTRANSACCIONSAP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_CTWORKFLOWSTATE() As String
            Get
                Return ResourceManager.GetString("CONST_CTWORKFLOWSTATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_MOTIVOANULACION() As String
            Get
                Return ResourceManager.GetString("CONST_MOTIVOANULACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_MentaComa() As String
            Get
                Return ResourceManager.GetString("CONST_MentaComa", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_QUERVISUALIZACION() As String
            Get
                Return ResourceManager.GetString("CONST_QUERVISUALIZACION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONST_SQLVERSION() As String
            Get
                Return ResourceManager.GetString("CONST_SQLVERSION", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FA_CFDi___ReportesCrystal__Comprobante_de_Pago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("FA_CFDi___ReportesCrystal__Comprobante_de_Pago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property File_ProcessCorrectly() As String
            Get
                Return ResourceManager.GetString("File_ProcessCorrectly", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GET_PRESUPUESTOS_FACTURACION_BY_PEDIDO() As String
            Get
                Return ResourceManager.GetString("GET_PRESUPUESTOS_FACTURACION_BY_PEDIDO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GetCertificadaSAT() As String
            Get
                Return ResourceManager.GetString("GetCertificadaSAT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Lock_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property New_Schemas_1() As String
            Get
                Return ResourceManager.GetString("New_Schemas_1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Param_mdbancos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Param_mdbancos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Param_mdestados() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Param_mdestados", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Param_mdorigenrecurso() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Param_mdorigenrecurso", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Param_mdperiodicidadpago() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Param_mdperiodicidadpago", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PolizaFacturaIcon() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaFacturaIcon", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PolizaFacturaProveedoresIcon() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaFacturaProveedoresIcon", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property PolizaNotaCreditoIcon() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PolizaNotaCreditoIcon", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property QRY_CheckXmlTemplate() As String
            Get
                Return ResourceManager.GetString("QRY_CheckXmlTemplate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_CreateProcedureXmlTemplate_Copy() As String
            Get
                Return ResourceManager.GetString("QRY_CreateProcedureXmlTemplate_Copy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_CreateProcedureXmlTemplate_basic() As String
            Get
                Return ResourceManager.GetString("QRY_CreateProcedureXmlTemplate_basic", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_CreateProcedureXmlTemplate_revert() As String
            Get
                Return ResourceManager.GetString("QRY_CreateProcedureXmlTemplate_revert", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_DropProcedureXmlTemplate() As String
            Get
                Return ResourceManager.GetString("QRY_DropProcedureXmlTemplate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_DropProcedureXmlTemplate_Copy() As String
            Get
                Return ResourceManager.GetString("QRY_DropProcedureXmlTemplate_Copy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_DropProcedureXmlTemplate_revert() As String
            Get
                Return ResourceManager.GetString("QRY_DropProcedureXmlTemplate_revert", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_GetSqlVersion_basic() As String
            Get
                Return ResourceManager.GetString("QRY_GetSqlVersion_basic", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_UpdateNotasSYSTEMNULL() As String
            Get
                Return ResourceManager.GetString("QRY_UpdateNotasSYSTEMNULL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_UpdateNotasTXTNULL() As String
            Get
                Return ResourceManager.GetString("QRY_UpdateNotasTXTNULL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_UpdateXMLCTCOLUMNACONCAT() As String
            Get
                Return ResourceManager.GetString("QRY_UpdateXMLCTCOLUMNACONCAT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property QRY_UpdateXmlTemplate() As String
            Get
                Return ResourceManager.GetString("QRY_UpdateXmlTemplate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property REP_FacturaPAC() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("REP_FacturaPAC", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property ReceivedView() As String
            Get
                Return ResourceManager.GetString("ReceivedView", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SCRIPT_VERSION_3_2_3_UPDATE_1() As String
            Get
                Return ResourceManager.GetString("SCRIPT_VERSION_3_2_3_UPDATE_1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SCRIPT_VERSION_3_2_3_UPDATE_2() As String
            Get
                Return ResourceManager.GetString("SCRIPT_VERSION_3_2_3_UPDATE_2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SCRIPT_VERSION_UPD_EF_3_3_X_Forma_Pago() As String
            Get
                Return ResourceManager.GetString("SCRIPT_VERSION_UPD_EF_3_3_X_Forma_Pago", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_TIPO_COMPROBANTE() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_TIPO_COMPROBANTE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_TIPO_COMPROBANTE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_TIPO_COMPROBANTE_COMPLETE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property XMLMunicipios() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("XMLMunicipios", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property XMLUnidadAduana() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("XMLUnidadAduana", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property XMLaduanas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("XMLaduanas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _35() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_35", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property cfdi_stamp_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cfdi_stamp_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property claveunidad() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("claveunidad", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property configuration_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("configuration_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property data_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("data_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property eBook_Fincance() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eBook_Fincance", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property eFacturaGeneral() As String
            Get
                Return ResourceManager.GetString("eFacturaGeneral", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property eFacturasGenerico() As String
            Get
                Return ResourceManager.GetString("eFacturasGenerico", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property eFcaturas2022() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eFcaturas2022", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property exportacionXML() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exportacionXML", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property fileapprove() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fileapprove", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property files_attached_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("files_attached_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property files_download_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("files_download_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property fileunapprove() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fileunapprove", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property maestra_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("maestra_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property manage_file_folder_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("manage_file_folder_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property pfx_download_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pfx_download_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property sap_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sap_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property supplier_products_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("supplier_products_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property xml_load() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("xml_load", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SP_RPT_PAGOSEMITIDOSEXCEL_ZALREVIK() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSEMITIDOSEXCEL_ZALREVIK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SP_RPT_PAGOSRECIBIDOSEXCEL_ZALREVIK() As String
            Get
                Return ResourceManager.GetString("SP_RPT_PAGOSRECIBIDOSEXCEL_ZALREVIK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_APROBATION_NUMBER() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_APROBATION_NUMBER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_APROBATION_YEAR() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_APROBATION_YEAR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_DOC_DATE() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_DOC_DATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_FIRST_FOLIO() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_FIRST_FOLIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_GENERA_ISH() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_GENERA_ISH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_NEXT_FOLIO() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_NEXT_FOLIO", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_SERIAL_KEY() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_SERIAL_KEY", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TABLE_SERIE_SERIE_RETENCION() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_SERIE_RETENCION", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
