' Copies invoices from per-link Access databases into the system, one configuration row per link,
' and records how far each link has been read. ImportDocuments gets the configuration list from
' GetConfigurations, which fills the m_InterfaseConfigInfo field once and then reuses it. It
' builds each link's header query with GetDocuemntHeaderQuery and each header's line query with
' GetDocumentDetailQuery, maps the rows into an operation with detail lines, passes it to Insert,
' then persists the header number through UpdateLastFolio. The stored UltimoFolio is the
' watermark: the header query returns only numbers above it, ascending, so each successful insert
' moves it forward.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces
Partial Public Class CLS_InterfaseBrararaDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Key handed to CLS_MAESTRA.GetHeaderTableName by GetDocumentId, GetConfigurations and
    ''' UpdateLastFolio to resolve the configuration table's name; when that lookup returns null or
    ''' empty, each of them throws.
    ''' </summary>
    Public Const BookName As String = "InterfaseBrararaCfg"
    ''' <summary>
    ''' Configuration cache shared by GetConfigurations and ImportDocuments. Once it holds at least
    ''' one item, GetConfigurations returns it without rereading the table, so LastFolio values
    ''' advanced in memory by ImportDocuments carry over to the next import on the same instance.
    ''' </summary>
    Private m_InterfaseConfigInfo As List(Of CLS_InterfaseBrararaInfo)

