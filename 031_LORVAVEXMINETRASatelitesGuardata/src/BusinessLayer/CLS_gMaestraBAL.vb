' Business-layer facade over one CLS_gMaestraDAL instance: almost every public method forwards its
' arguments unchanged to a data-layer method of the same or similar name and returns that result.
' The instance is created in the constructor and stored both in the private field and in the
' public gMaestraDAL property, and ConnectionString reads and writes through the field. Many
' wrappers catch any exception and rethrow a new plain Exception carrying only the message, while
' others let the data layer's exception through untouched. GetMaestraOutputFileName is the one
' method with its own logic: it fills a file-name template from the record's columns and falls
' back to the record's uuid when anything fails. The public string constants hold report and
' procedure names for other code to read.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Common
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.EBO

Namespace BusinessLayer
    Partial Public Class CLS_gMaestraBAL

#Region " Constantes "
        ''' <summary>
        ''' Empty description constant; with the two below it identifies this class by book name and
        ''' version. Being Const, these values are copied into callers at compile time, so other
        ''' assemblies keep the old value until they are rebuilt.
        ''' </summary>
        Public Const m_BookDescription As String = "" '''<remarks>BookDescription for this class.</remarks>
        Public Const m_Version As String = "4.4.6.4" '''<remarks>Version for this class.</remarks>
        Public Const m_BookName As String = "gMaestra" '''<remarks>BookName for this class.</remarks>
        ''' <summary>
        ''' Report names come in pairs: the _GDT or _GDTA member and the _AUD member share a suffix
        ''' and differ only in the prefix of their value. When one name of a pair changes, keep the
        ''' other in step, since both are plain strings with nothing checking that the named report
        ''' exists.
        ''' </summary>
        Public Const GetGenericPaymentsReportName_GDTA As String = "Guardata_GetGenericPayments"
        Public Const GetGenericPaymentsReportName_AUD As String = "AuditaNET_GetGenericPayments"
        Public Const GetGenericRecibosDuplicadosName_GDT As String = "Guardata_RecibosDuplicados"
        Public Const GetGenericRecibosDuplicadosName_AUD As String = "AuditaNET_RecibosDuplicados"
        Public Const GetGenericNomiExcelName_GDT As String = "Guardata_NomiExcel"
        Public Const GetGenericNomiExcelName_AUD As String = "AuditaNET_NomiExcel"
        Public Const GetGenericPagosProveedores_GDT As String = "Guardata_ComplementosPagosRecibidos"
        Public Const GetGenericPagosProveedores_AUD As String = "AuditaNET_ComplementosPagosRecibidos"
        Public Const GetGenericPagosClientes_GDT As String = "Guardata_ComplementosPagosEmitidos"
        Public Const GetGenericPagosClientes_AUD As String = "AuditaNET_ComplementosPagosEmitidos"
        Public Const GetGenericComprobantes_AUD As String = "AuditaNET_Comprobantes"
        Public Const GetGenericComprobantes_GDT As String = "Guardata_Comprobantes"
        ''' <summary>
        ''' Has no _AUD partner, unlike most names in this block.
        ''' </summary>
        Public Const ResumenMensualCanceladosReportName As String = "Guardata_ResumenMensualCancelados"
        Public Const GetGenericReporteFacturasDetallado_AUD As String = "AuditaNET_ReporteFacturasDetallado"
        Public Const GetGenericReporteFacturasDetallado_GDT As String = "Guardata_ReporteFacturasDetallado"
        Public Const GetFacturasDetallado_GDT As String = "Guardata_FacturasDetallado"
        Public Const GetFacturasDetallado_AUD As String = "AuditaNET_FacturasDetallado"
        Public Const GetReporteFacturasResumen_GDT As String = "Guardata_FacturasResumen"
        Public Const GetReporteFacturasResumen_AUD As String = "AuditaNET_FacturasResumen"
        Public Const GetReporteGetVentasCliente_100_GDT As String = "Guardata_GetVentasCliente_100"
        Public Const GetReporteGetVentasCliente_100_AUD As String = "AuditaNET_GetVentasCliente_100"
        Public Const GetReporteGetComprasProveedor_100_GDT As String = "Guardata_GetComprasProveedor_100"
        Public Const GetReporteGetComprasProveedor_100_AUD As String = "AuditaNET_GetComprasProveedor_100"
        Public Const GetReporteGetComprasProducto_100_GDT As String = "Guardata_GetComprasProducto_100"
        Public Const GetReporteGetComprasProducto_100_AUD As String = "AuditaNET_GetComprasProducto_100"
        Public Const GetReporteGetVentasProducto_100_GDT As String = "Guardata_GetVentasProducto_100"
        Public Const GetReporteGetVentasProducto_100_AUD As String = "AuditaNET_GetVentasProducto_100"
        Public Const GetReporteGetFacturasDuplicadas_GDT As String = "Guardata_GetFacturasDuplicadas"
        Public Const GetReporteGetFacturasDuplicadas_AUD As String = "AuditaNET_GetFacturasDuplicadas"
        ''' <summary>
        ''' From here the pattern flips: the member ending in Guardata holds a value with a
        ''' _Guardata suffix, while its partner holds the bare name with no suffix.
        ''' </summary>
        Public Const GetVentasAnualAuditaNET As String = "GetVentasAnual"
        Public Const GetVentasAnualGuardata As String = "GetVentasAnual_Guardata"
        Public Const GetComprasAnualAuditaNET As String = "GetComprasAnual"
        Public Const GetComprasAnualGuardata As String = "GetComprasAnual_Guardata"

        ''' <summary>
        ''' The values contain a hyphen (80-20) that the member names drop, so search by value, not
        ''' by member name, when tracing where one of these names appears.
        ''' </summary>
        Public Const GetClientes8020Guardata As String = "GetVentasCliente80-20_Guardata"
        Public Const GetClientes8020AuditaNET As String = "GetVentasCliente80-20"
        Public Const GetProveedores8020Guardata As String = "GetComprasProveedor80-20_Guardata"
        Public Const GetProveedores8020AuditaNET As String = "GetComprasProveedor80-20"
        Public Const GetComprasProductos8020Guardata As String = "GetComprasProducto80-20_Guardata"
        Public Const GetComprasProductos8020AuditaNET As String = "GetComprasProducto80-20"
        Public Const GetIngresoVsEgresoAnualGuardata As String = "IngresoVsEgresoAnual_Guardata"
        Public Const GetIngresoVsEgresoAnualAuditaNET As String = "IngresoVsEgresoAnual"
        Public Const GetVentasProductos8020Guardata As String = "GetVentasProducto80-20_Guardata"
        Public Const GetVentasProductos8020AuditaNET As String = "GetVentasProducto80-20"
        Public Const GetProductosAnual2Guardata As String = "GetProductosAnual2_Guardata"
        Public Const GetProductosAnual2AuditaNET As String = "GetProductosAnual2"
        Public Const GetClientSupplierRepCubeGuardata As String = "GetResumenClientSuplier_Guardata"
        Public Const GetClientSupplierRepCubeAuditaNET As String = "GetResumenClientSuplier"
        Public Const GetClientSupplierCubeGuardata As String = "ResumenAnualClientSupplier_Guardata"
        Public Const GetClientSupplierCubeAuditaNET As String = "ResumenAnualClientSupplier"
        ''' <summary>
        ''' A single name with no paired variant.
        ''' </summary>
        Public Const EmpresaVsSATAnual As String = "eDash_EmpresaVsSATAnual"
        ''' <summary>
        ''' These pairs repeat the ComplementosPagos names above with Facturas_ inserted after the
        ''' first underscore of the value.
        ''' </summary>
        Public Const GetGenericFacturasPagosProveedores_GDT As String = "Guardata_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosProveedores_AUD As String = "AuditaNET_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosClientes_GDT As String = "Guardata_Facturas_ComplementosPagosEmitidos"
        Public Const GetGenericFacturasPagosClientes_AUD As String = "AuditaNET_Facturas_ComplementosPagosEmitidos"
