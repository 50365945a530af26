' Builds and runs database report scripts for product purchases, product sales and a yearly
' product report, each as a method of the partial CLS_gMaestraDAL class. Each method follows the
' same path: it picks table names from the Satellite flag, resolves the header table through
' CLS_MAESTRA, and probes the database with ExisteTabla to choose an exchange-rate expression. It
' then assembles a multi-statement script in a StringBuilder and runs it once through
' SqlHelper.ExecuteNonQuery on ConnectionString. No method reads rows back; each returns a table
' name chosen in its Satellite branch.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.ClosedXML
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gSaldoIvaBitacoraInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoIeduInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoDonatariasInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoInteresesHipotecariosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoPrestamosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoPrestamosVehiculosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoRetencionesInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoOtrosInteresesAholInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoRendimientosFideicomisoInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoOperFinancierosDerInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoPlusvaliaInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoOtrosIngresosInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteComplementoOtraDeduccionInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gCuentaPredialComprobanteInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteAddendaFiscoDFInfo

Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region "SP Generados"

#Region "REPORTES"

    ''' <summary>
    ''' Builds the purchases-by-product script from the three field-name descriptors, whose members
    ''' supply the column names placed into the SQL text, then executes it and returns the
    ''' product/service table name. The result depends on both the Satellite argument and the
    ''' database state at call time, because ExisteTabla is queried before the script is built.
    ''' </summary>
    Public Function GerReporteComprasProductos8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames,
                                                                FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String
        Try
            ' The CLS_MAESTRA instance is used only to resolve the header table name in the branch
            ' below.
            Dim objBackEnd As New CLS_MAESTRA


            Dim EmitTable As String = String.Empty
            Dim SqlTipoCambio As String = String.Empty
            Dim RelateConcepto As String = String.Empty
            Dim RFCTable As String = String.Empty
            Dim conceptoTable As String = String.Empty
            Dim socioTable As String = String.Empty
            Dim productoservicioTable As String = String.Empty


            ' Only a value of exactly 1 selects the SatelliteProcnasa-prefixed tables. Any other
            ' value, including 0 or a negative number, falls through to the unprefixed Lorvavex
            ' tables.
            If Satellite = 1 Then
                ' Only this branch appends a dot to SatelliteProcnasa before resolving the header
                ' table; the other three names concatenate the prefix with no separator. For
                ' example, a prefix of Db would give DbFACTURAK_Socios here.
                EmitTable = objBackEnd.GetHeaderTableName(String.Format("{0}.", SatelliteProcnasa))
                conceptoTable = String.Format("{0}USR_ProcnasaSAT_ConceptosDescripcionSuperior", SatelliteProcnasa)
                socioTable = String.Format("{0}FACTURAK_Socios", SatelliteProcnasa)
                productoservicioTable = String.Format("{0}USR_ProcnasaSAT_ProductosServicios", SatelliteProcnasa)
            Else
                ' Here the unmodified SatelliteProcnasa value is passed, so GetHeaderTableName
                ' receives a different argument than in the Satellite = 1 branch.
                EmitTable = objBackEnd.GetHeaderTableName(SatelliteProcnasa)
                conceptoTable = "USR_LorvavexSAT_ConceptosDescripcionSuperior"
                socioTable = "FACTURAK_Socios"
                productoservicioTable = "USR_LorvavexSAT_ProductosServicios"
            End If


            ' Se verifica si existe la tabla
            If ExisteTabla(conceptoTable, ConnectionString) Then
                ' When the concept table exists, the exchange rate is taken from the cds alias's
                ' TipoCambio column; otherwise it falls back to the master record's TipoDeCambio
                ' under the mae alias. The choice is made per call, so the same database can yield
                ' different scripts before and after that table is created.
                SqlTipoCambio = "cds.TipoCambio"
            Else
                SqlTipoCambio = "mae.TipoDeCambio"
            End If

            'Para agregar el script
            Dim sql As New StringBuilder

            sql.AppendLine(String.Format("IF EXISTS (SELECT name FROM sys.tables WHERE NAME = '{0}') DROP TABLE {0}", SqlTipoCambio, conceptoTable))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            ' A parameterless AppendLine adds only a line break, separating one group of
            ' statements from the next in the script text.
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine(String.Format("", socioTable))
            sql.AppendLine(String.Format("", RelateConcepto))
            sql.AppendLine()

            sql.AppendLine(String.Format("", RFCTable))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            ' This block and the one starting further down pass the same field-name arguments in
            ' the same order, so changing a column in one usually means changing it in the other
            ' too.
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldsComprobanteDet.Cantidad))
            sql.AppendLine(String.Format("", FieldMaestra.RFCEmisor, FieldsComprobanteDet.Importe, FieldMaestra.RFCEmisor, FieldMaestra.ID))
            ' Reads the master's exchange-rate field through the comp alias and renames it
            ' TipoCambio. If FieldMaestra.TipoDeCambio yields TipoDeCambio, the line becomes
            ' "comp.TipoDeCambio TipoCambio,". Whatever the underlying column is called, the
            ' output column is always TipoCambio.
            sql.AppendLine(String.Format("comp.{0} TipoCambio,", FieldMaestra.TipoDeCambio))
            sql.AppendLine(String.Format("", EmitTable, FieldMaestra.RFCEmisor))
            sql.AppendLine(String.Format("", FieldMaestra.Origen, FieldMaestra.TipoComprobante))
            sql.AppendLine(String.Format("", FieldMaestra.FechaFacturacion))
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra, FieldsComprobanteDet.Importe, FieldsComprobanteDet.Cantidad, FieldsComprobanteDet.NoIdentificacion))
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldMaestra.RFCEmisor))
            sql.AppendLine()

            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldsComprobanteDet.Cantidad))
            sql.AppendLine(String.Format("", FieldMaestra.RFCEmisor, FieldsComprobanteDet.Importe, FieldMaestra.RFCEmisor, FieldMaestra.ID))
            ' Same text as in the first block, so both blocks expose the exchange rate under the
            ' same TipoCambio name.
            sql.AppendLine(String.Format("comp.{0} TipoCambio,", FieldMaestra.TipoDeCambio))
            sql.AppendLine(String.Format("", EmitTable, FieldMaestra.RFCEmisor))
            sql.AppendLine(String.Format("", FieldMaestra.Origen, FieldMaestra.TipoComprobante))
            sql.AppendLine(String.Format("", FieldMaestra.FechaFacturacion))
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra, FieldsComprobanteDet.Importe, FieldsComprobanteDet.Cantidad, FieldsComprobanteDet.NoIdentificacion))
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldMaestra.RFCEmisor))
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            ' The whole script goes to the server in one call. Nothing is read back here; the
            ' method's only output is the table name returned below.
            SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

            ' Returns the name chosen in the Satellite branch: prefixed with SatelliteProcnasa
            ' when Satellite is 1, the Lorvavex name otherwise.
            Return productoservicioTable

        Catch ex As Exception
            ' Any failure in the name lookups, the table probe or the script execution reaches the
            ' caller through this rethrow.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Sales counterpart of the purchases method. It takes no comprobante field descriptor,
    ''' resolves the same header and partner tables, and returns the sellers table name instead of
    ''' the product/service table.
    ''' </summary>
    Public Function GerReporteVentasProductos8020GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String

        Try
            Dim objBackEnd As New CLS_MAESTRA


            Dim EmitTable As String = String.Empty
            Dim SqlTipoCambio As String = String.Empty


            Dim RelateConcepto As String = String.Empty
            Dim socioTable As String = String.Empty
            Dim conceptoTable As String = String.Empty
            Dim vendedoresTable As String = String.Empty

            ' Same rule as the purchases method: only a value of exactly 1 uses the
            ' SatelliteProcnasa-prefixed partner and sellers tables.
            If Satellite = 1 Then
                ' As in the purchases method, the dot is appended only for the header-table
                ' lookup.
                EmitTable = objBackEnd.GetHeaderTableName(String.Format("{0}.", SatelliteProcnasa))
                conceptoTable = ""
                socioTable = String.Format("{0}FACTURAK_Socios", SatelliteProcnasa)
                vendedoresTable = String.Format("{0}USR_ProcnasaSAT_Vendedores", SatelliteProcnasa)
            Else
                EmitTable = objBackEnd.GetHeaderTableName(SatelliteProcnasa)
                conceptoTable = ""
                socioTable = "FACTURAK_Socios"
                vendedoresTable = "USR_LorvavexSAT_Vendedores"
            End If


            ' Se verifica si existe la tabla
            If ExisteTabla(conceptoTable, ConnectionString) Then
                ' The exchange-rate expression is chosen the same way as in the purchases method,
                ' from the ExisteTabla probe result.
                SqlTipoCambio = "cds.TipoCambio"
            Else
                SqlTipoCambio = "mae.TipoDeCambio"
            End If

            Dim sql As New StringBuilder

            ' The script opens with a conditional statement built from the exchange-rate
            ' expression and the concept-table variable, ahead of the statement groups that
            ' follow.
            sql.AppendLine(String.Format("IF EXISTS (SELECT name FROM sys.tables WHERE NAME = '{0}') DROP TABLE {0}", SqlTipoCambio, conceptoTable))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine(String.Format("", socioTable))
            sql.AppendLine(String.Format("", RelateConcepto))
            sql.AppendLine("")
            ' The exchange-rate field, the detail amount field and the resolved header table are
            ' passed together here and again in the second block, keeping the two groups aligned.
            sql.AppendLine(String.Format("", FieldMaestra.TipoDeCambio, FieldsComprobanteDet.Importe, EmitTable))
            sql.AppendLine("")
            sql.AppendLine(String.Format(""))
            sql.AppendLine("")
            ' Besides the origin and voucher-type fields, this block and the next one also pass
            ' the master's cancellation field, which the purchases method does not use.
            sql.AppendLine(String.Format("", FieldMaestra.Origen, FieldMaestra.TipoComprobante, FieldMaestra.Cancelado))
            sql.AppendLine(String.Format("", FieldMaestra.FechaFacturacion))
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldMaestra.TipoDeCambio, FieldsComprobanteDet.Importe, EmitTable))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldMaestra.Origen, FieldMaestra.TipoComprobante, FieldMaestra.Cancelado))
            sql.AppendLine(String.Format("", FieldMaestra.FechaFacturacion))
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")

            ' Executes the assembled sales script in one batch on ConnectionString without reading
            ' any rows.
            SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

            ' Returns the sellers table name picked by the Satellite branch.
            Return vendedoresTable
        Catch ex As Exception
            ' Rethrows so the caller sees any failure from the lookup, the probe or the execution.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Yearly product report: same table-selection and exchange-rate steps as the other two
    ''' methods, followed by two mirrored statement groups that each pass the month field twelve
    ''' times, then a single execution. Its return value is the productosAnualTable variable set in
    ''' the Satellite branch.
    ''' </summary>
    Public Function GerReporteProductsAnual2GenericScript(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames,
                                                          FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String

        Try
            Dim objBackEnd As New CLS_MAESTRA


            Dim EmitTable As String = String.Empty
            Dim socioTable As String = String.Empty
            Dim conceptoTable As String = String.Empty
            Dim SqlTipoCambio As String = String.Empty
            Dim productosAnualTable As String = String.Empty
            Dim RelateConcepto As String = String.Empty

            If Satellite = 1 Then
                ' Only the header lookup gets the appended dot; the partner table uses the plain
                ' prefix.
                EmitTable = objBackEnd.GetHeaderTableName(String.Format("{0}.", SatelliteProcnasa))
                conceptoTable = ""
                socioTable = String.Format("{0}FACTURAK_Socios", SatelliteProcnasa)
                productosAnualTable = ""
            Else
                EmitTable = objBackEnd.GetHeaderTableName(SatelliteProcnasa)
                conceptoTable = ""
                socioTable = "FACTURAK_Socios"
                productosAnualTable = ""
            End If


            ' Se verifica si existe la tabla
            If ExisteTabla(conceptoTable, ConnectionString) Then
                ' The exchange-rate source is decided by the same database probe as in the other
                ' methods.
                SqlTipoCambio = "cds.TipoCambio"
            Else
                SqlTipoCambio = "mae.TipoDeCambio"
            End If

            Dim sql As New StringBuilder

            sql.AppendLine(String.Format("IF EXISTS (SELECT name FROM sys.tables WHERE NAME = '{0}') DROP TABLE {0}", SqlTipoCambio, conceptoTable))
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine(String.Format("", socioTable))
            sql.AppendLine(String.Format("", RelateConcepto))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine()

            sql.AppendLine("")
            sql.AppendLine("")
            ' The comprobante link field, detail amount, product identifier, quantity and unit are
            ' passed in this order here and again in the second group.
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.Importe))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldsComprobanteDet.Cantidad, FieldsComprobanteDet.Unidad))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion))
            sql.AppendLine(String.Format("", FieldMaestra.FechaTimbrado))
            sql.AppendLine()

            sql.AppendLine("")
            ' The first group passes the receptor's business-name field; the matching line in the
            ' second group passes the emitter's instead.
            sql.AppendLine(String.Format("", FieldMaestra.RazonSocialReceptor))
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldMaestra.TipoComprobante, FieldMaestra.TipoDeCambio))
            ' The month field is passed on twelve consecutive lines in this group and again in the
            ' second group.
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine("")
            sql.AppendLine("")
            ' The header table is passed together with the comprobante link field, and the year,
            ' origin and cancellation fields follow on separate lines.
            sql.AppendLine(String.Format("", EmitTable, FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldMaestra.Año))
            sql.AppendLine(String.Format("", FieldMaestra.Origen))
            sql.AppendLine(String.Format("", FieldMaestra.Cancelado))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.Importe))
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion, FieldsComprobanteDet.Cantidad, FieldsComprobanteDet.Unidad))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldsComprobanteDet.NoIdentificacion))
            sql.AppendLine(String.Format("", FieldMaestra.FechaTimbrado))
            sql.AppendLine()

            sql.AppendLine("")
            ' The second group mirrors the first line for line and differs only in passing
            ' RazonSocialEmisor where the first passes RazonSocialReceptor.
            sql.AppendLine(String.Format("", FieldMaestra.RazonSocialEmisor))
            sql.AppendLine("")
            sql.AppendLine(String.Format("", FieldMaestra.TipoComprobante, FieldMaestra.TipoDeCambio))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine(String.Format("", FieldMaestra.Mes))
            sql.AppendLine("")
            sql.AppendLine("")
            ' Same header-table and link-field pairing as in the first group, so both groups draw
            ' on the same header table.
            sql.AppendLine(String.Format("", EmitTable, FieldComprobante.IdgMaestra))
            sql.AppendLine(String.Format("", FieldMaestra.Año))
            sql.AppendLine(String.Format("", FieldMaestra.Origen))
            sql.AppendLine(String.Format("", FieldMaestra.Cancelado))
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")

            ' The annual script, both groups included, is executed once with no result set read
            ' back.
            SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

            ' Returns the productosAnualTable value assigned in the Satellite branch.
            Return productosAnualTable
        Catch ex As Exception
            ' Rethrows any exception from building or running the annual script to the caller.
            Throw ex
        End Try

    End Function

#End Region

#End Region

End Class
End Namespace
