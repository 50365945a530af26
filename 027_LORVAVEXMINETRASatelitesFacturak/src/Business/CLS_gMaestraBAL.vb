' Puts a business layer in front of CLS_gMaestraDAL. Every public function passes its arguments to
' a data-access object and returns that object's result unchanged, adding no logic of its own. Two
' references reach the data layer, the dd field and the gMaestraDAL property. The constructor
' points both at one instance, so they agree until gMaestraDAL is replaced. Queries are keyed by
' record id, UUID, DataRow, origin list, date range or month and year, some with a FieldNames
' selector. Most wrappers catch any exception and rethrow a plain Exception with only the message,
' but the XML, cancellation-receipt and GetDTbyMesAño calls let exceptions through unchanged.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Data.SqlClient


Namespace Business
    Partial Public Class CLS_gMaestraBAL

#Region "Book Info"

        ''' <summary>
        ''' Identifying constants for the class. The BookName property below does not read
        ''' m_BookName; it asks dd instead, so this constant is not what BookName returns.
        ''' </summary>
        Public Const m_BookDescription As String = ""
        Public Const m_Version As String = "4.4.6.4"
        Public Const m_BookName As String = "gMaestra"

#End Region

#Region "Objetos"

        ''' <summary>
        ''' Created by the field initializer before the constructor body runs, so it already exists
        ''' when New assigns it. Methods that call dd keep using this instance even after
        ''' gMaestraDAL is set to another object.
        ''' </summary>
        Dim dd As New CLS_gMaestraDAL
#End Region

#Region "Sección Notebook"

#End Region

#Region "Shared variables"

        ''' <summary>
        ''' Public names, mostly in pairs that differ only by a prefix or suffix marking the
        ''' variant, so a caller can pick one of a pair. ResumenMensualCanceladosReportName and
        ''' EmpresaVsSATAnual have no partner.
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
        Public Const GetVentasAnualAuditaNET As String = "GetVentasAnual"
        Public Const GetVentasAnualGuardata As String = "GetVentasAnual_Guardata"
        Public Const GetComprasAnualAuditaNET As String = "GetComprasAnual"
        Public Const GetComprasAnualGuardata As String = "GetComprasAnual_Guardata"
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
        Public Const EmpresaVsSATAnual As String = "eDash_EmpresaVsSATAnual"
        Public Const GetGenericFacturasPagosProveedores_GDT As String = "Guardata_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosProveedores_AUD As String = "AuditaNET_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosClientes_GDT As String = "Guardata_Facturas_ComplementosPagosEmitidos"
        Public Const GetGenericFacturasPagosClientes_AUD As String = "AuditaNET_Facturas_ComplementosPagosEmitidos"

#End Region

        ''' <summary>
        ''' Aliases gMaestraDAL to dd so both call paths share one connection string and book. If a
        ''' caller later sets gMaestraDAL, the two paths no longer share them.
        ''' </summary>
        Public Sub New()
            gMaestraDAL = dd
        End Sub

#Region "Misc Properties"
        ''' <summary>
        ''' Stored on dd only. Wrappers that use gMaestraDAL see the same value only while that
        ''' property still refers to dd.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return dd.ConnectionString
            End Get
            Set(ByVal value As String)
                dd.ConnectionString = value
            End Set
        End Property

        ''' <summary>The book that dd reads and writes.</summary>
        Public ReadOnly Property BookName As String
            Get
                Return dd.BookName
            End Get
        End Property

        ''' <summary>
        ''' Backing field for gMaestraDAL; it is Nothing until the constructor assigns dd to it.
        ''' </summary>
        Private m_gMaestraDAL As CLS_gMaestraDAL
        ''' <summary>
        ''' Settable so another CLS_gMaestraDAL can be supplied, but the new object serves only the
        ''' wrappers written against gMaestraDAL. GetEntityObjects by row, id or origin, the
        ''' two-date query, GetEntityObjectsByFechas2, the quoted-origin month query,
        ''' ConnectionString and BookName still go to dd.
        ''' </summary>
        Public Property gMaestraDAL As CLS_gMaestraDAL
            Get
                Return Me.m_gMaestraDAL
            End Get
            Set(ByVal value As CLS_gMaestraDAL)
                Me.m_gMaestraDAL = value
            End Set
        End Property

#End Region

