' Works with fixed invoices ("Facturas Fijas") stored in eBook tables whose physical names are
' resolved at run time through CLS_MAESTRA. GetFacturasFijas builds a SELECT that joins the
' fixed-invoice header to business partners and lookup tables, applies an optional caller filter
' and returns a DataTable. GeneratePedido sends one SQL batch that copies a fixed invoice's header
' and detail rows into the order (Pedidos) tables and returns the new order header's identity.
' Both methods take the connection string per call, keep no state between calls and rewrap
' failures in an Exception whose message names the method.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.Sql
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text

Public Class CLS_FacturasFijasDAL

    Public Function GetFacturasFijas(ByVal Filtro As String, ByVal ConnectionString As String) As DataTable
        Dim ResultDT As DataTable = Nothing
        Try
            Dim _Entidad As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim EncabezadoFFT As String = _Entidad.GetHeaderTableName("Facturas Fijas")
            Dim ClientesT As String = _Entidad.GetHeaderTableName("Socios de negocio")
            Dim ProductosT As String = _Entidad.GetHeaderTableName("Productos")

            Dim query As New StringBuilder()
            query.AppendFormat("SELECT * FROM {0} A ", EncabezadoFFT, ClientesT, ProductosT)
            ' The inner join drops fixed invoices whose Cliente has no matching business-partner
            ' ID, while the left joins keep invoices whose Serie_Factura or Moneda finds no row.
            query.AppendFormat("INNER JOIN {0} B ON B.ID = A.Cliente ", ClientesT, EncabezadoFFT)
            query.AppendFormat("LEFT JOIN {0} C ON C.Id = A.Serie_Factura ", ProductosT, ClientesT)
            query.AppendFormat("LEFT JOIN {0} D ON D.Id = A.Moneda ", ProductosT, EncabezadoFFT)
            query.AppendFormat("LEFT JOIN {1} E ON E.Id = A.Uso_CFDI ", "", EncabezadoFFT)
            query.AppendFormat("WHERE A.{0} <> 0 ", EncabezadoFFT)

            ' Nothing is added for a null or empty filter; otherwise "AND " ends a line and the
            ' filter text follows verbatim, so it must be a complete SQL condition written against
            ' the aliases A to E.
            If Not String.IsNullOrEmpty(Filtro) Then
                If Filtro IsNot Nothing Then
                    query.AppendLine("AND ")
                    query.AppendFormat("{0}", Filtro)
                End If
            End If

            ResultDT = SqlHelper.ExecuteDatatable(query.ToString(), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener las facturas fijas registradas. GetFacturasFijas@CLS_FacturasFijasDAL/Error: {0}", ex.Message))
        End Try

        Return ResultDT
    End Function

    Public Function GeneratePedido(ByVal IDFacturaFija As Integer, ByVal ConnectionString As String) As Integer
        Dim FFReturnValue As Integer = 0
        Dim PedidoReturnValue As Integer

        Try
            Dim Entidad As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim FFEntidadHeader As String = Entidad.GetHeaderTableName("Facturas Fijas")
            Dim FFEntidadDetail As String = Entidad.GetDetailTableName("Facturas Fijas")
            Dim PedidosHeader As String = Entidad.GetHeaderTableName("Pedidos")
            Dim PedidosDetail As String = Entidad.GetDetailTableName("Pedidos")
            ' The current user's initials are inserted as a quoted literal into the header and
            ' into every detail row.
            Dim _Usuario As String = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales

            Dim query As New System.Text.StringBuilder("")
            query.AppendLine()
            query.AppendLine("--CREA UN NUEVO ENCABEZADO A PARTIR DE UNA FACTURA ---")
            query.AppendLine("DECLARE @ENTITY_PEDIDOS AS INT, @ENTITY_ENCABEZADO AS INT, @POS_PEDIDO AS SMALLINT, @NumDoc AS SMALLINT, @NumDoc_Detail AS SMALLINT") ' Variables para el encabezado de la nueva factura
            query.AppendLine("--INSERTA NUEVO ENCABEZADO DE PEDIDO A PARTIR DEL ENCABEZADO DE FACTURAS FIJAS---")
            query.AppendFormat("INSERT INTO {0} ", PedidosHeader)
            query.AppendLine("(pUsuario, Empresa, TipoPedido, Cliente, ClientReceptor, ClienReceptorNombre, Serie_Factura, Moneda, TipoCambio, ")
            query.AppendLine("Uso_CFDI, DiasCredito, Metodo_Pago, Facturar_a, fechaPago, LugarExpedicion, Vendedor, ")
            query.AppendLine("OrdenCompra, ContactoCliente, CorreoElectronico, Observaciones, Cancelar, ")
            query.AppendLine("NumDoc_PedidoLog, pFecha, pHora, pEstacion)")
            query.AppendLine("SELECT ")
            query.AppendFormat("'{0}', ", _Usuario)
            query.AppendLine("Empresa, TipoPedido, Cliente, ClienteReceptor, ClientReceptorNombre, Serie_Factura, Moneda, TipoCambio, ")
            query.AppendLine("Uso_CFDI, DiasCredito, Metodo_Pago, Facturar_a, fechaPago, LugarExpedicion, Vendedor, ")
            query.AppendLine("OrdenCompra, ContactoCliente, CorreoElectronico, Observaciones, Cancelar, ")
            query.AppendLine("@NumDoc, ")
            ' Style 102 renders the date as yyyy.mm.dd and style 114 as hh:mi:ss:mmm cut to eight
            ' characters, for example 14:05:09, so both stamps come from the database server
            ' clock.
            query.AppendLine("CONVERT(VARCHAR(12), GETDATE(), 102), CONVERT(VARCHAR(8), GETDATE(), 114), ")
            query.AppendLine("'' ")
            query.AppendFormat("FROM {0} ", FFEntidadHeader)
            query.AppendLine("A")
            query.AppendFormat("WHERE A.pID = {0}", IDFacturaFija)
            query.AppendLine("")
            ' SCOPE_IDENTITY runs right after the header insert, so the detail rows and the final
            ' SELECT get the new header's identity rather than one from another scope.
            query.AppendLine("SET @POS_PEDIDO = SCOPE_IDENTITY()")
            query.AppendLine("--REGISTRA EL DETALLE AL PEDIDO---")
            query.AppendFormat("INSERT INTO {0} ", PedidosDetail)
            query.AppendLine("(IdMaster, NumDoc_Pedido, Codigo_Producto, Cantidad, Cant_Original, Precio, Importe, Unidad, Descripcion, Descuento, pFecha, pEstacion, pHora, pID, pIDMaster, pUsuario) ")
            ' Cantidad and Cant_Original both start from pCantidad, and Importe is recomputed as
            ' quantity times unit price, for example 3 × 10.50 = 31.50; Descuento is copied but
            ' not subtracted.
            query.AppendLine("SELECT B.Num_Par, @NumDoc_Detail, B.Clave, B.pCantidad, B.pCantidad, B.PrecioUnitario, B.pCantidad * B.PrecioUnitario, '', B.Descripcion, B.Descuento, ")
            ' pID is derived from the line number, so Num_Par 2 gives 512, and pIDMaster links
            ' each line to the new header.
            query.AppendLine("CONVERT(VARCHAR(12), GETDATE(), 102), '', CONVERT(VARCHAR(8), GETDATE(), 114), B.Num_Par * 256, @POS_PEDIDO, ")
            query.AppendFormat("'{0}' ", _Usuario)
            query.AppendLine("")
            ' Detail lines are chosen by pIDMaster equal to the fixed invoice id and inserted in
            ' ascending Num_Par order.
            query.AppendFormat("FROM {0} B WHERE B.pIDMaster = {1} ORDER BY B.Num_Par ASC", FFEntidadDetail, IDFacturaFija)
            query.AppendLine("")
            query.AppendLine("")
            query.AppendLine("EXEC SP_ProcedimientosEntidades @ENTITY_ENCABEZADO, @ENTITY_PEDIDOS")
            query.AppendLine("")
            query.AppendLine("--*---MODIFICA LA VISIBILIDAD DE LAS FORMAS DOC---*")
            query.AppendLine("UPDATE ADMCAT_03 SET Activo = 1")
            query.AppendLine("")
            query.AppendLine("SELECT @POS_PEDIDO")

            Dim ReturnValue As Object
            ReturnValue = SqlHelper.ExecuteScalar(query.ToString(), ConnectionString)

            PedidoReturnValue = 0
            ' TryParse leaves 0 when the scalar's text is not a valid Short, so a return of 0
            ' means no order id was obtained.
            Short.TryParse(CType(ReturnValue, String), PedidoReturnValue)
            'Pedido exitoso, al menos exitoso por el encabezado
            FFReturnValue = PedidoReturnValue
        Catch ex As Exception
            Throw New Exception(String.Format("Error al generar pedido acorde a factura fija. GeneratePedido@CLS_FacturasFijasDAL/Error: {0}", ex.Message))
        End Try

        Return FFReturnValue
    End Function

End Class
