' Manages the book table that holds generated invoice headers: it looks up UUIDs, writes status
' and cancellation changes, creates its nonclustered indexes and builds the text of two invoice
' report queries. Each method first turns a book name into a physical table name through a
' CLS_MAESTRA instance or the shared DataLayer lookup, then formats that name into SQL. The index
' methods come in pairs. Each Create method calls its Build partner for the statement text and
' runs it against Me.ConnectionString. The two report methods only return SQL text and leave
' @FechaInicial, @FechaFinal and @Origen for the caller to bind.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Proxy
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gConceptosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gImpuestosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gPagosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.COMPROBANTES
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.REDUCCIONES
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.Consolidacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.GENERADOR_DE_LIBROS.Models
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Constantes
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region "Busquedas"
    ''' <summary>
    ''' Returns a one-column table with those UUIDs from the comma-separated input that exist in the
    ''' generated-invoices header table. Each value becomes its own SQL parameter, so only the table
    ''' name is formatted into the statement text.
    ''' </summary>
    Public Function GetListaUUIDG(ListaUUIDs As String) As DataTable
        Try

            ' The table name is resolved through ConnectionString, but the query itself runs on
            ' CONFIG.CONN_STRING_BOOK, so both must point at stores that agree on the header
            ' table.
            Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim sqlHeaderName = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS)
            Using conn As New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK), cmd As New SqlCommand() With {.Connection = conn}
                Dim sbIn As New StringBuilder()
                Dim i As Integer = 0
                ' For example, "'a', 'b' ,,c" splits into "'a'", " 'b' ", "" and "c", which yields
                ' parameters @uuid0=a, @uuid1=b and @uuid2=c. The empty piece adds nothing.
                ' Passing Nothing throws here and is reported through the Catch below.
                For Each valor As String In ListaUUIDs.Split(","c)
                    ' Spaces are trimmed before quotes, so " 'x' " becomes x, but spaces inside
                    ' the quotes, as in "' x '", are kept.
                    Dim valorUUID As String = valor.Trim().Trim("'"c)
                    If valorUUID.Length = 0 Then Continue For
                    ' The counter i advances only for non-empty values, so parameter names stay
                    ' contiguous from @uuid0. SQL Server allows about 2,100 parameters per
                    ' command, so a longer list fails when it runs.
                    Dim nombreParametro As String = "@uuid" & i.ToString()
                    If i > 0 Then sbIn.Append(",")
                    sbIn.Append(nombreParametro)
                    cmd.Parameters.AddWithValue(nombreParametro, valorUUID)
                    i += 1
                Next
                ' With no usable values the clause becomes IN (NULL), which matches no row, so the
                ' caller gets an empty table that still has the UUID column instead of a syntax
                ' error.
                If i = 0 Then sbIn.Append("NULL")
                cmd.CommandText = $"SELECT UUID FROM {sqlHeaderName} WHERE UUID in ({sbIn})"
                Dim dt As New DataTable()
                ' SqlDataAdapter.Fill opens the closed connection and closes it again, which is
                ' why conn is never opened by hand.
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using

        Catch ex As Exception
            ' Any failure, from the split to the fill, is rethrown as a plain Exception that
            ' carries only the original message text.
            Throw New Exception($"No fue posible actualizar el estatus de la factura, debido a este error: {ex.Message}")

        End Try

    End Function
#End Region

#Region "Actualizaciones"
    ''' <summary>
    ''' Marks a header row by its ID: it stamps FechaCambioEstatus with the server time and writes
    ''' the cancelled flag, the information text and the validity flag. The result is True when the
    ''' statement runs, whatever the number of rows it changes; a missing table or a failed
    ''' statement throws instead of returning False.
    ''' </summary>
    Public Overridable Function ActualizarFechaCambioEstatus(gMaestraInfo As CLS_gMaestraInfo) As Boolean
        Dim bHecho As Boolean

        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA()
        Dim StrSqlTableNameMaestra As String = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS)
        ' An empty or Nothing table name means the book lookup failed, and no SQL is sent.
        If Not String.IsNullOrEmpty(StrSqlTableNameMaestra) Then

            ' Values are formatted into the SQL text. FechaCambioEstatus gets the server time from
            ' GETDATE(), the two flags become 1 or 0, and ID is inserted as is. Single quotes
            ' in Informacion are doubled so the value stays inside its literal; for example, it's
            ' becomes it''s.
            SqlHelper.ExecuteNonQuery(String.Format("Update {0} set FechaCambioEstatus = GETDATE(), Cancelado = {1}, Informacion = '{2}', IsValid = {3} where ID = {4}",
                                                    StrSqlTableNameMaestra,
                                                    If(gMaestraInfo.Cancelado, 1, 0),
                                                    Replace(gMaestraInfo.Informacion, "'", "''"),
                                                    If(gMaestraInfo.IsValid, 1, 0),
                                                    gMaestraInfo.ID),
                                      ConnectionString)
            ' The affected-row count is not read, so an ID that matches no row still returns True.
            bHecho = True
        Else
            Throw New Exception(String.Format("Bitacora - Libro '{0}' no encontrado", NOMBRE_LIBRO_GF_FACTURAS_GENERADAS))
        End If
        Return bHecho
    End Function

    ''' <summary>
    ''' Cancels rows by UUID in whichever book Me.BookName names. The column names come from the
    ''' FieldName argument, so the same statement fits any table whose names it supplies. Every row
    ''' that has the UUID is updated, and the method returns True once the command runs, or throws.
    ''' </summary>
    Public Overridable Function CancelOnSatellite(MaestraInfo As CLS_gMaestraInfo, FieldName As CLS_gMaestraInfo.FieldNames) As Boolean
        Dim bHecho As Boolean
        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA
        Dim StrSqlTableNameMaestra As String = objMaestraDAL.GetHeaderTableName(BookName)
        If Not String.IsNullOrEmpty(StrSqlTableNameMaestra) Then

            ' Only identifiers are formatted into the text. The three values travel as parameters,
            ' so quotes in Informacion need no escaping, unlike ActualizarFechaCambioEstatus.
            Dim sqlUpdate As String = String.Empty &
                             String.Format("UPDATE {0} ", StrSqlTableNameMaestra) &
                             String.Format("SET  {0} = GETDATE(), ", FieldName.FechaCambioEstatus) &
                             String.Format("     {0} = @Cancelado, ", FieldName.Cancelado) &
                             String.Format("     {0} = @Informacion ", FieldName.Informacion) &
                             String.Format("WHERE {0} = @uuid ", FieldName.uuid)
            Using conn As New SqlConnection(ConnectionString), cmd As New SqlCommand(sqlUpdate, conn)
                ' The Boolean is sent as the integer 1 or 0 to match the flag column.
                cmd.Parameters.AddWithValue("@Cancelado", If(MaestraInfo.Cancelado, 1, 0))
                ' Nothing becomes an empty string, so the parameter always carries a value and the
                ' column gets '' rather than the parameter being left without one.
                cmd.Parameters.AddWithValue("@Informacion", If(MaestraInfo.Informacion, String.Empty))
                cmd.Parameters.AddWithValue("@uuid", MaestraInfo.uuid)
                ' The connection must be open before ExecuteNonQuery. Both objects are disposed
                ' when the Using block ends, even if the update throws.
                conn.Open()
                cmd.ExecuteNonQuery()
            End Using
            bHecho = True
        Else
            Throw New Exception(String.Format("Bitacora - Libro '{0}' no encontrado", NOMBRE_LIBRO_GF_FACTURAS_GENERADAS))
        End If

        Return bHecho
    End Function