#Region "Misc Functions"

        ''' <summary>
        ''' The argument type picks the overload: an Integer id comes here and a String UUID goes to
        ''' the overload below. There is no Try block, so data-layer exceptions reach the caller
        ''' with their original type.
        ''' </summary>
        Public Function GetXML(gMaestraID As Integer) As String
            Return gMaestraDAL.GetXML(gMaestraID)
        End Function
        ''' <summary>
        ''' A UUID lookup kept separate from GetXML(String). Both pass the string straight through,
        ''' so which query runs is decided only by the data layer.
        ''' </summary>
        Public Function GetGenericXML(gMaestraUUID As String) As String
            Return gMaestraDAL.GetGenericXML(gMaestraUUID)
        End Function

        ''' <summary>
        ''' String overload of GetXML, forwarded without exception wrapping.
        ''' </summary>
        Public Function GetXML(UUID As String) As String
            Return gMaestraDAL.GetXML(UUID)
        End Function

        ''' <summary>
        ''' Same id-or-UUID overload pair as GetXML, here for the cancellation acknowledgement text,
        ''' and also without exception wrapping.
        ''' </summary>
        Public Function GetAcuseCancelado(gMaestraID As Integer) As String
            Return gMaestraDAL.GetAcuseCancelado(gMaestraID)
        End Function
        Public Function GetAcuseCancelado(UUID As String) As String
            Return gMaestraDAL.GetAcuseCancelado(UUID)
        End Function

        ''' <summary>
        ''' Maps one DataRow to an entity through dd. The catch replaces whatever the data layer
        ''' threw with a new Exception holding only its message, so callers lose the original type,
        ''' inner exception and stack trace.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_gMaestraInfo
            Try
                Return dd.GetEntityObjects(Row)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' This FieldName variant goes through gMaestraDAL rather than dd, and the selector is
        ''' passed unchanged.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                Return gMaestraDAL.GetEntityObjects(Row, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The only Overridable wrapper, so a derived class can change lookup by id while every
        ''' other overload stays fixed.
        ''' </summary>
        Public Overridable Function GetEntityObjects(ByVal Id As Integer) As CLS_gMaestraInfo
            Try
                Return dd.GetEntityObjects(Id)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' A String argument selects this list-returning overload rather than the single-entity
        ''' Integer one. Origen is handed to dd as given.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Origen As String) As List(Of CLS_gMaestraInfo)
            Try
                Return dd.GetEntityObjects(Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        Public Function GetEntityObjects(ByVal Origen As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return gMaestraDAL.GetEntityObjects(Origen, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The date pair goes to dd unchanged; whether the range ends are inclusive is settled by
        ''' the data layer.
        ''' </summary>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
            Try
                Return dd.GetEntityObjectsByFechas(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Unlike the FieldName overload of GetEntityObjectsByFechas, this one also passes Origen,
        ''' which defaults to the three origins as a plain comma-separated string, and it calls dd.
        ''' VB name binding ignores case, so the call to GetEntityObjectsbyFechas2 reaches the
        ''' data-layer member despite the different capitalisation.
        ''' </summary>
        Public Function GetEntityObjectsByFechas2(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return dd.GetEntityObjectsbyFechas2(FechaInicial, FechaFinal, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same date pair plus a FieldName selector, routed through gMaestraDAL instead of dd.
        ''' </summary>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' The default Origen here wraps each name in single quotes, as in
        ''' 'Clientes','Proveedores','Recibos de Nómina'. Every other Origen default in this class
        ''' is the unquoted form Clientes,Proveedores,Recibos de Nómina. Each string reaches the
        ''' data layer exactly as written, so the two defaults are different inputs.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                Return dd.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Mes is a String while Anio is an Integer. Both go to gMaestraDAL unchanged along with
        ''' IncludeXML and FieldName, so the month format is whatever the data layer accepts.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Cancelled-record counterpart of the FieldName month query, taking identical arguments
        ''' and defaults.
        ''' </summary>
        Public Function GetCancelledEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return gMaestraDAL.GetCancelledEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns a DataTable rather than entities. The 3_3 variant below takes the same arguments
        ''' and differs only in the data-layer method it calls.
        ''' </summary>
        Public Function GetImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return gMaestraDAL.GetImpuestosbyMesAño(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same arguments and Origen default as GetImpuestosbyMesAño, forwarded to its 3_3
        ''' data-layer counterpart.
        ''' </summary>
        Public Function GetImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return gMaestraDAL.GetImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ' Para obtener total de facturas y total de impuesto agrupados.
        Public Function GetFacturasAndImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' Uses the same forwarding and message-only rethrow as the tax queries above; its 3_3
            ' version follows.
            Try
                Return gMaestraDAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' 3_3 counterpart of the grouped invoice-and-tax query, with the same arguments.
            Try
                Return gMaestraDAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ' Para obtener total de facturas y total de impuesto sumados.
        Public Function GetImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' Summed form of the tax query. It is paired with a 3_3 version and with
            ' invoice-and-tax sum variants, all sharing one signature.
            Try
                Return gMaestraDAL.GetImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' 3_3 counterpart of the summed tax query.
            Try
                Return gMaestraDAL.GetImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' Summed invoice-and-tax query, forwarded to gMaestraDAL with Origen unchanged.
            Try
                Return gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            ' 3_3 counterpart of the summed invoice-and-tax query.
            Try
                Return gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The only month query with no Origen parameter and no exception wrapping, so the data
        ''' layer's own exception reaches the caller.
        ''' </summary>
        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            Return gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeXML)
        End Function

#End Region


    End Class
End Namespace