#End Region

#Region " Constantes Operacion"
        ''' <summary>
        ''' Book name for the operation constants, kept distinct from m_BookName.
        ''' </summary>
        Public Const m_BookNameOperacion As String = "gMaestraOperacion" '''<remarks>BookName for this class.</remarks>
        Public Const ReportedeOperacionesPrefac As String = "SP_RPT_Operacion"
#End Region

#Region "Properties"
        ''' <summary>
        '''       Gets or sets the connection information to the database
        ''' </summary>
        ''' <value>The connection information to the database</value>
        ''' <remarks>All data objects need this to connect to the database</remarks>
        Public Property ConnectionString() As String
            Get
                ' Goes through the field, not the gMaestraDAL property; if the property is
                ' reassigned after construction, this getter and setter still act on the original
                ' data-layer object.
                Return m_gMaestraDAL.ConnectionString
            End Get
            Set(value As String)
                m_gMaestraDAL.ConnectionString = value
            End Set
        End Property

#End Region  'Properties

#Region " Constructors and Destructors "

        ''' <summary>
        ''' Set once in the constructor. Methods that call through this field and those that call
        ''' through the gMaestraDAL property share this one instance only as long as the property is
        ''' not replaced.
        ''' </summary>
        Private m_gMaestraDAL As CLS_gMaestraDAL