#End Region

#Region "Creacion de Indices"

    ''' <summary>
    ''' Runs the statement from BuidQueryAnioMesOrigenIndex. It returns True only when SqlHelper
    ''' finishes without throwing. SQL Server rejects a CREATE INDEX whose name already exists on
    ''' the table, so a second call for the same book throws.
    ''' </summary>
    Public Function CreateAnioMesOrigenIndex() As Boolean
        Dim HECHO As Boolean

        Dim sqlQuery As String = BuidQueryAnioMesOrigenIndex()
        ' Index builds on large tables can be slow, so 900 is passed as the extra argument, which
        ' the update calls in this file leave out.
        Dim resultado As Integer = SqlHelper.ExecuteNonQuery(sqlQuery, Me.ConnectionString, 900)
        HECHO = True

        Return HECHO
    End Function

    ''' <summary>
    ''' Builds a three-column index statement on the year, month and origin columns. The index name
    ''' ends with the table name, so each book gets its own index name. The table name goes in as is
    ''' after ON, with no schema or brackets added.
    ''' </summary>
    Public Function BuidQueryAnioMesOrigenIndex() As String
        Dim strQuery As String
        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = _lookupConnectionString}
        ' Each Build method overwrites the shared field _bookTable with the resolved table name.
        _bookTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then

            With New Text.StringBuilder
                .AppendLine(String.Format("CREATE NONCLUSTERED INDEX [idx_Index_FechaCancelado_AnioMesOrigen_{0}]", _bookTable))
                .AppendLine(String.Format("ON {0} ([{1}], [{2}], [{3}])", _bookTable, Me.FieldName.Año, Me.FieldName.Mes, Me.FieldName.Origen))
                strQuery = .ToString
            End With
        Else
            Throw New Exception(String.Format("EL libro '{0}' no existe.", Me.BookName))
        End If
        Return strQuery
    End Function

    ''' <summary>
    ''' Runs the statement from BuildQueryResumenAnualIndex with the same 900 argument. It returns
    ''' True or throws, and fails if the index already exists.
    ''' </summary>
    Public Function CreateResumenAnualIndex() As Boolean
        Dim HECHO As Boolean

        Dim sqlQuery As String = BuildQueryResumenAnualIndex()
        Dim resultado As Integer = SqlHelper.ExecuteNonQuery(sqlQuery, Me.ConnectionString, 900)
        HECHO = True

        Return HECHO
    End Function

    ''' <summary>
    ''' Builds the summary index, whose eleven key columns come from FieldName in the order
    ''' Cancelado, Origen, TipoComprobante, AgrupacionId, ID, Moneda, FechaFacturacion, Iva,
    ''' Subtotal, Total, TipoDeCambio.
    ''' </summary>
    Public Function BuildQueryResumenAnualIndex() As String
        Dim strQuery As String
        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = _lookupConnectionString}
        _bookTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then

            With New Text.StringBuilder
                .AppendLine(String.Format("CREATE NONCLUSTERED INDEX [idx_Index_Resume_{0}]", _bookTable))
                ' Placeholders {1} to {11} take the eleven FieldName arguments in order. The
                ' included column Folio is a fixed name, not read from FieldName, so it must exist
                ' under that exact name.
                .AppendLine(String.Format("ON {0} ([{1}], [{2}], [{3}], [{4}], [{5}], [{6}], [{7}], [{8}],[{9}],[{10}],[{11}]) include (Folio)",
                                          _bookTable, Me.FieldName.Cancelado, Me.FieldName.Origen, Me.FieldName.TipoComprobante, Me.FieldName.AgrupacionId, Me.FieldName.ID, Me.FieldName.Moneda, Me.FieldName.FechaFacturacion, Me.FieldName.Iva, Me.FieldName.Subtotal, Me.FieldName.Total, Me.FieldName.TipoDeCambio))
                strQuery = .ToString
            End With
        Else
            Throw New Exception(String.Format("EL libro '{0}' no existe.", Me.BookName))
        End If
        Return strQuery
    End Function

    ''' <summary>
    ''' Runs the statement from BuildQueryComprobantesImportadosIndex. It returns True or throws,
    ''' and the index name must not already exist on the table.
    ''' </summary>
    Public Function CreateComprobantesImportadosIndex() As Boolean
        Dim HECHO As Boolean

        Dim sqlQuery As String = BuildQueryComprobantesImportadosIndex()
        Dim resultado As Integer = SqlHelper.ExecuteNonQuery(sqlQuery, Me.ConnectionString, 900)
        HECHO = True

        Return HECHO
    End Function

    ''' <summary>
    ''' Builds a wide index with thirty-two key columns, from Mes through Cancelado, and seven
    ''' included columns.
    ''' </summary>
    Public Function BuildQueryComprobantesImportadosIndex() As String
        Dim strQuery As String
        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = _lookupConnectionString}
        _bookTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then

            With New Text.StringBuilder
                .AppendLine(String.Format("CREATE NONCLUSTERED INDEX [idx_Index_ComprobantesImportados_{0}]", _bookTable))
                ' Unlike the first two indexes, the table is written as [dbo].[name], so _bookTable must
                ' be a bare table name with no schema or brackets. Placeholders {1} to {39} map
                ' one-to-one to the arguments that follow; a missing argument throws
                ' FormatException while the text is built.
                .AppendLine(String.Format("ON [dbo].[{0}] ([{1}], [{2}], [{3}], [{4}], [{5}], [{6}], [{7}], [{8}], [{9}], [{10}], [{11}], [{12}], [{13}], [{14}], [{15}], [{16}], [{17}], [{18}], [{19}], [{20}], [{21}], [{22}], [{23}], [{24}], [{25}], [{26}], [{27}], [{28}], [{29}], [{30}], [{31}], [{32}]) INCLUDE ([{33}], [{34}], [{35}], [{36}], [{37}], [{38}], [{39}])",
                                          _bookTable, Me.FieldName.Mes, Me.FieldName.Origen, Me.FieldName.Año, Me.FieldName.ID, Me.FieldName.TipoComprobante, Me.FieldName.Folio, Me.FieldName.RazonSocialEmisor, Me.FieldName.RazonSocialReceptor, Me.FieldName.RFCEmisor, Me.FieldName.RFCReceptor, Me.FieldName.Serie, Me.FieldName.uuid, Me.FieldName.Moneda, Me.FieldName.Informacion, Me.FieldName.ClaveNomina, Me.FieldName.TipoNomina, Me.FieldName.PeriodicidadPago, Me.FieldName.AcuseCancelado, Me.FieldName.VersionCFDI,
                                          Me.FieldName.FormaDePago, Me.FieldName.MetodoDePago, Me.FieldName.FechaTimbrado, Me.FieldName.FechaPago, Me.FieldName.FechaGeneracionPoliza, Me.FieldName.FechaFacturacion, Me.FieldName.PolizaGenerada, Me.FieldName.AgrupacionId, Me.FieldName.IdPDF, Me.FieldName.Iva, Me.FieldName.Subtotal, Me.FieldName.Total, Me.FieldName.Cancelado, Me.FieldName.TipoDeCambio, Me.FieldName.IsValid, Me.FieldName.CanceladoContabilizado, Me.FieldName.Descuento, Me.FieldName.ISHPorcentaje, Me.FieldName.ISHImporte, Me.FieldName.MontoPago))
                strQuery = .ToString
            End With
        Else
            Throw New Exception(String.Format("EL libro '{0}' no existe.", Me.BookName))
        End If
        Return strQuery
    End Function

    ''' <summary>
    ''' Runs the statement from BuildQueryComprobantesConPagoIndex. It returns True or throws, and
    ''' fails on an index name that already exists.
    ''' </summary>
    Public Function CreateComprobantesConPagoIndex() As Boolean
        Dim HECHO As Boolean

        Dim sqlQuery As String = BuildQueryComprobantesConPagoIndex()
        Dim resultado As Integer = SqlHelper.ExecuteNonQuery(sqlQuery, Me.ConnectionString, 900)
        HECHO = True

        Return HECHO
    End Function

    ''' <summary>
    ''' Builds an index on [dbo].[table] with thirty-two key columns led by Origen, then Mes and
    ''' Año, and a single included column.
    ''' </summary>
    Public Function BuildQueryComprobantesConPagoIndex() As String
        Dim strQuery As String
        Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = _lookupConnectionString}
        _bookTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then

            With New Text.StringBuilder
                .AppendLine(String.Format("CREATE NONCLUSTERED INDEX [idx_Index_ComprobantesConPago_{0}]", _bookTable))
                ' Placeholders {0} to {33} take thirty-four arguments. Tracing them, {32} is
                ' ISHPorcentaje, the last key column, and {33} is ISHImporte, the only INCLUDE
                ' column. Adding a column means adding both a placeholder and an argument in the
                ' same position.
                .AppendLine(String.Format("ON [dbo].[{0}] ([{1}], [{2}], [{3}], [{4}], [{5}], [{6}], [{7}], [{8}], [{9}], [{10}], [{11}], [{12}], [{13}], [{14}], [{15}], [{16}], [{17}], [{18}], [{19}], [{20}], [{21}], [{22}], [{23}], [{24}], [{25}], [{26}], [{27}], [{28}], [{29}], [{30}], [{31}], [{32}]) INCLUDE ([{33}])",
                                          _bookTable, Me.FieldName.Origen, Me.FieldName.Mes, Me.FieldName.Año, Me.FieldName.ID, Me.FieldName.TipoComprobante, Me.FieldName.Folio, Me.FieldName.RazonSocialEmisor, Me.FieldName.RazonSocialReceptor, Me.FieldName.RFCEmisor, Me.FieldName.RFCReceptor, Me.FieldName.Serie, Me.FieldName.uuid, Me.FieldName.Moneda, Me.FieldName.ClaveNomina, Me.FieldName.TipoNomina, Me.FieldName.PeriodicidadPago, Me.FieldName.VersionCFDI,
                                          Me.FieldName.FormaDePago, Me.FieldName.MetodoDePago, Me.FieldName.FechaTimbrado, Me.FieldName.FechaPago, Me.FieldName.FechaFacturacion, Me.FieldName.AgrupacionId, Me.FieldName.IdPDF, Me.FieldName.Iva, Me.FieldName.Subtotal, Me.FieldName.Total, Me.FieldName.Cancelado, Me.FieldName.TipoDeCambio, Me.FieldName.IsValid, Me.FieldName.Descuento, Me.FieldName.ISHPorcentaje, Me.FieldName.ISHImporte))
                strQuery = .ToString
            End With
        Else
            Throw New Exception(String.Format("EL libro '{0}' no existe.", Me.BookName))
        End If
        Return strQuery
    End Function
#End Region

#Region "Select Invoices"
    ''' <summary>
    ''' Returns the column list and FROM/WHERE text of a detail-level invoice report: one row per
    ''' line item, with master, comprobante and detail columns aliased to the names in the three
    ''' FieldNames arguments. The text has no SELECT keyword and is never executed here.
    ''' </summary>
    Public Function GetFacturasDetallado(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                          FieldsComprobante As CLS_gComprobanteInfo.FieldNames,
                                          FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
        Try

            Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA()
            Dim strSqlTableNameMaestra As String = String.Empty
            Dim strSqlTableNameComprobante As String = String.Empty
            Dim strSqlTableNameComprobanteDetalle As String = String.Empty

            ' The branches differ only in how the master name is resolved: Satellite = 1 passes a
            ' bracketed four-part name built from DBFACTURAK. The comprobante header and detail
            ' names are looked up the same way in both branches.
            If Satellite = 1 Then
                strSqlTableNameMaestra = objMaestraDAL.GetHeaderTableName($"[Servidor].[{DBFACTURAK}].[dbo].[{NOMBRE_LIBRO_GF_FACTURAS_GENERADAS}]")
                strSqlTableNameComprobante = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
                strSqlTableNameComprobanteDetalle = objMaestraDAL.GetDetailTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
            Else
                strSqlTableNameMaestra = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS)
                strSqlTableNameComprobante = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
                strSqlTableNameComprobanteDetalle = objMaestraDAL.GetDetailTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
            End If


            ' Each line is written as [alias] = source column and ends with a comma. The output
            ' column names are whatever the FieldNames objects hold, while the source columns on
            ' the right are fixed names.
            With New Text.StringBuilder
                .AppendLine(String.Format("[{0}] = fgt.TipoDeComprobante,", FieldsMaestra.TipoComprobante))
                .AppendLine(String.Format("[{0}] = fgt.Folio,", FieldsMaestra.Folio))
                .AppendLine(String.Format("[{0}] = fgt.Origen,", FieldsMaestra.Origen))
                .AppendLine(String.Format("[{0}] = fgt.Serie,", FieldsMaestra.Serie))
                .AppendLine(String.Format("[{0}] = fgt.UUID,", FieldsMaestra.uuid))
                .AppendLine(String.Format("[{0}] = fgt.Moneda,", FieldsMaestra.Moneda))
                .AppendLine(String.Format("[{0}] = fgt.FechaTimbrado,", FieldsMaestra.FechaTimbrado))
                .AppendLine(String.Format("[{0}] = fgt.FechaFacturacion,", FieldsMaestra.FechaFacturacion))
                .AppendLine(String.Format("[{0}] = fgt.AgrupacionID,", FieldsMaestra.AgrupacionId))
                .AppendLine(String.Format("[{0}] = fgt.Iva,", FieldsMaestra.Iva))
                .AppendLine(String.Format("[{0}] = fgt.Subtotal,", FieldsMaestra.Subtotal))
                .AppendLine(String.Format("[{0}] = fgt.Total,", FieldsMaestra.Total))
                .AppendLine(String.Format("[{0}] = fgt.Cancelado,", FieldsMaestra.Cancelado))
                .AppendLine(String.Format("[{0}] = fgt.TipoDeCambio,", FieldsMaestra.TipoDeCambio))
                .AppendLine(String.Format("[{0}] = fgt.IsValid,", FieldsMaestra.IsValid))
                .AppendLine(String.Format("[{0}] = fgt.EmisorNombre,", FieldsMaestra.RazonSocialEmisor))
                .AppendLine(String.Format("[{0}] = fgt.EmisorRFC,", FieldsMaestra.RFCEmisor))
                .AppendLine(String.Format("[{0}] = fgt.ReceptorNombre,", FieldsMaestra.RazonSocialReceptor))
                .AppendLine(String.Format("[{0}] = fgt.ReceptorRFC,", FieldsMaestra.RFCReceptor))

                .AppendLine(String.Format("[{0}] = fgtc.CantidadConLetra,", FieldsComprobante.CantidadConLetra))
                .AppendLine(String.Format("[{0}] = fgtc.CondicionesDePAgo,", FieldsComprobante.CondicionesDePago))
                .AppendLine(String.Format("[{0}] = fgtc.Descuento,", FieldsComprobante.Descuento))
                .AppendLine(String.Format("[{0}] = fgtc.FormaDePago,", FieldsComprobante.FormaDePago))
                .AppendLine(String.Format("[{0}] = fgtc.NoCertificadoSAT,", FieldsComprobante.NoCertificadoSAT))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorCalle,", FieldsComprobante.EmisorCalle))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorCodigoPostal,", FieldsComprobante.EmisorCodigoPostal))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorColonia,", FieldsComprobante.EmisorColonia))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorEstado,", FieldsComprobante.EmisorEstado))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorMunicipio,", FieldsComprobante.EmisorMunicipio))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorNoExterior,", FieldsComprobante.EmisorNoExterior))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorPais,", FieldsComprobante.EmisorPais))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorNombre,", FieldsComprobante.EmisorRazonSocial))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorRFC,", FieldsComprobante.EmisorRFC))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorCalle,", FieldsComprobante.ReceptorCalle))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorCodigoPostal,", FieldsComprobante.ReceptorCodigoPostal))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorColonia,", FieldsComprobante.ReceptorColonia))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorEstado,", FieldsComprobante.ReceptorEstado))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorMunicipio,", FieldsComprobante.ReceptorMunicipio))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorNoExterior,", FieldsComprobante.ReceptorNoExterior))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorPais,", FieldsComprobante.ReceptorPais))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorNombre,", FieldsComprobante.ReceptorRazonSocial))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorRFC,", FieldsComprobante.ReceptorRFC))

                ' These detail columns come from the right-joined table, so a detail row with no
                ' matching comprobante or master row still appears, with the fgt and fgtc columns
                ' NULL.
                .AppendLine(String.Format("[{0}] = fgtcd.Descripcion,", FieldsComprobanteDet.Descripcion))
                .AppendLine(String.Format("[{0}] = fgtcd.NoIdentificacion,", FieldsComprobanteDet.NoIdentificacion))
                .AppendLine(String.Format("[{0}] = fgtcd.Unidad,", FieldsComprobanteDet.Unidad))
                .AppendLine(String.Format("[{0}] = fgtcd.Cantidad,", FieldsComprobanteDet.Cantidad))
                .AppendLine(String.Format("[{0}] = fgtcd.Importe,", FieldsComprobanteDet.Importe))
                .AppendLine(String.Format("[{0}] = fgtcd.ValorUnitario,", FieldsComprobanteDet.ValorUnitario))

                ' The resolved master name appears only as this constant text column, quoted
                ' inside a string literal. The rows themselves are read from
                ' gFacturasGeneradasTodas below.
                .AppendLine(String.Format("InfoReference = CONVERT(VARCHAR(MAX),'{0}')", strSqlTableNameMaestra))
                ' The master row links to the comprobante header through the column named by
                ' FieldsComprobante.IdgMaestra, while the detail join below uses the fixed
                ' IdgComprobante column on both sides.
                .AppendLine(String.Format("from gFacturasGeneradasTodas as fgt join {0} as fgtc on fgt.ID = fgtc.[{1}]", strSqlTableNameComprobante, FieldsComprobante.IdgMaestra))
                .AppendLine(String.Format("right join {0} as fgtcd on fgtcd.IdgComprobante = fgtc.IdgComprobante", strSqlTableNameComprobanteDetalle))
                .AppendLine(String.Format("WHERE"))
                ' The date range and origin stay as @FechaInicial, @FechaFinal and @Origen.
                ' BETWEEN includes both end values, so the caller must bind all three parameters
                ' when running the text.
                .AppendLine(String.Format("[{0}] BETWEEN @FechaInicial And @FechaFinal", FieldsMaestra.FechaFacturacion))
                .AppendLine(String.Format("And [{0}] = @Origen", FieldsMaestra.Origen))
                Return .ToString

            End With

        Catch ex As Exception
            ' Rethrows whatever the name lookups or text building raised, without wrapping it.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the same report text as GetFacturasDetallado without the detail table. Each row is
    ''' one master/comprobante pair, and the inner join drops masters that have no comprobante row.
    ''' </summary>
    Public Function GetReporteFacturasResumen(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                          FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String
        Try

            Dim objMaestraDAL As CLS_MAESTRA = New CLS_MAESTRA()
            Dim strSqlTableNameMaestra As String = String.Empty
            Dim strSqlTableNameComprobante As String = String.Empty

            ' As in the detailed report, Satellite only changes how the master name that ends up
            ' in InfoReference is resolved.
            If Satellite = 1 Then
                strSqlTableNameMaestra = objMaestraDAL.GetHeaderTableName($"[Servidor].[{DBFACTURAK}].[dbo].[{NOMBRE_LIBRO_GF_FACTURAS_GENERADAS}]")
                strSqlTableNameComprobante = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
            Else
                strSqlTableNameMaestra = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS)
                strSqlTableNameComprobante = objMaestraDAL.GetHeaderTableName(NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES)
            End If

            With New Text.StringBuilder
                .AppendLine(String.Format("[{0}] = fgt.TipoDeComprobante,", FieldsMaestra.TipoComprobante))
                .AppendLine(String.Format("[{0}] = fgt.Folio,", FieldsMaestra.Folio))
                .AppendLine(String.Format("[{0}] = fgt.Origen,", FieldsMaestra.Origen))
                .AppendLine(String.Format("[{0}] = fgt.Serie,", FieldsMaestra.Serie))
                .AppendLine(String.Format("[{0}] = fgt.UUID,", FieldsMaestra.uuid))
                .AppendLine(String.Format("[{0}] = fgt.Moneda,", FieldsMaestra.Moneda))
                .AppendLine(String.Format("[{0}] = fgt.FechaTimbrado,", FieldsMaestra.FechaTimbrado))
                .AppendLine(String.Format("[{0}] = fgt.FechaFacturacion,", FieldsMaestra.FechaFacturacion))
                .AppendLine(String.Format("[{0}] = fgt.AgrupacionID,", FieldsMaestra.AgrupacionId))
                .AppendLine(String.Format("[{0}] = fgt.Iva,", FieldsMaestra.Iva))
                .AppendLine(String.Format("[{0}] = fgt.Subtotal,", FieldsMaestra.Subtotal))
                .AppendLine(String.Format("[{0}] = fgt.Total,", FieldsMaestra.Total))
                .AppendLine(String.Format("[{0}] = fgt.Cancelado,", FieldsMaestra.Cancelado))
                .AppendLine(String.Format("[{0}] = fgt.TipoDeCambio,", FieldsMaestra.TipoDeCambio))
                .AppendLine(String.Format("[{0}] = fgt.IsValid,", FieldsMaestra.IsValid))
                .AppendLine(String.Format("[{0}] = fgt.EmisorNombre,", FieldsMaestra.RazonSocialEmisor))
                .AppendLine(String.Format("[{0}] = fgt.EmisorRFC,", FieldsMaestra.RFCEmisor))
                .AppendLine(String.Format("[{0}] = fgt.ReceptorNombre,", FieldsMaestra.RazonSocialReceptor))
                .AppendLine(String.Format("[{0}] = fgt.ReceptorRFC,", FieldsMaestra.RFCReceptor))
                .AppendLine(String.Format("[{0}] = fgtc.CantidadConLetra,", FieldsComprobante.CantidadConLetra))
                .AppendLine(String.Format("[{0}] = fgtc.CondicionesDePAgo,", FieldsComprobante.CondicionesDePago))
                .AppendLine(String.Format("[{0}] = fgtc.Descuento,", FieldsComprobante.Descuento))
                .AppendLine(String.Format("[{0}] = fgtc.FormaDePago,", FieldsComprobante.FormaDePago))
                .AppendLine(String.Format("[{0}] = fgtc.NoCertificadoSAT,", FieldsComprobante.NoCertificadoSAT))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorCalle,", FieldsComprobante.EmisorCalle))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorCodigoPostal,", FieldsComprobante.EmisorCodigoPostal))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorColonia,", FieldsComprobante.EmisorColonia))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorEstado,", FieldsComprobante.EmisorEstado))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorMunicipio,", FieldsComprobante.EmisorMunicipio))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorNoExterior,", FieldsComprobante.EmisorNoExterior))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorPais,", FieldsComprobante.EmisorPais))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorNombre,", FieldsComprobante.EmisorRazonSocial))
                .AppendLine(String.Format("[{0}] = fgtc.EmisorRFC,", FieldsComprobante.EmisorRFC))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorCalle,", FieldsComprobante.ReceptorCalle))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorCodigoPostal,", FieldsComprobante.ReceptorCodigoPostal))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorColonia,", FieldsComprobante.ReceptorColonia))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorEstado,", FieldsComprobante.ReceptorEstado))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorMunicipio,", FieldsComprobante.ReceptorMunicipio))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorNoExterior,", FieldsComprobante.ReceptorNoExterior))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorPais,", FieldsComprobante.ReceptorPais))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorNombre,", FieldsComprobante.ReceptorRazonSocial))
                .AppendLine(String.Format("[{0}] = fgtc.ReceptorRFC,", FieldsComprobante.ReceptorRFC))
                ' InfoReference is the last selected column, which is why it is the only line here
                ' without a trailing comma.
                .AppendLine(String.Format("InfoReference = CONVERT(VARCHAR(MAX),'{0}')", strSqlTableNameMaestra))
                ' The FROM clause always reads gFacturasGeneradasTodas, whatever branch was taken
                ' above.
                .AppendLine(String.Format("from gFacturasGeneradasTodas as fgt join {0} as fgtc on fgt.ID = fgtc.[{1}]", strSqlTableNameComprobante, FieldsComprobante.IdgMaestra))
                .AppendLine(String.Format("WHERE"))
                .AppendLine(String.Format("[{0}] BETWEEN @FechaInicial And @FechaFinal", FieldsMaestra.FechaFacturacion))
                .AppendLine(String.Format("And [{0}] = @Origen", FieldsMaestra.Origen))
                ' The returned text starts at the first column alias and ends after the @Origen
                ' filter, ready for a caller-supplied SELECT prefix and parameters.
                Return .ToString
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
