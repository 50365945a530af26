' Copies invoices and credit notes from an SAP B1 database into the interface tables
' FacturaEncabezado and FacturaDetalle, and writes assigned folios back to SAP. Both imports take
' the same path: resolve the SAP connection string, read the highest NoDeControl already stored
' for the document type, select newer SAP headers with their series and payment group, insert one
' header per document, then insert its lines and patch the header's IvaPorcentaje. The two
' connection strings held by the instance are the shared state. The interface string must be
' supplied before importing, while the SAP string is looked up on first use if empty.
' ExecuteFeedBackProcess goes the other way, updating the folio prefix and number of the SAP
' document.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Text

Namespace DataLayer.Interfaces
Public Class CLS_SAPB1DAO

    ''' <summary>
    ''' Target of every INSERT and of the watermark query. It starts empty, so it must be set
    ''' through the constructor or property before any import runs.
    ''' </summary>
    Private m_InterfaseConnString As String = ""
    Public Property InterfaseConnString() As String
        Get
            Return m_InterfaseConnString
        End Get
        Set(ByVal Value As String)
            m_InterfaseConnString = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until VerifySAPConnectionString fills it, unless a caller assigns it first.
    ''' </summary>
    Private m_SAPConnectionString As String
    Public Property SAPConnectionString() As String
        Get
            Return m_SAPConnectionString
        End Get
        Set(ByVal Value As String)
            m_SAPConnectionString = Value
        End Set
    End Property


    ''' <summary>
    ''' Leaves both connection strings unset, so InterfaseConnString then has to be assigned through
    ''' the property.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(InterfaseConnectionString As String)
        m_InterfaseConnString = InterfaseConnectionString
    End Sub

    ''' <summary>
    ''' Renders any value as text for use inside a quoted SQL literal by doubling each single quote,
    ''' e.g. it's becomes it''s. Convert.ToString gives an empty string for Nothing, and DBNull also
    ''' renders as empty text.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Resolves the SAP connection only while none is held, using the "SAPB1"/"ImportInvoices"
    ''' entry. The credit-note import and the folio write-back reuse this same entry, and later
    ''' calls keep the cached value.
    ''' </summary>
    Private Sub VerifySAPConnectionString()
        If String.IsNullOrEmpty(SAPConnectionString) Then
            Dim _conectionStringBus As New CLS_DatabaseConnection
            Dim _conectionStringEntity As CLS_DatabaseConnectionInfo = _conectionStringBus.GetEntityObject("SAPB1", "ImportInvoices")
            SAPConnectionString = _conectionStringBus.GetConnectionString(_conectionStringEntity)
        End If
    End Sub

    ''' <summary>
    ''' Runs invoices first, then credit notes. Each import rethrows its own outer failures, so an
    ''' exception in the invoice step means credit notes are not imported in that call.
    ''' </summary>
    Public Function ImportDocuments() As Integer
        ImportInvoices()
        ImportCreditNotes()
    End Function

    ''' <summary>
    ''' Imports SAP invoices (headers in oinv, lines in inv1) newer than the last one stored. It
    ''' writes one FacturaEncabezado row of type F per document plus one FacturaDetalle row per
    ''' line.
    ''' </summary>
    Public Function ImportInvoices() As Integer

        Try
            VerifySAPConnectionString()

            Dim _sql As String
            ' The watermark is the highest stored NoDeControl for invoices, cast to int. It comes
            ' back Nothing or DBNull when no invoice has been imported yet.
            _sql = "Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'F';"
            Dim _ultFolio As Object = ExecuteScalar(_sql, InterfaseConnString)

            ' The watermark becomes a lower bound on Enc.docentry. When it is missing or not
            ' numeric, no WHERE clause is added and every invoice is selected. The left joins keep
            ' invoices that lack a series, payment group or contact.
            _sql = "Select Enc.*, " &
                    "Serie.SeriesName, " &
                    "FormaPago.PymntGroup, " &
                    "Contactos.E_MailL " &
                   "from oinv Enc " &
                    "left outer join nnm1 Serie on (Enc.Series = Serie.Series) " &
                    "left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum) " &
                    "left outer join ocpr Contactos on (Enc.cntctcode = Contactos.cntctcode) " &
                    $"{IIf(_ultFolio IsNot Nothing AndAlso Not IsDBNull(_ultFolio) AndAlso IsNumeric(_ultFolio), $" where Enc.docentry > {_ultFolio}", "")}"
            Dim _dt As DataTable = ExecuteDatatable(_sql, SAPConnectionString)

            If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then

                For Each _row As DataRow In _dt.Rows

                    ' A failure in one document is reported through SetNewMensaje, and the loop
                    ' moves on to the next invoice instead of aborting the import.
                    Try

                        Dim _sqlEnc As New StringBuilder

                        ' The value sequence built below must follow this column list one to one.
                        ' Columns the SAP query does not supply get fixed placeholders: '0', '.',
                        ' '' or 0.
                        Dim _sqlEnc1 As String = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                        With _sqlEnc
                            .AppendLine(_sqlEnc1)
                            .AppendLine(" VALUES (")
                            .Append($"'{"F"}','{0}','{SqlLiteral(_row("SERIESNAME"))}',")
                            ' ClaveSucursal is fixed at 1. The date is written as MM/dd/yyyy text,
                            ' and FormaDePago always gets the same fixed payment text.
                            .Append($"'{1}','{Format(_row("DOCDATE"), "MM/dd/yyyy")}','{"PAGO EN UNA SOLA EXHIBICIÓN"}',")
                            ' The payment group feeds CondicionesDePago and PEYMETHOD feeds
                            ' MetodoDePago. The SAP comments are trimmed and cut to their first 50
                            ' characters by Mid before going into MotivoDeDescuento.
                            .Append($"'{SqlLiteral(_row("PYMNTGROUP").ToString.Trim)}','{SqlLiteral(_row("PEYMETHOD"))}','{SqlLiteral(Mid(_row("COMMENTS").ToString.Trim, 1, 50))}',")
                            ' Only currency MXP is mapped, to MXN; any other currency is stored as
                            ' an empty string. NoDeControl receives DOCNUM, and that stored value
                            ' is what the watermark query reads on the next run.
                            .Append($"'{IIf(_row("DOCCUR").ToString.Trim = "MXP", "MXN", "")}','{SqlLiteral(_row("DOCRATE"))}','{SqlLiteral(_row("DOCNUM"))}',")
                            .Append($"'{0}','{0}','{SqlLiteral(_row("CARDCODE"))}',")
                            .Append($"'{SqlLiteral(_row("LICTRADNUM"))}','{SqlLiteral(_row("CARDNAME").ToString.Trim)}','{SqlLiteral(_row("CARDNAME"))}',")
                            .Append($"'{SqlLiteral(_row("ADDRESS").ToString.Trim)}',")
                            .Append($"'{"0"}','{"0"}','{"."}',")
                            .Append($"'{"."}','{"."}','{"."}',")
                            .Append($"'{"."}','{"."}','{"0"}',")
                            .Append($"'{SqlLiteral(_row("E_MailL").ToString.Trim)}','{"."}','{"."}',")
                            ' Subtotal is rebuilt as DOCTOTAL - VATSUM + DISCSUM. For example,
                            ' total 1044, VAT 144 and discount 100 give 1000. These amounts are
                            ' interpolated directly, without SqlLiteral.
                            .Append($"'{"."}','{"."}','{_row("DOCTOTAL") - _row("VATSUM") + _row("DISCSUM")}',")
                            .Append($"'{_row("DISCPRCNT")}','{_row("DISCSUM")}','{0}',")
                            .Append($"'{0}','{0}','{_row("VATSUM")}',")
                            .Append($"'{_row("DOCTOTAL")}','{""}','{""}',")
                            .Append($"'{""}','{""}','{""}',")
                            .Append($"'{""}','{0}','{0}',")
                            .Append($"'{0}','{0}','{0}',")
                            .Append($"'{0}','{0}','{""}',")
                            .Append($"'{""}','{""}','{0}'")
                            .Append(");")
                            ' The SELECT runs in the same batch as the INSERT, so ExecuteScalar
                            ' returns the identity of the header just written. That id ties each
                            ' detail row and the later update to this header.
                            .AppendLine("SELECT @@identity as Id;")
                        End With

                        Dim _ultID As Integer = ExecuteScalar(_sqlEnc.ToString, InterfaseConnString)

                        ' Lines are fetched by the SAP DOCENTRY of the current row, not by the
                        ' interface id.
                        _sql = $"select * from inv1 where DOCENTRY = {_row("DOCENTRY")}"
                        Dim _dsDet As DataTable = ExecuteDatatable(_sql, SAPConnectionString)

                        If _dsDet IsNot Nothing AndAlso _dsDet.Rows.Count > 0 Then

                            ' _ivaPorcentaje ends up holding the rate of the last line processed,
                            ' and that is the value the header update stores.
                            Dim _ivaCalculado As Decimal = 0
                            Dim _ivaPorcentaje As Decimal = 0

                            ' The builder is reused to collect every line INSERT into a single
                            ' batch, which is sent once after the loop.
                            _sqlEnc = New StringBuilder

                            Dim _sqlDet = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                            For Each _rowDet As DataRow In _dsDet.Rows

                                With _sqlEnc

                                    Dim _ivaPorcentajeTmp As Decimal = 0
                                    Dim _ivaImporteTmp As Decimal = 0
                                    Dim _lineTotal As Decimal = 0

                                    ' A DBNull rate or line total counts as 0, so that line gets 0
                                    ' IVA.
                                    If Not IsDBNull(_rowDet("VATPRCNT")) Then _ivaPorcentajeTmp = CDec(_rowDet("VATPRCNT"))
                                    If Not IsDBNull(_rowDet("LINETOTAL")) Then _lineTotal = CDec(_rowDet("LINETOTAL"))

                                    ' Line IVA is rate × line total / 100; for example, 16 × 250 /
                                    ' 100 = 40.
                                    _ivaImporteTmp = (_ivaPorcentajeTmp * _lineTotal) / 100
                                    _ivaCalculado = _ivaCalculado + _ivaImporteTmp
                                    _ivaPorcentaje = _ivaPorcentajeTmp

                                    .AppendLine(_sqlDet)
                                    .AppendLine(" VALUES (")
                                    ' IDEncabezado takes the identity returned above. ITEMCODE
                                    ' fills both NoIdentificacion and Codigo.
                                    .Append($"'{_ultID}','{SqlLiteral(_rowDet("LINENUM"))}','{SqlLiteral(_rowDet("QUANTITY"))}',")
                                    .Append($"'{SqlLiteral(_rowDet("USEBASEUN"))}','{SqlLiteral(_rowDet("ITEMCODE"))}','{SqlLiteral(_rowDet("ITEMCODE"))}',")
                                    .Append($"'{SqlLiteral(_rowDet("DSCRIPTION"))}','{SqlLiteral(_rowDet("PRICE"))}','{SqlLiteral(_rowDet("DISCPRCNT"))}',")
                                    ' DescuentoImporte is always 0 at line level. The IVA columns
                                    ' take the computed rate and amount rather than SAP's own line
                                    ' tax fields.
                                    .Append($"'{0}','{_ivaPorcentajeTmp}','{_ivaImporteTmp}',")
                                    .Append($"'{_lineTotal}','{""}'")
                                    .Append(")")

                                End With

                            Next

                            ' All line INSERTs go in one call, so every line of the document lands
                            ' in the same batch.
                            ExecuteScalar(_sqlEnc.ToString, InterfaseConnString)

                            ' Replaces the header's IvaPorcentaje, inserted as 0, with the last
                            ' line's rate. Lines at 16 then 0 leave 0. This runs only when the
                            ' document has lines; otherwise the header keeps 0.
                            _sql = $"update FacturaEncabezado set IvaPorcentaje = '{_ivaPorcentaje}' where id = {_ultID};"
                            ExecuteScalar(_sql, InterfaseConnString)

                        End If


                    Catch ex As Exception
                        SetNewMensaje($"Error en importación: {ex.Message}")
                    End Try

                Next

            End If

        Catch ex As Exception
            ' Covers failures outside the per-document loop: connection lookup, watermark query
            ' and header select. They are written to the console and rethrown as a new Exception
            ' prefixed with the method name.
            Dim _msg As String = $"CLS_SAPB1DAO.ImportInvoices: {ex.Message}"
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as ImportInvoices, applied to credit notes in orin and rin1 with type CR. Credit
    ''' notes keep their own watermark, separate from the one used for invoices.
    ''' </summary>
    Public Function ImportCreditNotes() As Integer

        Try
            VerifySAPConnectionString()

            Dim _sql As String
            ' The filter to CR rows keeps invoice NoDeControl values out of the credit-note
            ' watermark.
            _sql = "Select max(convert(int, NoDeControl)) from FacturaEncabezado where TipoDocumento = 'CR';"
            Dim _ultFolio As Object = ExecuteScalar(_sql, InterfaseConnString)

            ' There is no contact join here, because the email column below gets a fixed value.
            _sql = "Select Enc.*, " &
                    "Serie.SeriesName, " &
                    "FormaPago.PymntGroup " &
                   "from orin Enc " &
                    "left outer join nnm1 Serie on (Enc.Series = Serie.Series) " &
                    "left outer join octg FormaPago on (Enc.GroupNum = FormaPago.GroupNum) " &
                    $"{IIf(_ultFolio IsNot Nothing AndAlso Not IsDBNull(_ultFolio) AndAlso IsNumeric(_ultFolio), $" where Enc.docentry > {_ultFolio}", "")}"
            Dim _dt As DataTable = ExecuteDatatable(_sql, SAPConnectionString)

            If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then

                For Each _row As DataRow In _dt.Rows

                    Try

                        Dim _sqlEnc As New StringBuilder

                        Dim _sqlEnc1 As String = "INSERT INTO [FacturaEncabezado] ([TipoDocumento],[NoFacturaFolio],[Serie],[ClaveSucursal],[Fecha],[FormaDePago],[CondicionesDePago],[MetodoDePago],[MotivoDeDescuento],[Moneda],[TipoDeCambio],[NoDeControl],[NoDeOrden],[NoDeRemision],[ReceptorClave],[ReceptorRFC],[ReceptorNombreComercial], [ReceptorRazonSocial],[ReceptorCalle],[ReceptorNoExterior],[ReceptorNoInterior],[ReceptorReferencia],[ReceptorColonia],[ReceptorLocalidad],[ReceptorMunicipio],[ReceptorEstado],[ReceptorPais],[ReceptorCodigoPostal],[ReceptorEmail],[ReceptorEntregarANombre],[ReceptorEntregarARazonSocial],[ReceptorEntregarADireccion],[ReceptorEntregarAEstado],[Subtotal],[DescuentoPorcentaje],[DescuentoImporte],[IvaRetenido],[IsrRetenido],[IvaPorcentaje],[IvaImporte],[TotalFactura],[Estatus],[Observaciones1],[Observaciones2],[Observaciones3],[Observaciones4],[Observaciones5],[ExtraNumerico1],[ExtraNumerico2],[ExtraNumerico3],[ExtraNumerico4],[ExtraNumerico5],[FacturakProcesado],[FacturakFolio],[FacturakSerie],[FacturakSerieFolio],[FacturakXml],[ERPProcesado]) "
                        With _sqlEnc
                            .AppendLine(_sqlEnc1)
                            .AppendLine(" VALUES (")
                            ' Differences from the invoice header are the type CR, untrimmed
                            ' CARDNAME and ADDRESS, and a fixed email literal.
                            .Append($"'{"CR"}','{0}','{SqlLiteral(_row("SERIESNAME"))}',")
                            .Append($"'{1}','{Format(_row("DOCDATE"), "MM/dd/yyyy")}','{"PAGO EN UNA SOLA EXHIBICIÓN"}',")
                            .Append($"'{SqlLiteral(_row("PYMNTGROUP").ToString.Trim)}','{SqlLiteral(_row("PEYMETHOD"))}','{SqlLiteral(Mid(_row("COMMENTS").ToString.Trim, 1, 50))}',")
                            .Append($"'{IIf(_row("DOCCUR").ToString.Trim = "MXP", "MXN", "")}','{SqlLiteral(_row("DOCRATE"))}','{SqlLiteral(_row("DOCNUM"))}',")
                            .Append($"'{0}','{0}','{SqlLiteral(_row("CARDCODE"))}',")
                            .Append($"'{SqlLiteral(_row("LICTRADNUM"))}','{SqlLiteral(_row("CARDNAME"))}','{SqlLiteral(_row("CARDNAME"))}',")
                            .Append($"'{SqlLiteral(_row("ADDRESS"))}',")
                            .Append($"'{"0"}','{"0"}','{"."}',")
                            .Append($"'{"."}','{"."}','{"."}',")
                            .Append($"'{"."}','{"."}','{"0"}',")
                            .Append($"'{"facturacion@cliente.example"}','{"."}','{"."}',")
                            .Append($"'{"."}','{"."}','{_row("DOCTOTAL") - _row("VATSUM") + _row("DISCSUM")}',")
                            .Append($"'{_row("DISCPRCNT")}','{_row("DISCSUM")}','{0}',")
                            .Append($"'{0}','{0}','{_row("VATSUM")}',")
                            .Append($"'{_row("DOCTOTAL")}','{""}','{""}',")
                            .Append($"'{""}','{""}','{""}',")
                            .Append($"'{""}','{0}','{0}',")
                            .Append($"'{0}','{0}','{0}',")
                            .Append($"'{0}','{0}','{""}',")
                            .Append($"'{""}','{""}','{0}'")
                            .Append(");")
                            .AppendLine("SELECT @@identity as Id;")
                        End With

                        ' As with invoices, the trailing SELECT returns the new header id used for
                        ' the detail rows.
                        Dim _ultID As Integer = ExecuteScalar(_sqlEnc.ToString, InterfaseConnString)

                        ' Credit-note lines come from rin1, keyed by the SAP DOCENTRY.
                        _sql = $"select * from rin1 where DOCENTRY = {_row("DOCENTRY")}"
                        Dim _dsDet As DataTable = ExecuteDatatable(_sql, SAPConnectionString)

                        If _dsDet IsNot Nothing AndAlso _dsDet.Rows.Count > 0 Then

                            Dim _ivaCalculado As Decimal = 0
                            Dim _ivaPorcentaje As Decimal = 0

                            _sqlEnc = New StringBuilder

                            Dim _sqlDet = "INSERT INTO [FacturaDetalle] ([IDEncabezado],[NoPartida],[Cantidad],[Unidad],[NoIdentificacion],[Codigo],[Descripcion],[ValorUnitario],[DescuentoPorcentaje],[DescuentoImporte],[IvaPorcentaje],[IvaImporte],[Importe],[Observacion])"

                            For Each _rowDet As DataRow In _dsDet.Rows

                                With _sqlEnc

                                    Dim _ivaPorcentajeTmp As Decimal = 0
                                    Dim _ivaImporteTmp As Decimal = 0
                                    Dim _lineTotal As Decimal = 0

                                    ' A DBNull rate or line total counts as 0 for that line.
                                    If Not IsDBNull(_rowDet("VATPRCNT")) Then _ivaPorcentajeTmp = CDec(_rowDet("VATPRCNT"))
                                    If Not IsDBNull(_rowDet("LINETOTAL")) Then _lineTotal = CDec(_rowDet("LINETOTAL"))

                                    ' Example: rate 16 on a line total of 500 gives 80.
                                    _ivaImporteTmp = (_ivaPorcentajeTmp * _lineTotal) / 100
                                    _ivaCalculado = _ivaCalculado + _ivaImporteTmp
                                    _ivaPorcentaje = _ivaPorcentajeTmp

                                    .AppendLine(_sqlDet)
                                    .AppendLine(" VALUES (")
                                    .Append($"'{_ultID}','{SqlLiteral(_rowDet("LINENUM"))}','{SqlLiteral(_rowDet("QUANTITY"))}',")
                                    .Append($"'{SqlLiteral(_rowDet("USEBASEUN"))}','{SqlLiteral(_rowDet("ITEMCODE"))}','{SqlLiteral(_rowDet("ITEMCODE"))}',")
                                    .Append($"'{SqlLiteral(_rowDet("DSCRIPTION"))}','{SqlLiteral(_rowDet("PRICE"))}','{SqlLiteral(_rowDet("DISCPRCNT"))}',")
                                    .Append($"'{0}','{_ivaPorcentajeTmp}','{_ivaImporteTmp}',")
                                    .Append($"'{_lineTotal}','{""}'")
                                    .Append(")")

                                End With

                            Next

                            ' Sends all collected line INSERTs for this credit note in one batch.
                            ExecuteScalar(_sqlEnc.ToString, InterfaseConnString)

                            ' Stores the last line's rate on the header, exactly as in the invoice
                            ' import.
                            _sql = $"update FacturaEncabezado set IvaPorcentaje = '{_ivaPorcentaje}' where id = {_ultID};"
                            ExecuteScalar(_sql, InterfaseConnString)

                        End If


                    Catch ex As Exception
                        SetNewMensaje($"Error en importación: {ex.Message}")
                    End Try

                Next

            End If

        Catch ex As Exception
            ' The message is labelled with this method name so the caller can tell which import
            ' failed.
            Dim _msg As String = $"CLS_SAPB1DAO.ImportCreditNotes: {ex.Message}"
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try

    End Function

    ''' <summary>
    ''' Writes the folio assigned to a comprobante back onto its SAP document. The SAP connection is
    ''' resolved first, as in the imports.
    ''' </summary>
    Public Function ExecuteFeedBackProcess(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal Comprobante As CLS_ComprobanteInfo) As Integer

        Try

            VerifySAPConnectionString()

            Dim TableName As String = ""
            ' An Ingreso comprobante updates invoices in oinv; any other type updates credit notes
            ' in orin.
            If GenericSQLOperation.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                TableName = "oinv"
            Else
                TableName = "orin"
            End If

            Dim updtStr As New StringBuilder(String.Format("update {0} set ", TableName))

            ' The series is quoted and escaped. FolioNumber and NumeroControl are inserted as bare
            ' numbers, and NumeroControl is matched against the SAP docEntry.
            updtStr.Append(String.Format("foliopref = '{0}', ", SqlLiteral(Comprobante.FolioSeries)))
            updtStr.Append(String.Format("folionum = {0} ", Comprobante.FolioNumber))
            updtStr.Append(String.Format("where docEntry = {0}", GenericSQLOperation.NumeroControl))

            ' If no row has that docEntry, the update changes nothing and this code raises no
            ' error.
            ExecuteNonQuery(updtStr.ToString, SAPConnectionString)

        Catch ex As Exception
            ' The message uses the label FeedBackProcess, not the full method name.
            Dim _msg As String = String.Format("CLS_SAPB1DAO.FeedBackProcess: {0}", ex.Message)
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try

    End Function

End Class
End Namespace