#End Region  ' Constructors and Destructors

        ''' <summary>
        ''' Auto-implemented and publicly settable, so a caller can swap in a different
        ''' CLS_gMaestraDAL. Some methods below read this property and others read the field, so
        ''' such a swap reaches only the former.
        ''' </summary>
        Public Property gMaestraDAL As CLS_gMaestraDAL

        ''' <summary>
        ''' Creates the data-layer object and points both the field and the property at it;
        ''' ConnectionString is left for the caller to set afterwards.
        ''' </summary>
        Public Sub New()
            m_gMaestraDAL = New CLS_gMaestraDAL
            Me.gMaestraDAL = m_gMaestraDAL
        End Sub

#Region " Public Methods "

        ''' <summary>
        '''       Recupera el xml de la factura a través de su identificador
        ''' </summary>
        ''' <returns>XML</returns>
        Public Function GetXML(gMaestraID As Integer) As String
            ' Integer overload. A numeric ID passed as a String binds to the UUID overload below
            ' instead, so pass the ID as an Integer. There is no Try block, so the data layer's
            ' exception reaches the caller with its original type.
            Return Me.gMaestraDAL.GetXML(gMaestraID)
        End Function

        Public Function GetGenericXML(gMaestraUUID As String) As String
            ' Takes a UUID string like GetXML(String) but calls a separate data-layer method,
            ' GetGenericXML.
            Return Me.gMaestraDAL.GetGenericXML(gMaestraUUID)
        End Function

        ''' <summary>
        '''       Recupera el xml de la factura a través de su identificador
        ''' </summary>
        ''' <returns>XML</returns>
        Public Function GetXML(UUID As String) As String
            ' Selected whenever the argument is a String; exceptions propagate unchanged, as in
            ' the Integer overload.
            Return Me.gMaestraDAL.GetXML(UUID)
        End Function

        Public Function GetUUIDLByID(ID As String) As String
            ' The public name differs from the data-layer method it calls (GetUUIDByID). The ID
            ' arrives as a String and is passed on without conversion.
            Return Me.gMaestraDAL.GetUUIDByID(ID)
        End Function

        Public Function GetAcuseCancelado(gMaestraID As Integer) As String
            ' Same ID-versus-UUID overload pairing as GetXML: the argument's type alone decides
            ' which data-layer method runs.
            Return Me.gMaestraDAL.GetAcuseCancelado(gMaestraID)
        End Function

        Public Function GetAcuseCancelado(UUID As String) As String
            Return Me.gMaestraDAL.GetAcuseCancelado(UUID)
        End Function

        Public Function GetEntityObjects(Row As DataRow) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjects(Row)
            Catch ex As Exception
                ' Rethrowing as a new Exception keeps only the message. The original exception
                ' type, inner exception and stack trace are lost, so callers cannot catch specific
                ' data-layer exceptions from this method or from the others that use this pattern.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        '''       Data Access Method
        ''' </summary>
        ''' <param name="Row">Data row to load the EntityInfo object</param>
        ''' <param name="FieldName">Field name</param>
        ''' <returns>EntityInfo Object</returns>
        Public Function GetEntityObjects(Row As DataRow, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                Return Me.gMaestraDAL.GetEntityObjects(Row, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        '''       Get the EntityInfo Object from the database
        ''' </summary>
        ''' <param name="Id">Object Identifier</param>
        ''' <returns>EntityinfoObject</returns>
        Public Overridable Function GetEntityObjects(Id As Integer) As CLS_gMaestraInfo
            ' Overridable, so a derived class can replace how a single record is loaded by Id; the
            ' base version forwards through the field, not the property.
            Try
                Return m_gMaestraDAL.GetEntityObjects(Id)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        '''       Get a List of EntityInfo objects from the database filtered by Origen
        ''' </summary>
        ''' <returns> a List(Of CLS_gMaestraInfo)</returns>
        Public Function GetEntityObjects(Origen As String) As List(Of CLS_gMaestraInfo)
            Try
                ' Forwards through the field, while the two-argument overload below goes through
                ' the property.
                Return m_gMaestraDAL.GetEntityObjects(Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Data Access Method
        ''' </summary>
        ''' <returns>List(Of CLS_gMaestraInfo)</returns>
        Public Function GetEntityObjects(Origen As String, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjects(Origen, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetTaxes(FechaInicial As DateTime, FechaFinal As DateTime) As DataTable
            Try
                Return Me.gMaestraDAL.GetTaxes(FechaInicial, FechaFinal)
            Catch ex As Exception
                ' The only wrapper that adds context: a data-layer message "Timeout" becomes
                ' "GetTaxes: Timeout". The original exception object is still dropped.
                Throw New Exception($"GetTaxes: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        '''       Get a List of EntityInfo objects from the database filtered by DateRange
        ''' </summary>
        ''' <returns> a List(Of CLS_gMaestraInfo)</returns>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Calls the data-layer method spelled GetEntityObjectsbyFechas2 with a lower-case b; VB
        ''' name lookup is case-insensitive, so the spelling has no effect. The default Origen is a
        ''' plain comma-separated list.
        ''' </summary>
        Public Function GetEntityObjectsByFechas2(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsbyFechas2(FechaInicial, FechaFinal, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Data Access Method
        ''' </summary>
        ''' <returns>List(Of CLS_gMaestraInfo)</returns>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The default Origen here wraps each name in single quotes, unlike the FieldName overload
        ''' below, whose default is a plain comma list. When passing Origen explicitly, follow the
        ''' form of the chosen overload's own default.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                ' Mes arrives as a String and Anio as an Integer; this wrapper does no range check
                ' on either.
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsbyMesAño2(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño2(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsbyMesAño_BRADEVIK(CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                ' CampoFecha, fechainicial and fechafinal arrive as strings and AgrupacionIdList
                ' as a list. None are parsed or checked here, so their format, and a Nothing list,
                ' are left to the data layer.
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño_BRADEVIK(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsbyMesAño_Detalle_BRADEVIK(CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño_Detalle_BRADEVIK(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Overload with a leading IsRecibo flag; it is otherwise the same as the one above and is
        ''' chosen by that extra Boolean.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño_Detalle_BRADEVIK(IsRecibo As Boolean, CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño_Detalle_BRADEVIK(IsRecibo, CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetCancelledEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                ' Same parameter shape as GetEntityObjectsbyMesAño with FieldName, but it calls a
                ' different data-layer method, GetCancelledEntityObjectsbyMesAño.
                Return Me.gMaestraDAL.GetCancelledEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The eight wrappers from here share one shape: Mes, Anio and an optional plain comma-list
        ''' Origen go in, and a DataTable comes out. Each calls its own data-layer method, with
        ''' plain, Sum and 3_3 forms of the Impuestos and FacturasAndImpuestos queries.
        ''' </summary>
        Public Function GetImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAño(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            ' Neither this method nor those below it through UpdateVersionAud_Suc has a Try block,
            ' so data-layer exceptions keep their type and stack trace.
            Return Me.gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeXML)
        End Function

        ''' <summary>
        ''' The Boolean here is IncludeCancelled rather than IncludeXML. The compiler tells the two
        ''' GetDTbyMesAño overloads apart by the FieldName argument, not by what that flag means.
        ''' </summary>
        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeCancelled As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Return Me.gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeCancelled, FieldName, Origen)
        End Function

        Public Function GetDTbyMesAñoCalculado(Mes As String, Anio As Integer, IncludeCancelled As Boolean, Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
            ' Returns a Boolean from the data layer rather than a table, and passes the caller's
            ' SqlConnection on, so a caller can run this and the Calculado members below on one
            ' connection.
            Return Me.gMaestraDAL.GetDTbyMesAñoCalculado(Mes, Anio, IncludeCancelled, Origen, FieldName, Connection)
        End Function

        ''' <summary>
        ''' Para obtener las notas de credito de acuerdo a los DTs
        ''' </summary>
        Public Function GetNCDtByUUIDs(Anio As Integer, Mes As Integer, UUIDs As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
            ' UUIDs is a single String handed on unchanged; this wrapper does no splitting or
            ' quoting of several values.
            Return Me.gMaestraDAL.GetNCDtByUUIDs(Anio, Mes, UUIDs, FieldsMaestra, FieldsComprobante)
        End Function

        ''' <summary>
        ''' Para obtener las notas de credito de acuerdo a los DTs
        ''' </summary>
        Public Function GetNCDtByUUIDs2(Anio As Integer, Mes As Integer, TableName As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            ' Takes TableName instead of a UUID string and hands the value to the data layer as
            ' is, together with the caller's connection.
            Return Me.gMaestraDAL.GetNCDtByUUIDs2(Anio, Mes, TableName, FieldsMaestra, FieldsComprobante, Connection)
        End Function

        Public Function GetNCDtByUUIDsCalculado(Anio As Integer, Mes As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return Me.gMaestraDAL.GetNCDtByUUIDsCalculado(Anio, Mes, FieldsMaestra, FieldsComprobante, Connection)
        End Function

        Public Function GetDtTotalesCalculado(ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return Me.gMaestraDAL.GetDtTotalesCalculado(Connection)
        End Function

        Public Function getVersionAud_Sucursal() As String
            Return Me.gMaestraDAL.getVersionAud_Sucursal()
        End Function
        ''' <summary>
        ''' The version parameter is declared without a type, so it is Object and accepts any value.
        ''' The function always returns Nothing, so its result carries no information.
        ''' </summary>
        Public Function UpdateVersionAud_Suc(version) As Object
            Me.gMaestraDAL.UpdateVersionAud_Suc(version)
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds an output file name by filling a template. Each [COLUMN] token in OutputFormat is
        ''' replaced with that column's value from the record's first row, and values that parse as
        ''' dates become yyyyMMdd. On any failure the record's uuid is returned instead.
        ''' </summary>
        Public Function GetMaestraOutputFileName(gMaestraInfo As CLS_gMaestraInfo, OutputFormat As String) As String
            ' An empty or Nothing format means the uuid itself is the name. gMaestraInfo must not
            ' be Nothing: this line and the next sit outside the Try, so a null record throws
            ' instead of falling back.
            If String.IsNullOrEmpty(OutputFormat) Then Return gMaestraInfo.uuid
            Dim ReturnValue As String = gMaestraInfo.uuid
            Try
                ' Loads the record again by its ID to get every column as a DataTable; the info
                ' object supplies only ID and uuid.
                Dim gMaestraDT As DataTable = Me.gMaestraDAL.GetDtMaestraById(gMaestraInfo.ID)
                Dim dateFecha As DateTime = Nothing
                ReturnValue = OutputFormat
                ' Tokens whose column is missing from the table stay in the result literally, and
                ' columns without a token change nothing.
                For Each Column As DataColumn In gMaestraDT.Columns
                    Dim OldValue As String = String.Format("[{0}]", Column.ColumnName)
                    ' Reads Rows(0) only; an empty table throws here, and the Catch returns the
                    ' uuid.
                    Dim NewValue As String = gMaestraDT.Rows(0)(Column.ColumnName).ToString()
                    ' TryParse uses the current culture and runs on every column, so any value it
                    ' accepts as a date is rewritten, even outside date columns. The time of day
                    ' is dropped.
                    If DateTime.TryParse(NewValue, dateFecha) Then
                        ' The date is formatted with the invariant culture, so "/" is written as
                        ' a literal slash and the Replace below always removes it.
                        NewValue = dateFecha.ToString("yyyy/MM/dd", Global.System.Globalization.CultureInfo.InvariantCulture)
                        NewValue = NewValue.Replace("/", "")
                    End If
                    ' The token is upper-cased before a case-sensitive Replace, so OutputFormat
                    ' must write placeholders in upper case. With columns Serie = "A" and Nombre =
                    ' "Lote", the format "[SERIE]_[NOMBRE]" gives "A_Lote", while
                    ' "[Serie]_[Nombre]" comes back unchanged. Values are trimmed before
                    ' insertion.
                    ReturnValue = ReturnValue.Replace(OldValue.ToString().Trim().ToUpper(), NewValue.ToString().Trim())
                Next
                Return ReturnValue
            Catch ex As Exception
                ' Any exception, including a Nothing table or a missing row, yields the uuid, so
                ' callers cannot tell a failed fill from a template that produced the uuid.
                Return gMaestraInfo.uuid
            End Try
        End Function

#Region "SQL"
        ''' <summary>
        ''' Year-only queries; like every member in this region, they have no Try block and pass
        ''' exceptions through unchanged.
        ''' </summary>
        Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
            Return Me.gMaestraDAL.GetEntityObjectsbyAño(Anio)
        End Function

        Public Function GetEntityObjectsbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Return Me.gMaestraDAL.GetEntityObjectsbyAño(Anio, FieldName)
        End Function

        Public Function GetDTbyAño(Anio As Integer) As DataTable
            Return Me.gMaestraDAL.GetDTbyAño(Anio)
        End Function

        Public Function GetDTbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
            Return Me.gMaestraDAL.GetDTbyAño(Anio, FieldName)
        End Function
#End Region
#End Region  ' Public Methods

        ''' <summary>
        ''' Overridable and parameterless; it forwards through the field, so replacing the
        ''' gMaestraDAL property does not affect it.
        ''' </summary>
        Public Overridable Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjects()
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Despite the singular name, this makes the same data-layer call with the same arguments
        ''' as the GetEntityObjectsByUUID(UUID, conn) overload below, so the two behave alike.
        ''' </summary>
        Public Function GetEntityObjectByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
            Try
                ' conn is a String handed to the data layer, unlike the SqlConnection taken by the
                ' Calculado members.
                Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, conn)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, conn)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
            ' No Try block: an exception raised inside the caller's transaction reaches the caller
            ' with its original type and stack trace.
            Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, Transaction)
        End Function


        ''' <summary>
        ''' Data Access Method
        ''' </summary>
        ''' <returns>List(Of CLS_gMaestraInfo)</returns>
        Public Function GetEntityObjectsbyMesAño_MISATIX(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                ' Same parameter shape and default Origen as GetEntityObjectsbyMesAño with
                ' FieldName; only the data-layer method it calls differs.
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño_MISATIX(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsByUUID(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                ' The second argument's type picks the overload: a FieldNames value selects this
                ' one, a String the conn overload, and a CLS_SqlCommandWithTransaction the
                ' transaction overload.
                Return Me.gMaestraDAL.GetEntityObjectsByUUID(UUID, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class
End Namespace