#Region "Methods"

    ''' <summary>
    ''' Runs one pass over every configured link: open its Access file, read pending headers, and
    ''' for each header that has at least one detail row insert the document and advance UltimoFolio
    ''' to that header's Nmero. Any exception stops the whole pass and is rethrown with only its
    ''' message text kept.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            ' The field is assigned here, so when GetConfigurations finds no rows and gives back
            ' Nothing the field stays Nothing and the next call reads the table again.
            m_InterfaseConfigInfo = GetConfigurations()

            If Not m_InterfaseConfigInfo Is Nothing Then

                If m_InterfaseConfigInfo.Count > 0 Then

                    For Each m_InterfaseConfigurationInfo In m_InterfaseConfigInfo

                        Dim m_PatchCommand As String
                        Dim m_DataTable As DataTable
                        Dim m_DataRowHeder As DataRow
                        Dim m_DataRowDetalle As DataRow

                        ' A Nothing entry or an Id of zero or less reaches the Else branch, whose
                        ' exception ends the loop through the Catch below, so links after it in
                        ' the list are not imported in this pass.
                        If Not m_InterfaseConfigurationInfo Is Nothing AndAlso m_InterfaseConfigurationInfo.Id > 0 Then

                            ' m_PatchCommand holds the Access connection string built from the
                            ' link's DatabasePath; it is reused for both the header and the detail
                            ' queries of this link.
                            m_PatchCommand = MSAccess.AccessConnectionString(m_InterfaseConfigurationInfo.DatabasePath, String.Empty)

                            'aqui comprobamos que le exite el documento en la tabla de encabezado
                            m_DataTable = MSAccess.ExecuteDataTable(m_PatchCommand, CStr(GetDocuemntHeaderQuery(m_InterfaseConfigurationInfo)), Nothing, Nothing)

                            If Not m_DataTable Is Nothing Then

                                If m_DataTable.Rows.Count > 0 Then

                                    For Each m_DataRowHeder In m_DataTable.Rows
                                        ' A header is processed only if Nmero is non-null, numeric
                                        ' and above zero; rows failing any of the three checks are
                                        ' skipped without error and do not move the watermark.
                                        If Not IsDBNull(m_DataRowHeder("Nmero")) Then
                                            If IsNumeric(m_DataRowHeder("Nmero")) Then
                                                If CInt(m_DataRowHeder("Nmero")) > 0 Then
                                                    ' Lines are fetched by the header's Identificador,
                                                    ' the same value later stored in NumeroRemision. A
                                                    ' null Identificador makes CInt throw, which aborts
                                                    ' the whole import.
                                                    Dim m_DataTableDetalle As DataTable = MSAccess.ExecuteDataTable(m_PatchCommand, GetDocumentDetailQuery(CInt(m_DataRowHeder("Identificador"))), Nothing, Nothing)
                                                    If Not m_DataTableDetalle Is Nothing Then
                                                        ' A header with no detail rows is not inserted and
                                                        ' does not set LastFolio itself, but a later
                                                        ' inserted header passes it. Example: LastFolio 100,
                                                        ' header 101 has no lines and 102 has lines; 102 is
                                                        ' inserted, UltimoFolio becomes 102, and 101 is no
                                                        ' longer selected on later runs.
                                                        If m_DataTableDetalle.Rows.Count > 0 Then
                                                            Dim m_InterfaseGenericOperationInfo As New CLS_InterfaseGenericOperationInfo

                                                            With m_InterfaseGenericOperationInfo
                                                                ' Every column is read through ToString, so a DBNull
                                                                ' becomes an empty string. The CDec, CInt and CBool
                                                                ' conversions below throw on an empty string, so a
                                                                ' null in any numeric or flag column aborts the
                                                                ' import at this header.
                                                                .TipoComprobante.Descripcion = m_DataRowHeder("CFDInterno").ToString().Trim()
                                                                .FolioNumber = m_DataRowHeder("FolioNumberInt").ToString().Trim()
                                                                ' The series comes from the link's configuration,
                                                                ' not from the header row, even though the header
                                                                ' query also selects Serie as Serie1.
                                                                .FolioSerie = m_InterfaseConfigurationInfo.DefaultSerie
                                                                .Sucursal.Id = CInt(m_DataRowHeder("Sucursal").ToString().Trim())
                                                                .FormaPago = m_DataRowHeder("FormaPagoDes").ToString().Trim()
                                                                .CondicionesPago = m_DataRowHeder("CondicionesPago").ToString().Trim()
                                                                .MetodoPago = m_DataRowHeder("MetodoPago").ToString().Trim()
                                                                .MotivoDescuento = m_DataRowHeder("Rappel").ToString().Trim()
                                                                .Moneda = m_DataRowHeder("AuxiliarMoneda").ToString().Trim()
                                                                .Paridad = CDec(m_DataRowHeder("CambioEnPesos").ToString().Trim())
                                                                ' NumeroControl takes Nmero, the same value that
                                                                ' becomes LastFolio once this document is inserted.
                                                                .NumeroControl = m_DataRowHeder("Nmero").ToString().Trim()
                                                                .NumeroOrden = m_DataRowHeder("NumeroOrden").ToString().Trim()
                                                                .NumeroRemision = m_DataRowHeder("Identificador").ToString().Trim()

                                                                .Receptor.ClaveCliente = m_DataRowHeder("ClaveCliente").ToString().Trim()
                                                                .Receptor.Rfc = m_DataRowHeder("RFC").ToString().Trim()
                                                                .Receptor.NombreComercial = m_DataRowHeder("NombreCliente").ToString().Trim()
                                                                .Receptor.RazonSocial = m_DataRowHeder("Cliente").ToString().Trim()

                                                                ' The address columns do not map in numeric order:
                                                                ' Direccion1 feeds Calle, Direccion3 feeds
                                                                ' noExterior, Direccion2 feeds noInterior,
                                                                ' Direccion4 feeds Colonia, and Zona feeds
                                                                ' CodigoPostal.
                                                                .Receptor.DomicilioFical.Calle = m_DataRowHeder("Direccion1").ToString().Trim()
                                                                .Receptor.DomicilioFical.noExterior = m_DataRowHeder("Direccion3").ToString().Trim()
                                                                .Receptor.DomicilioFical.noInterior = m_DataRowHeder("Direccion2").ToString().Trim()
                                                                .Receptor.DomicilioFical.Referencia = m_DataRowHeder("Referencia").ToString().Trim()
                                                                .Receptor.DomicilioFical.Colonia = m_DataRowHeder("Direccion4").ToString().Trim()
                                                                .Receptor.DomicilioFical.Localidad = m_DataRowHeder("Localidad").ToString().Trim()
                                                                .Receptor.DomicilioFical.Municipio = m_DataRowHeder("Ciudad").ToString().Trim()
                                                                .Receptor.DomicilioFical.Estado = m_DataRowHeder("Estado").ToString().Trim()
                                                                .Receptor.DomicilioFical.Pais = m_DataRowHeder("Pais").ToString().Trim()
                                                                .Receptor.DomicilioFical.CodigoPostal = m_DataRowHeder("Zona").ToString().Trim()
                                                                .Receptor.Email = m_DataRowHeder("Email").ToString().Trim()

                                                                ' Only the name, legal name, street and state of
                                                                ' EntregarA are set here; its other address fields
                                                                ' are not touched by this mapping.
                                                                .EntregarA.NombreComercial = m_DataRowHeder("EntregarA").ToString().Trim()
                                                                .EntregarA.RazonSocial = m_DataRowHeder("DescripcionCliente").ToString().Trim()
                                                                .EntregarA.DomicilioFical.Calle = m_DataRowHeder("EntregarDireccion").ToString().Trim()
                                                                .EntregarA.DomicilioFical.Estado = m_DataRowHeder("EntregarEstado").ToString().Trim()

                                                                .Subtotal = CDec(m_DataRowHeder("Subtotal").ToString().Trim())
                                                                .DescuentoPorciento = CDec(m_DataRowHeder("PorDescuento").ToString.Trim)
                                                                .DescuentoImporte = CDec(m_DataRowHeder("ImporteDescuento").ToString.Trim)
                                                                .IvaRetenido = CDec(m_DataRowHeder("RetencionIVA").ToString.Trim)
                                                                .IsrRetenido = CDec(m_DataRowHeder("RetencionISR").ToString.Trim)
                                                                .TasaIva = CDec(m_DataRowHeder("TasaIva").ToString.Trim)
                                                                .TotalIva = CDec(m_DataRowHeder("Impuesto").ToString.Trim)
                                                                .ISHPorciento = CDec(m_DataRowHeder("TasaImpuesto4").ToString.Trim)
                                                                .ISHImporte = CDec(m_DataRowHeder("Impuesto4").ToString.Trim)
                                                                .TotalImporte = CDec(m_DataRowHeder("Total").ToString.Trim)
                                                                .Estatus = m_DataRowHeder("Status").ToString.Trim()

                                                                .Observaciones1 = m_DataRowHeder("Comentario1").ToString.Trim
                                                                .Observaciones2 = m_DataRowHeder("Comentario2").ToString.Trim
                                                                .Observaciones3 = m_DataRowHeder("Comentario3").ToString.Trim
                                                                .Observaciones4 = m_DataRowHeder("Comentario4").ToString.Trim
                                                                .Observaciones5 = m_DataRowHeder("Comentario5").ToString.Trim

                                                                .ExtraNumerico1 = CDec(m_DataRowHeder("Des1").ToString.Trim)
                                                                .ExtraNumerico2 = CDec(m_DataRowHeder("Des2").ToString.Trim)
                                                                .ExtraNumerico3 = CDec(m_DataRowHeder("Des3").ToString.Trim)
                                                                .ExtraNumerico4 = CDec(m_DataRowHeder("Des4").ToString.Trim)
                                                                .ExtraNumerico5 = CDec(m_DataRowHeder("Des5").ToString.Trim)
                                                                ' esEditable is taken from the Pagada column through
                                                                ' CBool on its text, so the value must render as
                                                                ' text CBool accepts, such as True or False.
                                                                .esEditable = CBool(m_DataRowHeder("Pagada").ToString.Trim)
                                                                .IepsPorciento = CDec(m_DataRowHeder("TasaImpuesto3").ToString.Trim)
                                                                .IepsImporte = CDec(m_DataRowHeder("Impuesto3").ToString.Trim)

                                                                ' Each DFacturas row becomes one detail line,
                                                                ' appended in the order the detail query returns
                                                                ' them; that query has no ORDER BY.
                                                                For Each m_DataRowDetalle In m_DataTableDetalle.Rows

                                                                    Dim m_InterfaseDetailInfo As New CLS_OperacionDetalleInfo

                                                                    With m_InterfaseDetailInfo
                                                                        .Cantidad = CDec(m_DataRowDetalle("Cantidad").ToString().Trim())
                                                                        .Unidades = m_DataRowDetalle("Unidades1").ToString().Trim()
                                                                        .Identificacion = m_DataRowDetalle("Referencia1").ToString().Trim()
                                                                        .Codigo = m_DataRowDetalle("Articulo").ToString().Trim()
                                                                        .Descripcion = m_DataRowDetalle("Descripcion").ToString().Trim()
                                                                        .ValorUnitario = CDec(m_DataRowDetalle("Precio").ToString().Trim())
                                                                        .DescuentoPorciento = CDec(m_DataRowDetalle("PorDescuento").ToString.Trim)
                                                                        .DescuentoImporte = CDec(m_DataRowDetalle("ImporteDescuento").ToString.Trim)
                                                                        .IvaPorciento = CDec(m_DataRowDetalle("TasaIva").ToString.Trim)
                                                                        .IvaImporte = CDec(m_DataRowDetalle("Impuesto").ToString.Trim)
                                                                        .Importe = CDec(m_DataRowDetalle("Importe").ToString.Trim)
                                                                        .Observaciones = m_DataRowDetalle("Informacion").ToString.Trim
                                                                        .Pedimento = m_DataRowDetalle("Pedimento").ToString.Trim
                                                                        ' The pedimento date is stored as text, so its
                                                                        ' format follows the ToString of the value read from
                                                                        ' Access under the current culture.
                                                                        .FhaPedimento = m_DataRowDetalle("FechaPedimento").ToString.Trim
                                                                        .AduanaPedimento = m_DataRowDetalle("Aduana").ToString.Trim
                                                                        .IepsPorcentaje = CDec(m_DataRowDetalle("TasaImpuesto3").ToString.Trim)
                                                                        .IepsImporte = CDec(m_DataRowDetalle("Impuesto3").ToString.Trim)
                                                                        .Observaciones2 = m_DataRowDetalle("Encabezado1").ToString.Trim
                                                                        .Observaciones3 = m_DataRowDetalle("Encabezado2").ToString.Trim
                                                                        .Observaciones4 = m_DataRowDetalle("Encabezado3").ToString.Trim
                                                                        .Observaciones5 = m_DataRowDetalle("Encabezado4").ToString.Trim

                                                                        .ExtraNumerico1 = CDec(m_DataRowDetalle("Des1").ToString.Trim)
                                                                        .ExtraNumerico2 = CDec(m_DataRowDetalle("Des2").ToString.Trim)
                                                                        .ExtraNumerico3 = CDec(m_DataRowDetalle("Des3").ToString.Trim)
                                                                        .ExtraNumerico4 = CDec(m_DataRowDetalle("Des4").ToString.Trim)
                                                                        .ExtraNumerico5 = CDec(m_DataRowDetalle("Des5").ToString.Trim)


                                                                    End With

                                                                    m_InterfaseGenericOperationInfo.Detalle.Add(m_InterfaseDetailInfo)


                                                                Next

                                                            End With

                                                            'Aqui intentamos insertar el documento
                                                            Insert(m_InterfaseGenericOperationInfo)
                                                            ' Runs only after Insert returns; if Insert throws,
                                                            ' the Catch ends the import before the watermark
                                                            ' moves, so the same header is selected again next
                                                            ' run. Example: Nmero "1523" gives LastFolio 1523,
                                                            ' which UpdateLastFolio writes to UltimoFolio for
                                                            ' this link's Codigo.
                                                            m_InterfaseConfigurationInfo.LastFolio = CLng(m_DataRowHeder("Nmero").ToString().Trim())
                                                            ' The object updated is the cached entry, so a later
                                                            ' ImportDocuments call on this instance builds its
                                                            ' header query from the new value. The header query
                                                            ' for this link was already run, so rows in the
                                                            ' current loop are unaffected.
                                                            UpdateLastFolio(m_InterfaseConfigurationInfo)

                                                        End If

                                                    End If

                                                End If

                                            End If

                                        End If

                                    Next

                                End If

                            End If

                        Else
                            ' Raised inside the Try, so it reaches the caller wrapped with the
                            ' prefix built below.
                            Throw New Exception("El Id de la interfase, Debe ser mayor que Cero(0)")
                        End If

                    Next

                End If

            End If

        Catch Ex As Exception
            ' The new exception keeps only the message text, not the original type or stack. A
            ' message already wrapped by GetConfigurations gets a second prefix here.
            Dim m_ErrrorText As String = String.Format("Error al cargar los documentos, detalle: {0}", Ex.Message)
            Console.WriteLine(m_ErrrorText)
            Throw New Exception(m_ErrrorText)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the header SELECT for a link; the function has no As clause, so the caller converts
    ''' the result with CStr. Both modes keep only Status 1 invoices whose Forma de Venta matches a
    ''' Series row with Typ Doc 1, numbered above LastFolio, for the link's IdEmpresa.
    ''' </summary>
    Private Function GetDocuemntHeaderQuery(ByVal m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo)

        Dim m_StringBuilder As New StringBuilder

        ' A BrararaMode other than Brarara1 or Brarara2 matches no case, so the query text is an
        ' empty string.
        Select Case m_InterfaseConfigurationInfo.BrararaMode
            Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara1

                ' Brarara1 inner-joins Pedidos Anteriores on the order number, so an invoice with
                ' no matching earlier order is excluded, and Empresa in the filter comes from that
                ' table.
                m_StringBuilder.AppendLine("SELECT Facturas.*, [Pedidos Anteriores].Empresa, Facturas.Serie as Serie1 FROM Facturas ")

                m_StringBuilder.AppendLine("INNER JOIN [Pedidos Anteriores] ON [Pedidos Anteriores].Pedido = Facturas.[Nm Pedido] ")
                ' Although this is a LEFT JOIN, the WHERE tests Series.[Typ Doc] = 1, so invoices
                ' with no matching series row are dropped anyway.
                m_StringBuilder.AppendLine("LEFT JOIN Series ON Series.[Descripcin Serie] = Facturas.[Forma de Venta] ")

                ' The derived table ProductosAgrupados is joined on SRE, but none of its columns
                ' are selected or filtered on.
                m_StringBuilder.AppendLine("LEFT JOIN ( ")
                m_StringBuilder.AppendLine("             SELECT [Catlogo de Clientes - Productos].SRE ")
                m_StringBuilder.AppendLine("             FROM [Catlogo de Clientes - Productos] ")
                m_StringBuilder.AppendLine(") AS ProductosAgrupados ON ProductosAgrupados.SRE = Facturas.[Forma de Venta] ")
                ' Argument {0} is IdEmpresa and {1} is LastFolio, both written into the text as
                ' numbers. Example: IdEmpresa 3 and LastFolio 250 give WHERE ... Facturas.Nmero >
                ' 250 and Empresa = 3.
                m_StringBuilder.AppendLine(String.Format("WHERE Facturas.Status = 1 AND Series.[Typ Doc] = 1 AND Facturas.Nmero > {1} and Empresa = {0} ", m_InterfaseConfigurationInfo.IdEmpresa, m_InterfaseConfigurationInfo.LastFolio))
                ' Ascending order lets ImportDocuments advance UltimoFolio after each insert while
                ' keeping it at the highest number inserted so far.
                m_StringBuilder.AppendLine("ORDER BY Facturas.Nmero ASC")

            Case CLS_InterfaseBrararaInfo.eBrararaMode.Brarara2

                ' Unlike Brarara1, this mode has no join to Pedidos Anteriores, so Empresa in the
                ' filter has to resolve from the Facturas or Series columns.
                m_StringBuilder.AppendLine("SELECT Facturas.*, Facturas.Serie as Serie1 FROM Facturas ")

                m_StringBuilder.AppendLine("LEFT JOIN Series ON Series.[Descripcin Serie] = Facturas.[Forma de Venta] ")
                ' The empty AppendLine calls only add line breaks to the SQL text.
                m_StringBuilder.AppendLine("")
                m_StringBuilder.AppendLine("")

                ' Same filter and ordering as Brarara1, with the same placement of IdEmpresa as
                ' {0} and LastFolio as {1}.
                m_StringBuilder.AppendLine(String.Format("WHERE Facturas.Status = 1 AND Series.[Typ Doc] = 1 AND Facturas.Nmero > {1} and Empresa = {0} ", m_InterfaseConfigurationInfo.IdEmpresa, m_InterfaseConfigurationInfo.LastFolio))
                m_StringBuilder.AppendLine("ORDER BY Facturas.Nmero ASC")

        End Select

        Return m_StringBuilder.ToString()

    End Function

    ''' <summary>
    ''' Builds the line query for one invoice. Example: FactId 42 gives SELECT * FROM DFacturas,
    ''' some line breaks, then WHERE DFacturas.[Identificador] = 42; the breaks are only whitespace
    ''' to the SQL engine.
    ''' </summary>
    Private Function GetDocumentDetailQuery(ByVal FactId As Integer) As String

        Dim StringBuilder As New StringBuilder("SELECT * FROM DFacturas ")
        StringBuilder.AppendLine()
        StringBuilder.AppendLine("")
        StringBuilder.AppendLine("")
        StringBuilder.AppendLine(String.Format("WHERE DFacturas.[Identificador] = {0}", FactId))

        Return StringBuilder.ToString

    End Function

#End Region

#Region "Methods SQL"
    ''' <summary>
    ''' Reads the lowest CodigoAt from the configuration table. The table name is resolved through
    ''' ConnectionString, but the SELECT runs on [GLOBAL].CONFIG.SystemConnectionString. For an
    ''' empty table ExecuteScalar gives Nothing, which CInt turns into 0.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim m_TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim m_HeaderTable As String = m_TableName
            If Not String.IsNullOrEmpty(m_HeaderTable) Then
                Dim m_StringBuilder As New StringBuilder
                m_StringBuilder.AppendLine($"SELECT TOP 1 CodigoAt FROM {m_HeaderTable} ")
                ' The leading -- makes this line a SQL comment, so no Status filter applies; the
                ' format string has no placeholder, so its second argument is not used.
                m_StringBuilder.AppendLine(String.Format("--WHERE Status = '1' ", m_HeaderTable))
                ' With TOP 1, this ascending order picks the lowest CodigoAt.
                m_StringBuilder.AppendLine($"ORDER BY CodigoAt ")
                m_StringBuilder.AppendLine("")
                Dim m_CommandText As String = m_StringBuilder.ToString()
                Return CInt(SqlHelper.ExecuteScalar(m_CommandText, [GLOBAL].CONFIG.SystemConnectionString))
            Else
                Throw New Exception($"No se pudo recupera el nombre de la tabla para el libro {BookName}")
            End If

        Catch Ex As Exception
            Dim m_ErrrorText As String = $"Error al obtener lista de Container, detalle: {Ex.Message}"
            Console.WriteLine(m_ErrrorText)
            Throw New Exception(m_ErrrorText)
        End Try
    End Function
    ''' <summary>
    ''' Maps one configuration row. If Codigo, Empresa, UltimoFolio or BrararaMode is null, that
    ''' property keeps its default value. A default Id of zero makes ImportDocuments throw for that
    ''' link.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_InterfaseBrararaInfo

        Dim m_InterfaseConfigurationInfo As New CLS_InterfaseBrararaInfo

        With m_InterfaseConfigurationInfo
            'El Id es obligatorio, esto es para ubicar un registro en especifico a actualizar
            If Not IsDBNull(Row("Codigo")) Then
                .Id = CLng(Row("Codigo"))
            End If

            If Not IsDBNull(Row("Empresa")) Then
                .IdEmpresa = CInt(Row("Empresa"))
            End If

            ' UbicacionBD and SerieDefault go through ToString, so a null becomes an empty string
            ' rather than leaving the property unset.
            .DatabasePath = Row("UbicacionBD").ToString().Trim()
            .DefaultSerie = Row("SerieDefault").ToString().Trim()

            If Not IsDBNull(Row("UltimoFolio")) Then
                .LastFolio = CLng(Row("UltimoFolio"))
            End If

            If Not IsDBNull(Row("BrararaMode")) Then
                ' CType to the enum does not check that the integer names a member; any other
                ' value is stored as is, and GetDocuemntHeaderQuery then gives an empty query for
                ' this link.
                .BrararaMode = CType(CInt(Row("BrararaMode")), CLS_InterfaseBrararaInfo.eBrararaMode)
            End If

        End With

        Return m_InterfaseConfigurationInfo

    End Function

    ''' <summary>
    ''' Returns the cached list when it has items; otherwise reads every row of the configuration
    ''' table through ConnectionString and maps each with GetEntityObject. This function does not
    ''' write the field; ImportDocuments stores what it returns.
    ''' </summary>
    Public Function GetConfigurations() As List(Of CLS_InterfaseBrararaInfo)

        Try

            If m_InterfaseConfigInfo Is Nothing OrElse m_InterfaseConfigInfo.Count <= 0 Then

                Dim m_TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim m_Table As String = m_TableName

                If Not String.IsNullOrEmpty(m_Table) Then

                    Dim m_DataTable As DataTable
                    Dim m_CommandText As String

                    m_CommandText = String.Format("SELECT * FROM {0} ", m_Table)
                    m_DataTable = SqlHelper.ExecuteDatatable(m_CommandText, ConnectionString)

                    ' When the query yields Nothing or no rows, control leaves these Ifs and
                    ' reaches End Function with no value set, so the caller gets Nothing.
                    If Not m_DataTable Is Nothing Then
                        If m_DataTable.Rows.Count > 0 Then

                            Dim m_InterfaseCOnfigurationInfoList As New List(Of CLS_InterfaseBrararaInfo)

                            For Each m_DataRow As DataRow In m_DataTable.Rows

                                m_InterfaseCOnfigurationInfoList.Add(GetEntityObject(m_DataRow))

                            Next

                            Return m_InterfaseCOnfigurationInfoList

                        End If

                    End If

                Else
                    Throw New Exception($"No se pudo recupera el nombre de la tabla para el libro {BookName}")
                End If

            Else
                Return m_InterfaseConfigInfo
            End If

        Catch Ex As Exception
            ' Exceptions from the table lookup, the query or GetEntityObject are rethrown with
            ' this prefix and only the original message text.
            Dim m_ErrorText As String = String.Format("Error al obtener la configuracion de la interfase, detalle: {0}", Ex.Message)
            Console.WriteLine(m_ErrorText)
            Throw New Exception(m_ErrorText)
        End Try

    End Function

    ''' <summary>
    ''' Persists a link's LastFolio as UltimoFolio on the row whose Codigo equals its Id. It throws
    ''' unless the object exists, its Id is above zero and LastFolio is above zero, checked in that
    ''' order. Its exceptions are not wrapped here.
    ''' </summary>
    Public Function UpdateLastFolio(ByVal m_InterfaseConfigurationInfo As CLS_InterfaseBrararaInfo) As Integer

        If Not m_InterfaseConfigurationInfo Is Nothing AndAlso m_InterfaseConfigurationInfo.Id > 0 Then
            If m_InterfaseConfigurationInfo.LastFolio > 0 Then

                Dim m_TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim m_Table As String = m_TableName

                If Not String.IsNullOrEmpty(m_Table) Then
                    ' Example: Id 4 and LastFolio 1523 give UPDATE <table> SET UltimoFolio = 1523
                    ' WHERE Codigo = 4. The table name comes through ConnectionString, while the
                    ' update runs on SystemConnectionString.
                    Dim m_CommandText As String = String.Format("UPDATE {0} SET {1} = {2} WHERE {3} = {4} ", m_Table, "UltimoFolio", m_InterfaseConfigurationInfo.LastFolio, "Codigo", m_InterfaseConfigurationInfo.Id)

                    SqlHelper.ExecuteNonQuery(m_CommandText, [GLOBAL].CONFIG.SystemConnectionString)

                    ' One is returned whenever the statement executes, without checking how many
                    ' rows it changed.
                    Return 1
                Else
                    Throw New Exception($"No se pudo recupera el nombre de la tabla para el libro {BookName}")
                End If

            Else
                Throw New Exception("El ltimo Folio que desea reasignar es Invalido.")
            End If
        Else
            Throw New Exception("No se Encontr el objeto valido a reactualizar.")
        End If

    End Function

#End Region

End Class
End Namespace
